Partial Public Class clsStampaModelloSintetico
    ' The company's tax code whole and split one character per slot (1 to 16).
    Private CFAZINTERO As String = ""
    Private CFAZ(16) As String
    Private DENOMINAZIONEAZ As String = ""
    Private NOMEAZ As String = ""
    Private TELAZ As String = ""
    Private EMAILAZ As String = ""
    Private CFINTERMEDIARIO As String = ""
    ' Empty until IniziaStampa is given a Progressivo.
    Private FiltroSingoloProgressivo As String = ""
    Private IDs As String = ""

    Public Sub New()
        FrmL = New frmLista
        StrTmp = IO.Path.Combine(IO.Path.GetTempPath(), "StampaModelloCU")
        If Not IO.Directory.Exists(StrTmp) Then IO.Directory.CreateDirectory(StrTmp)
    End Sub

    ''' <summary>
    ''' True when every template that the print uses, 1.pdf to 10.pdf, is in the folder Path.
    ''' </summary>
    Public Function ControllaEsistenzaModelli(ByVal Path As String) As Boolean
        For Numero As Integer = 1 To 10
            If Not IO.File.Exists(IO.Path.Combine(Path, Numero & ".pdf")) Then Return False
        Next
        Return True
    End Function

End Class
