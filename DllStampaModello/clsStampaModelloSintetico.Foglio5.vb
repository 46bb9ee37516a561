' Fills the PDF form template 5.pdf, found under PathModelli, with one record's values by writing
' text at fixed page coordinates, then passes the document to SalvaFile. CF and MODULO go in the
' header. The flat Dato array supplies single fields by index. DatoG1 to DatoG5 each supply a row
' of twelve one-character cells. The template must be opened and a font selected before any text
' is written, and saving comes last. Some Dato entries are overwritten along the way, so the
' caller's array holds these defaulted values afterwards.
Imports PDFCreatorPilotLib

Partial Public Class clsStampaModelloSintetico

#Region " STAMPA FOGLIO 5 BIS "
    ''' <summary>
    ''' Dato must reach index 920, and each DatoG array must reach index 12, because the loops read
    ''' items 1 to 12 and never read index 0. A shorter array raises IndexOutOfRangeException
    ''' partway through, before SalvaFile is reached.
    ''' </summary>
    Public Sub CreaFoglio5(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String, ByVal DatoG1() As String, ByVal DatoG2() As String, ByVal DatoG3() As String, ByVal DatoG4() As String, ByVal DatoG5() As String)

        Dim doc As PDFDocument4
        Dim Font, i As Integer
        Dim n1, n2 As String

        doc = New PDFDocument4

        n1 = ""
        n2 = ""

        doc.SetLicenseData("YOUR_LICENSE_NAME", "YOUR_LICENSE_KEY")
        doc.Open(PathModelli & "\5.pdf")
        ' The font is added and selected once here, before the first ShowTextAt, so every field
        ' below is drawn in Lucida Console at size 8. Lucida Console is fixed-pitch, so each
        ' character has the same width.
        Font = doc.AddFont("Lucida Console", False, False, False, False)
        doc.UseFont(Font, 8)

        doc.ShowTextAt(128, 27, CF)

        ' MODULO fills a two-digit box. For "12", "1" goes at x 544 and "2" at x 560. For "7", the
        ' digit goes only in the right-hand cell at x 560. An empty value or one longer than two
        ' characters prints nothing.
        If Len(MODULO) = 2 Then
            n1 = Mid(MODULO, 1, 1)
            n2 = Mid(MODULO, 2, 1)
            doc.ShowTextAt(544, 27, n1)
            doc.ShowTextAt(560, 27, n2)
        ElseIf Len(MODULO) = 1 Then
            n1 = Mid(MODULO, 1, 1)
            doc.ShowTextAt(560, 27, n1)
        End If
        'SEZIONE 1
        doc.ShowTextAt(126, 76, Dato(1)) 'DENOMINAZIONE COMPLETA
        ' Blank flags are set to "0" so DaBooleanAX always receives a non-empty value. The same
        ' defaulting comes before every later DaBooleanAX call.
        If Len(Dato(2)) = 0 Then Dato(2) = "0"
        If Len(Dato(3)) = 0 Then Dato(3) = "0"
        doc.ShowTextAt(228, 76, DaBooleanAX(Dato(2))) 'IMPRESCINDIBILE SI
        doc.ShowTextAt(270, 76, DaBooleanAX(Dato(3))) 'BASSO VOLUME NO
        doc.ShowTextAt(303, 76, FormattaADestra(Dato(4), 13, 2)) 'ANNO N-3
        doc.ShowTextAt(404, 76, FormattaADestra(Dato(5), 13, 2)) 'ANNO N-2
        doc.ShowTextAt(490, 76, FormattaADestra(Dato(6), 13, 2)) 'ANNO N-1

        'SEZIONE 2
        If Len(Dato(7)) = 0 Then Dato(7) = "0"
        doc.ShowTextAt(373, 112, DaBooleanAX(Dato(7))) 'SI - NO
        i = 1
        ' Pos runs 394, 408, … 548, which is twelve cells 14 units apart, while i counts 1 to 12
        ' alongside it. So DatoG1(i) lands in the i-th cell. The later group loops use the same
        ' count and spacing from other start columns.
        For Pos As Short = 394 To 548 Step 14 '12
            doc.ShowTextAt(Pos, 112, DatoG1(i))
            i = i + 1
        Next

        'LINEA 1
        Dim cnt As Short = 161
        doc.ShowTextAt(126, cnt, Dato(9)) 'TIPO DESTINATARIO
        doc.ShowTextAt(248, cnt, Dato(10)) 'DESCRIZIONE DESTINATARIO
        doc.ShowTextAt(342, cnt, Dato(11)) 'DENOMINAZIONE COMUNE
        ' Zero codes are cleared so an unused code leaves its box empty instead of printing 0.
        ' Note that Dato(13) is compared with the two-character "00", not "0".
        If Dato(12) = "0" Then Dato(12) = ""
        doc.ShowTextAt(405, cnt, Dato(12)) 'CODICE REGIONE
        If Dato(13) = "00" Then Dato(13) = ""
        doc.ShowTextAt(430, cnt, Dato(13)) 'tipo codice regione
        If Dato(14) = "0" Then Dato(14) = ""
        doc.ShowTextAt(462, cnt, Dato(14)) 'COMBILANCIO P
        If Dato(15) = "0" Then Dato(15) = ""
        doc.ShowTextAt(472, cnt, Dato(15)) 'COMBILANCIO E
        If Dato(16) = "0" Then Dato(16) = ""
        doc.ShowTextAt(486, cnt, Dato(16)) 'COMBILANCIO U
        doc.ShowTextAt(521, cnt, Dato(17)) ' LOTTO FUNZIONALE
        'LINEA 2
        cnt = 197
        doc.ShowTextAt(126, cnt, FormattaADestra(Dato(18), 11, 2)) 'COMPETENZA PRECEDENTE
        doc.ShowTextAt(223, cnt, FormattaADestra(Dato(19), 11, 2)) 'COMPETENZA
        doc.ShowTextAt(313, cnt, FormattaADestra(Dato(20), 11, 2)) 'RESIDUI
        doc.ShowTextAt(402, cnt, FormattaADestra(Dato(21), 11, 2)) 'CASSA PRECEDENTE
        doc.ShowTextAt(493, cnt, FormattaADestra(Dato(22), 11, 2)) 'CASSA
        'LINEA 3
        doc.ShowTextAt(126, 232, FormattaADestra(Dato(23), 11, 2)) 'COMPETENZA PRECEDENTE
        doc.ShowTextAt(223, 232, FormattaADestra(Dato(24), 11, 2)) 'COMPETENZA
        doc.ShowTextAt(313, 232, FormattaADestra(Dato(25), 11, 2)) 'RESIDUI
        doc.ShowTextAt(402, 232, FormattaADestra(Dato(26), 11, 2)) 'CASSA PRECEDENTE
        doc.ShowTextAt(493, 232, FormattaADestra(Dato(27), 11, 2)) 'CASSA

        'LINEA 4
        cnt = 269
        doc.ShowTextAt(126, cnt, FormattaADestra(Dato(28), 11, 2)) 'COMPETENZA PRECEDENTE
        doc.ShowTextAt(223, cnt, FormattaADestra(Dato(29), 11, 2)) 'COMPETENZA
        doc.ShowTextAt(313, cnt, FormattaADestra(Dato(30), 11, 2)) 'RESIDUI
        doc.ShowTextAt(402, cnt, FormattaADestra(Dato(31), 11, 2)) 'CASSA PRECEDENTE
        doc.ShowTextAt(493, cnt, FormattaADestra(Dato(32), 11, 2)) 'CASSA
        'SEZIONE 3
        doc.ShowTextAt(126, 304, FormattaADestra(Dato(33), 11, 2)) 'IMPEGNI DA
        doc.ShowTextAt(223, 304, FormattaADestra(Dato(34), 11, 2)) 'IMPEGNI A

        If Len(Dato(35)) = 0 Then Dato(35) = "0"
        doc.ShowTextAt(308, 304, DaBooleanAX(Dato(35))) 'SI - NO
        i = 1
        ' Same twelve-cell pattern for DatoG2, from x 329 to 483 on the same row as the flag at
        ' 308.
        For Pos As Short = 329 To 483 Step 14
            doc.ShowTextAt(Pos, 304, DatoG2(i))
            i = i + 1
        Next

        doc.ShowTextAt(126, 340, Dato(37)) 'TITOLO I

        i = 1
        ' DatoG3 fills twelve cells from x 248 to 402, between the two title fields at 126 and
        ' 442.
        For Pos As Short = 248 To 402 Step 14
            doc.ShowTextAt(Pos, 340, DatoG3(i))
            i = i + 1
        Next

        doc.ShowTextAt(442, 340, Dato(39)) 'TITOLO 2

        doc.ShowTextAt(126, 374, FormattaADestra(Dato(40), 11, 2)) 'PREV ANNUALE
        doc.ShowTextAt(211, 374, FormattaADestra(Dato(41), 11, 2)) 'PREV RESIDUA

        i = 1
        For Pos As Short = 328 To 482 Step 14
            doc.ShowTextAt(Pos, 374, DatoG4(i))
            i = i + 1
        Next
        'SEZIONE 4
        doc.ShowTextAt(126, 413, FormattaADestra(Dato(43), 11, 2)) 'COMPETENZA PRECEDENTE
        doc.ShowTextAt(248, 413, FormattaADestra(Dato(44), 11, 2)) 'COMPETENZA
        doc.ShowTextAt(364, 413, FormattaADestra(Dato(45), 11, 2)) 'RESIDUI
        doc.ShowTextAt(478, 413, FormattaADestra(Dato(46), 11, 2)) 'CASSA

        If Len(Dato(47)) = 0 Then Dato(47) = "0"
        doc.ShowTextAt(129, 448, DaBooleanAX(Dato(47))) 'SI - NO
        i = 1
        For Pos As Short = 150 To 304 Step 14
            doc.ShowTextAt(Pos, 448, DatoG5(i))
            i = i + 1
        Next

        doc.ShowTextAt(340, 448, Dato(49)) 'TITOLO
        doc.ShowTextAt(378, 448, Dato(50)) 'MISSIONE

        doc.ShowTextAt(126, 485, Dato(51)) 'ENTITA
        doc.ShowTextAt(248, 485, Dato(52)) 'PREV INIZIALI

        doc.ShowTextAt(126, 509, Dato(53)) 'COMPETENZA PRECEDENTE
        doc.ShowTextAt(232, 509, Dato(54)) 'COMPETENZA
        doc.ShowTextAt(292, 509, FormattaADestra(Dato(55), 11, 2)) 'PREV INIZIALI
        doc.ShowTextAt(391, 509, FormattaADestra(Dato(56), 11, 2)) 'PREV DEFINITIVE

        doc.ShowTextAt(126, 532, FormattaADestra(Dato(57), 11, 2)) 'COMPETENZA PRECEDENTE
        doc.ShowTextAt(232, 532, FormattaADestra(Dato(58), 11, 2)) 'COMPETENZA
        If Len(Dato(59)) = 0 Then Dato(59) = "0"
        doc.ShowTextAt(340, 532, DaBooleanAX(Dato(59))) 'SI - NO
        doc.ShowTextAt(392, 532, FormattaADestra(Dato(60), 11, 2)) 'PREV DEFINITIVE
        'SEZIONE 5
        Dim p As Single = 580
        doc.ShowTextAt(126, p, Dato(71)) 'DPR 1970
        ' A lone "X" is widened to eleven X characters so that each of the eleven cells below
        ' receives one. Otherwise each cell takes the character at its position. A value shorter
        ' than eleven leaves the trailing cells blank, because Mid returns an empty string past
        ' the end.
        If Dato(72) = "X" Then
            Dato(72) = "XXXXXXXXXXX" 'CUP
        End If
        If Len(Dato(72)) > 0 Then
            doc.ShowTextAt(164, p, Mid(Dato(72), 1, 1)) 'denominazione 1
            doc.ShowTextAt(175, p, Mid(Dato(72), 2, 1)) 'denominazione 2
            doc.ShowTextAt(193, p, Mid(Dato(72), 3, 1)) 'denominazione 3
            doc.ShowTextAt(209, p, Mid(Dato(72), 4, 1)) 'denominazione 4
            doc.ShowTextAt(222, p, Mid(Dato(72), 5, 1)) 'denominazione 5
            doc.ShowTextAt(237, p, Mid(Dato(72), 6, 1)) 'denominazione 6
            doc.ShowTextAt(251, p, Mid(Dato(72), 7, 1)) 'denominazione 7
            doc.ShowTextAt(265, p, Mid(Dato(72), 8, 1)) 'denominazione 8
            doc.ShowTextAt(278, p, Mid(Dato(72), 9, 1)) 'denominazione 9
            doc.ShowTextAt(294, p, Mid(Dato(72), 10, 1)) 'denominazione 10
            doc.ShowTextAt(307, p, Mid(Dato(72), 11, 1)) 'denominazione 11
        End If

        ' Slashes are removed so that a value such as "01/02" becomes "0102" and passes the
        ' four-character test below. For Dato(73) that prints "01" at x 341 and "02" at x 361; for
        ' Dato(74) the pairs go to x 412 and 432. Any length other than four prints nothing,
        ' unless the value is "X".
        Dato(73) = Replace(Dato(73), "/", "")
        Dato(74) = Replace(Dato(74), "/", "")

        ' An "X" marks both two-digit boxes with "XX" instead of splitting the value into pairs.
        If Dato(73) = "X" Then
            doc.ShowTextAt(341, p, "XX")
            doc.ShowTextAt(361, p, "XX")
        ElseIf Len(Dato(73)) = 4 Then
            doc.ShowTextAt(341, p, Mid(Dato(73), 1, 2)) 'MISSIONE
            doc.ShowTextAt(361, p, Mid(Dato(73), 3, 2)) 'MISSIONE
        End If
        If Dato(74) = "X" Then
            doc.ShowTextAt(412, p, "XX")
            doc.ShowTextAt(432, p, "XX")
        ElseIf Len(Dato(74)) = 4 Then
            doc.ShowTextAt(412, p, Mid(Dato(74), 1, 2)) 'PROGRAMMA
            doc.ShowTextAt(432, p, Mid(Dato(74), 3, 2)) 'PROGRAMMA
        End If
        doc.ShowTextAt(480, p, Dato(75)) 'RISORSE UE
        ' The last flag on this row follows the same blank-to-"0" rule before DaBooleanAX.
        If Len(Dato(76)) = 0 Then Dato(76) = "0"
        doc.ShowTextAt(548, p, DaBooleanAX(Dato(76))) 'SI - NO

        'SEZIONE 6
        doc.ShowTextAt(126, 640, FormattaADestra(Dato(801), 11, 2))
        doc.ShowTextAt(214, 640, FormattaADestra(Dato(802), 11, 2))
        doc.ShowTextAt(300, 640, FormattaADestra(Dato(803), 11, 2))
        doc.ShowTextAt(386, 640, FormattaADestra(Dato(804), 11, 2))
        doc.ShowTextAt(482, 640, FormattaADestra(Dato(805), 11, 2))

        doc.ShowTextAt(126, 666, FormattaADestra(Dato(806), 11, 2))
        doc.ShowTextAt(214, 666, FormattaADestra(Dato(807), 11, 2))
        ' This single field passes 7 and 3 to FormattaADestra instead of the 11 and 2 used by its
        ' neighbours.
        doc.ShowTextAt(300, 666, FormattaADestra(Dato(808), 7, 3))
        doc.ShowTextAt(386, 666, FormattaADestra(Dato(809), 11, 2))
        doc.ShowTextAt(482, 666, FormattaADestra(Dato(810), 11, 2))

        doc.ShowTextAt(126, 688, FormattaADestra(Dato(811), 11, 2))
        doc.ShowTextAt(214, 688, FormattaADestra(Dato(812), 11, 2))
        doc.ShowTextAt(300, 688, FormattaADestra(Dato(813), 11, 2))
        doc.ShowTextAt(386, 688, FormattaADestra(Dato(920), 11, 2))

        ' SalvaFile runs only after every field has been written, and it receives the document
        ' object still open.
        SalvaFile(doc)

    End Sub

#End Region


End Class
