''' <summary>
''' Holds the list of the temporary page files of a print, with their sequence numbers.
''' </summary>
Public Class frmLista

    ''' <summary>
    ''' Puts the items in the order of their number column.
    ''' </summary>
    Public Sub OrdinaLista()
        Dim Elementi As New List(Of ListViewItem)
        For Each Elemento As ListViewItem In lstvLista.Items
            Elementi.Add(Elemento)
        Next
        Elementi.Sort(Function(A, B) CLng(A.SubItems(1).Text).CompareTo(CLng(B.SubItems(1).Text)))
        lstvLista.Items.Clear()
        lstvLista.Items.AddRange(Elementi.ToArray())
    End Sub

End Class
