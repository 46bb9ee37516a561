' Fills in page two of a form by opening a template PDF found under PathModelli and writing text
' over it at fixed page coordinates. The values come from the Dato array, plus the tax code and
' module number passed in. Fields are laid out in rows: each row sets Y once, and every field in
' that row shares it, each with its own X. Most values go through FormattaADestra with a per-field
' numeric argument. The finished document is handed to SalvaFile.
Imports PDFCreatorPilotLib

Partial Public Class clsStampaModelloSintetico

    ''' <summary>
    ''' Dato is read by direct index up to 393, so the caller must pass an array with at least 394
    ''' elements or an IndexOutOfRangeException is thrown. The method rewrites some entries ("0"
    ''' becomes "" and "" becomes "0"). Because arrays are reference types, the caller sees those
    ''' changes afterwards.
    ''' </summary>
    Public Sub CreaFoglio2(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String)

        ' A new document object is made on every call, so calls share no PDF state except
        ' PathModelli and whatever SalvaFile does.
        Dim m_Doc As New PDFCreatorPilotLib.PDFDocument4

        Dim Font As Integer
        Dim Y As Integer


        m_Doc.SetLicenseData("YOUR_LICENSE_NAME", "YOUR_LICENSE_KEY")

        ' The template already carries the printed form. Everything below only overlays text onto
        ' it, so the coordinates only match this particular template file.
        m_Doc.Open(PathModelli & "\2.pdf", "")

        ' Lucida Console is a fixed-width font, so padded strings from FormattaADestra line up by
        ' character count.
        Font = m_Doc.AddFont("Lucida Console", False, False, False, False, fontCharset.CHARSET_DEFAULT)

        ' Size 8 stays selected for every ShowTextAt call that follows, because the font is never
        ' changed again.
        m_Doc.UseFont(Font, 8)

        '-------- Codice Fiscale di Registrazione
        m_Doc.ShowTextAt(128, 27, CF)

        '--------- Riquadro modulo di variazione 



        If Len(MODULO) = 2 Then
            ' A two-character module is split across the two boxes: for example, "12" puts "1" at
            ' X 544 and "2" at X 560. A one-character module uses only the right-hand box at 560.
            ' Empty or longer values print nothing.
            m_Doc.ShowTextAt(544, 27, Mid(MODULO, 1, 1))
            m_Doc.ShowTextAt(560, 27, Mid(MODULO, 2, 1))
        ElseIf Len(MODULO) = 1 Then
            m_Doc.ShowTextAt(560, 27, Mid(MODULO, 1, 1))
        End If

        Y = 101

        m_Doc.ShowTextAt(132, Y, FormattaADestra(Dato(1), 18, 2))
        m_Doc.ShowTextAt(242, Y, FormattaADestra(Dato(2), 18, 2))
        m_Doc.ShowTextAt(352, Y, FormattaADestra(Dato(3), 18, 2))
        m_Doc.ShowTextAt(462, Y, FormattaADestra(Dato(4), 18, 2))

        Y = 148

        m_Doc.ShowTextAt(132, Y, FormattaADestra(Dato(5), 18, 2))

        ' Only the exact string "0" is blanked, so an unset code prints as an empty box. Values
        ' like "00" or " 0" are still printed as they are.
        If Dato(6) = "0" Then Dato(6) = ""

        m_Doc.ShowTextAt(242, Y, Dato(6))

        If Dato(7) = "0" Then Dato(7) = ""

        m_Doc.ShowTextAt(290, Y, Dato(7))

        ' A date is printed only when the field is non-empty and IsDate accepts it under the
        ' current culture. Day and month are padded to two digits (day 5 prints "05"), while the
        ' year is printed unpadded.
        If Len(Dato(8)) > 0 Then
            If IsDate(Dato(8)) Then
                m_Doc.ShowTextAt(342, Y, Format(CDate(Dato(8)).Day, "00"))
                m_Doc.ShowTextAt(366, Y, Format(CDate(Dato(8)).Month, "00"))
                m_Doc.ShowTextAt(380, Y, CDate(Dato(8)).Year)
            End If
        End If

        If Len(Dato(9)) > 0 Then
            If IsDate(Dato(9)) Then
                m_Doc.ShowTextAt(428, Y, Format(CDate(Dato(9)).Day, "00"))
                m_Doc.ShowTextAt(450, Y, Format(CDate(Dato(9)).Month, "00"))
                m_Doc.ShowTextAt(476, Y, CDate(Dato(9)).Year)
            End If
        End If

        ' An empty flag becomes "0" so that CBool yields False instead of throwing. Any text that
        ' is neither numeric nor "True"/"False" would still raise an InvalidCastException here.
        If Len(Dato(10)) = 0 Then Dato(10) = "0"
        m_Doc.ShowTextAt(514, Y, DaBooleanAX(CBool(Dato(10))))

        If Dato(11) = "0" Then Dato(11) = ""

        m_Doc.ShowTextAt(542, Y, Dato(11))

        Y = 184

        m_Doc.ShowTextAt(132, Y, FormattaADestra(Dato(21), 13, 2))
        m_Doc.ShowTextAt(220, Y, FormattaADestra(Dato(22), 13, 2))
        m_Doc.ShowTextAt(310, Y, FormattaADestra(Dato(26), 13, 2))
        m_Doc.ShowTextAt(396, Y, FormattaADestra(Dato(27), 13, 2))
        m_Doc.ShowTextAt(485, Y, FormattaADestra(Dato(29), 13, 2))

        Y = 219

        m_Doc.ShowTextAt(124, Y, FormattaADestra(Dato(30), 13, 2))
        m_Doc.ShowTextAt(220, Y, FormattaADestra(Dato(31), 13, 2))
        m_Doc.ShowTextAt(396, Y, FormattaADestra(Dato(33), 13, 2))
        m_Doc.ShowTextAt(485, Y, FormattaADestra(Dato(34), 13, 2))

        Y = 255


        ' Same rule for these three check marks.
        If Len(Dato(53)) = 0 Then Dato(53) = "0"
        If Len(Dato(54)) = 0 Then Dato(54) = "0"
        If Len(Dato(55)) = 0 Then Dato(55) = "0"
        m_Doc.ShowTextAt(123, Y, DaBooleanAX(CBool(Dato(53))))
        m_Doc.ShowTextAt(166, Y, DaBooleanAX(CBool(Dato(54))))
        m_Doc.ShowTextAt(210, Y, DaBooleanAX(CBool(Dato(55))))
        ' The indexes step by 10 across this row (63, 73, 83, 93), and the next row follows the
        ' same pattern starting at 64.
        m_Doc.ShowTextAt(252, Y, FormattaADestra(Dato(63), 6, 2))
        m_Doc.ShowTextAt(330, Y, FormattaADestra(Dato(73), 6, 2))
        m_Doc.ShowTextAt(410, Y, FormattaADestra(Dato(83), 6, 2))
        m_Doc.ShowTextAt(488, Y, FormattaADestra(Dato(93), 6, 2))

        Y = 291

        m_Doc.ShowTextAt(160, Y, FormattaADestra(Dato(64), 6, 2))
        m_Doc.ShowTextAt(240, Y, FormattaADestra(Dato(74), 6, 2))
        m_Doc.ShowTextAt(313, Y, FormattaADestra(Dato(84), 6, 2))
        m_Doc.ShowTextAt(400, Y, FormattaADestra(Dato(94), 6, 2))

        Y = 327

        ' This row takes an irregular set of indexes, 121 to 127, skipping 123 and 125.
        m_Doc.ShowTextAt(160, Y, FormattaADestra(Dato(121), 6, 2))
        m_Doc.ShowTextAt(240, Y, FormattaADestra(Dato(122), 6, 2))
        m_Doc.ShowTextAt(313, Y, FormattaADestra(Dato(124), 6, 2))
        m_Doc.ShowTextAt(400, Y, FormattaADestra(Dato(126), 6, 2))
        m_Doc.ShowTextAt(470, Y, FormattaADestra(Dato(127), 6, 2))

        Y = 351

        m_Doc.ShowTextAt(160, Y, FormattaADestra(Dato(131), 6, 2))
        m_Doc.ShowTextAt(240, Y, FormattaADestra(Dato(132), 6, 2))
        m_Doc.ShowTextAt(313, Y, FormattaADestra(Dato(133), 6, 2))

        Y = 387

        m_Doc.ShowTextAt(160, Y, FormattaADestra(Dato(263), 6, 2))
        m_Doc.ShowTextAt(240, Y, FormattaADestra(Dato(273), 6, 2))
        m_Doc.ShowTextAt(313, Y, FormattaADestra(Dato(283), 6, 2))
        m_Doc.ShowTextAt(400, Y, FormattaADestra(Dato(293), 6, 2))

        Y = 423

        m_Doc.ShowTextAt(160, Y, FormattaADestra(Dato(264), 6, 2))
        m_Doc.ShowTextAt(240, Y, FormattaADestra(Dato(274), 6, 2))
        m_Doc.ShowTextAt(313, Y, FormattaADestra(Dato(284), 6, 2))
        m_Doc.ShowTextAt(400, Y, FormattaADestra(Dato(294), 6, 2))

        Y = 457

        ' From here on, amount fields use a wider argument of 13 instead of 6.
        m_Doc.ShowTextAt(142, Y, FormattaADestra(Dato(321), 13, 2))
        m_Doc.ShowTextAt(250, Y, FormattaADestra(Dato(322), 13, 2))
        m_Doc.ShowTextAt(366, Y, FormattaADestra(Dato(324), 13, 2))
        m_Doc.ShowTextAt(480, Y, FormattaADestra(Dato(326), 13, 2))

        Y = 483

        m_Doc.ShowTextAt(142, Y, FormattaADestra(Dato(327), 13, 2))
        m_Doc.ShowTextAt(250, Y, FormattaADestra(Dato(331), 13, 2))
        m_Doc.ShowTextAt(366, Y, FormattaADestra(Dato(332), 13, 2))
        m_Doc.ShowTextAt(480, Y, FormattaADestra(Dato(333), 13, 2))

        ' These rows alternate code and amount: the odd indexes 341, 343 and 345 are codes blanked
        ' when "0", and the even indexes are amounts.
        Y = 507
        If Dato(341) = "0" Then Dato(341) = ""
        m_Doc.ShowTextAt(134, Y, Dato(341))
        m_Doc.ShowTextAt(176, Y, FormattaADestra(Dato(342), 6, 2))
        If Dato(343) = "0" Then Dato(343) = ""
        m_Doc.ShowTextAt(251, Y, Dato(343))
        m_Doc.ShowTextAt(288, Y, FormattaADestra(Dato(344), 13, 2))
        If Dato(345) = "0" Then Dato(345) = ""
        m_Doc.ShowTextAt(372, Y, Dato(345))
        m_Doc.ShowTextAt(404, Y, FormattaADestra(Dato(346), 13, 2))

        Y = 531
        If Dato(347) = "0" Then Dato(347) = ""
        m_Doc.ShowTextAt(134, Y, Dato(347))
        m_Doc.ShowTextAt(176, Y, FormattaADestra(Dato(348), 6, 2))
        If Dato(349) = "0" Then Dato(349) = ""
        m_Doc.ShowTextAt(251, Y, Dato(349))
        m_Doc.ShowTextAt(288, Y, FormattaADestra(Dato(350), 13, 2))
        If Dato(351) = "0" Then Dato(351) = ""
        m_Doc.ShowTextAt(372, Y, Dato(351))
        m_Doc.ShowTextAt(404, Y, FormattaADestra(Dato(352), 13, 2))

        Y = 555
        ' Amount fields in these rows take an argument of 15.
        m_Doc.ShowTextAt(142, Y, FormattaADestra(Dato(361), 15, 2))
        m_Doc.ShowTextAt(252, Y, FormattaADestra(Dato(362), 15, 2))
        m_Doc.ShowTextAt(359, Y, FormattaADestra(Dato(363), 15, 2))
        m_Doc.ShowTextAt(464, Y, FormattaADestra(Dato(364), 15, 2))

        Y = 579
        m_Doc.ShowTextAt(142, Y, FormattaADestra(Dato(365), 15, 2))
        m_Doc.ShowTextAt(252, Y, FormattaADestra(Dato(366), 15, 2))
        m_Doc.ShowTextAt(359, Y, FormattaADestra(Dato(367), 15, 2))
        m_Doc.ShowTextAt(464, Y, FormattaADestra(Dato(368), 15, 2))

        Y = 605
        m_Doc.ShowTextAt(142, Y, FormattaADestra(Dato(369), 15, 2))
        m_Doc.ShowTextAt(252, Y, FormattaADestra(Dato(370), 15, 2))
        m_Doc.ShowTextAt(359, Y, FormattaADestra(Dato(371), 15, 2))
        m_Doc.ShowTextAt(464, Y, FormattaADestra(Dato(372), 15, 2))

        Y = 626
        m_Doc.ShowTextAt(142, Y, FormattaADestra(Dato(373), 15, 2))
        m_Doc.ShowTextAt(252, Y, FormattaADestra(Dato(374), 15, 2))
        ' Index 375 sits in an amount row but is printed raw as a code, blanked only when "0".
        If Dato(375) = "0" Then Dato(375) = ""
        m_Doc.ShowTextAt(359, Y, Dato(375))
        m_Doc.ShowTextAt(464, Y, FormattaADestra(Dato(376), 15, 2))

        Y = 653
        m_Doc.ShowTextAt(142, Y, FormattaADestra(Dato(377), 15, 2))
        m_Doc.ShowTextAt(252, Y, FormattaADestra(Dato(378), 15, 2))

        Y = 690
        ' This row mixes widths: 16 for the first two fields and 6 for the last three.
        m_Doc.ShowTextAt(142, Y, FormattaADestra(Dato(379), 16, 2))
        m_Doc.ShowTextAt(252, Y, FormattaADestra(Dato(380), 16, 2))
        m_Doc.ShowTextAt(390, Y, FormattaADestra(Dato(381), 6, 2))
        m_Doc.ShowTextAt(450, Y, FormattaADestra(Dato(382), 6, 2))
        m_Doc.ShowTextAt(520, Y, FormattaADestra(Dato(383), 6, 2))

        Y = 725
        ' Dato(391) is printed unformatted and without the "0" blanking used for the other codes.
        m_Doc.ShowTextAt(134, Y, Dato(391))
        m_Doc.ShowTextAt(172, Y, FormattaADestra(Dato(392), 13, 2))
        m_Doc.ShowTextAt(262, Y, FormattaADestra(Dato(393), 8, 2))

        ' Output handling is left to SalvaFile, which receives the filled document.
        SalvaFile(m_Doc)

    End Sub

End Class
