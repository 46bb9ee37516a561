''' <summary>
''' Small window whose title shows how far the print has got.
''' </summary>
Public Class frmProgresso

End Class
