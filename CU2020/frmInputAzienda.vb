''' <summary>
''' Company selection: lists the companies of AB_AZIENDE read through Base.
''' </summary>
Public Class frmInputAzienda

    Private Sub frmInputAzienda_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ril As New ADODB.Recordset
        Dim Voce As ListViewItem
        On Error GoTo Err_Load

        lstvAziende.Items.Clear()
        ril.Open("SELECT * FROM AB_AZIENDE ORDER BY CodiceAz", Base, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        Do While Not ril.EOF
            Voce = New ListViewItem(CStr(ril.Fields("CodiceAz").Value))
            ' A natural person is shown by surname and name, a company by its name.
            If ril.Fields("PERSONA").Value = True Then
                Voce.SubItems.Add(ril.Fields("COGNOME").Value & " " & ril.Fields("NOME").Value)
            Else
                Voce.SubItems.Add(CStr(ril.Fields("RS").Value))
            End If
            lstvAziende.Items.Add(Voce)
            ril.MoveNext()
        Loop
        ril.Close()
        Exit Sub

Err_Load:
        If GestioneERRORE(Err.Number, Err.Description, "frmInputAzienda_Load", False) <> "N" Then
            Resume Next
        End If
    End Sub

End Class
