Partial Public Class clsStampaModelloSintetico

    ''' <summary>
    ''' Writes the module number in the header boxes: a one-character value goes in the right
    ''' box at 560, two characters fill both, any other length prints nothing.
    ''' </summary>
    Private Sub ScriviModulo(ByVal Doc As PDFCreatorPilotLib.PDFDocument4, ByVal MODULO As String)
        If Len(MODULO) = 2 Then
            Doc.ShowTextAt(544, 27, Mid(MODULO, 1, 1))
            Doc.ShowTextAt(560, 27, Mid(MODULO, 2, 1))
        ElseIf Len(MODULO) = 1 Then
            Doc.ShowTextAt(560, 27, Mid(MODULO, 1, 1))
        End If
    End Sub

    ''' <summary>
    ''' Fills the notes page from 6.pdf for one G1 module: the header, then one printed row per
    ''' line of the notes text, 12 points apart.
    ''' </summary>
    Public Sub CreaFoglio6(ByVal Annotazioni As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String)
        Dim Pdf6 As New PDFCreatorPilotLib.PDFDocument4
        Dim Font As Integer
        Dim Riga As Integer = 77

        Pdf6.SetLicenseData("Studio Esempio", "LICENSE-KEY-PLACEHOLDER")
        Pdf6.Open(PathModelli & "\6.pdf", "")
        Font = Pdf6.AddFont("Lucida Console")
        Pdf6.UseFont(Font, 8)

        Pdf6.ShowTextAt(128, 27, CF)
        ScriviModulo(Pdf6, MODULO)

        For Each Linea As String In Split(Replace(Annotazioni, vbCrLf, vbLf), vbLf)
            Pdf6.ShowTextAt(60, Riga, Linea)
            Riga += 12
        Next

        SalvaFile(Pdf6)
    End Sub

    ''' <summary>
    ''' Fills the H page (the AU001 fields) from 7.pdf. Dato needs 139 elements. Codes print as
    ''' they are, with "0" blanked; amounts go through FormattaADestra, four to a row; slot 3 is a
    ''' check mark.
    ''' </summary>
    Public Sub CreaFoglio7(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String)
        Dim Pdf7 As New PDFCreatorPilotLib.PDFDocument4
        Dim Font As Integer
        Dim Riga As Integer

        Pdf7.SetLicenseData("Studio Esempio", "LICENSE-KEY-PLACEHOLDER")
        Pdf7.Open(PathModelli & "\7.pdf", "")
        Font = Pdf7.AddFont("Lucida Console")
        Pdf7.UseFont(Font, 8)

        Pdf7.ShowTextAt(128, 27, CF)
        ScriviModulo(Pdf7, MODULO)

        For Each Codice As Integer In New Integer() {1, 2, 6, 41, 52, 71, 101, 131}
            If Dato(Codice) = "0" Then Dato(Codice) = ""
        Next

        Riga = 77
        Pdf7.ShowTextAt(134, Riga, Dato(1))
        Pdf7.ShowTextAt(176, Riga, Dato(2))
        Pdf7.ShowTextAt(228, Riga, DaBooleanAX(Dato(3)))
        Pdf7.ShowTextAt(352, Riga, FormattaADestra(Dato(4), 16, 2))
        Pdf7.ShowTextAt(462, Riga, FormattaADestra(Dato(5), 16, 2))

        Riga = 101
        Pdf7.ShowTextAt(134, Riga, Dato(6))
        Pdf7.ShowTextAt(242, Riga, FormattaADestra(Dato(7), 16, 2))
        Pdf7.ShowTextAt(352, Riga, FormattaADestra(Dato(8), 16, 2))
        Pdf7.ShowTextAt(462, Riga, FormattaADestra(Dato(9), 16, 2))

        ' Slots 10 to 21, 29, 30 and 32 to 39 are amounts, four to a row.
        Riga = ScriviImporti(Pdf7, Dato, {10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 29, 30, 32, 33, 34, 35, 36, 37, 38, 39}, 125)

        ' Each later block starts with a code followed by its amounts.
        For Each Blocco As Integer() In New Integer()() {New Integer() {41, 42}, New Integer() {52, 53, 54, 55, 56, 57, 58, 59, 60, 61, 62}, New Integer() {71, 72, 73}, New Integer() {101, 102, 103, 104, 105, 106, 107, 108}, New Integer() {131, 132, 133, 134, 135, 136, 137, 138}}
            Riga += 36
            Pdf7.ShowTextAt(60, Riga, Dato(Blocco(0)))
            Riga = ScriviImporti(Pdf7, Dato, Blocco.Skip(1).ToArray(), Riga)
        Next

        SalvaFile(Pdf7)
    End Sub

    ''' <summary>
    ''' Writes the amounts of the given slots of Dato four to a row, from row Riga down, 24 points
    ''' apart, and returns the row of the last one.
    ''' </summary>
    Private Function ScriviImporti(ByVal Doc As PDFCreatorPilotLib.PDFDocument4, ByVal Dato() As String, ByVal Slot() As Integer, ByVal Riga As Integer) As Integer
        Dim Colonne() As Integer = {134, 242, 352, 462}
        For Indice As Integer = 0 To Slot.Length - 1
            If Indice > 0 AndAlso Indice Mod 4 = 0 Then Riga += 24
            Doc.ShowTextAt(Colonne(Indice Mod 4), Riga, FormattaADestra(Dato(Slot(Indice)), 16, 2))
        Next
        Return Riga
    End Function

End Class
