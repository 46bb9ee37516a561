' Fills page 3 of the summary form: it opens the template "3.pdf" from the class's PathModelli
' folder, stamps text over it at fixed page coordinates, and passes the builder to SalvaFile. The
' caller supplies one flat string array, Dato, in which each form box reads a fixed index, here
' 411 through 632 with gaps. Row by row, amounts go through BasCostanti.FormattaADestra, yes/no
' flags through BasCostanti.DaBooleanAX, and codes are printed as they come. The Open call must
' come before the text calls, and SalvaFile comes last.
Partial Public Class clsStampaModelloSintetico

    ''' <summary>
    ''' Dato must have at least 633 elements, because index 632 is read. Arrays are reference types,
    ''' so the in-place rewrites below ("0" to "" and "" to "0") change the caller's own array even
    ''' though it is passed ByVal.
    ''' </summary>
    Public Sub CreaFoglio3(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String)
        Dim PdfBuilder As PDFCreatorPilotLib.PDFDocument4 = New PDFCreatorPilotLib.PDFDocument4Class
        Dim Riga As Integer = 0
        Dim Font As Integer
        Dim mod1 As String = ""
        Dim mod2 As String = ""

        PdfBuilder.SetLicenseData("ZallaFen", "YOUR-LICENSE-KEY")
        PdfBuilder.Open(PathModelli & "\3.pdf", "")
        ' Lucida Console is monospaced, so at size 8 strings of the same length take the same
        ' width, which keeps padded figures lined up in each column.
        Font = PdfBuilder.AddFont("Lucida Console", False, False, False, False, PDFCreatorPilotLib.fontCharset.CHARSET_DEFAULT)
        PdfBuilder.UseFont(Font, 8)
        PdfBuilder.ShowTextAt(128, 27, CF)

        ' A two-character MODULO is split into two boxes at x 544 and 560. A single character goes
        ' to the right-hand box, so "7" lands where the units digit of "07" would. An empty value,
        ' or one longer than two characters, prints nothing.
        If Len(MODULO) = 2 Then
            mod1 = Mid(MODULO, 1, 1)
            mod2 = Mid(MODULO, 2, 1)
            PdfBuilder.ShowTextAt(544, 27, mod1)
            PdfBuilder.ShowTextAt(560, 27, mod2)
        ElseIf Len(MODULO) = 1 Then
            mod1 = Mid(MODULO, 1, 1)
            PdfBuilder.ShowTextAt(560, 27, mod1)
        End If

        Riga = 77
        ' Only the exact string "0" is blanked, so an unset code leaves its box empty; "00" or "
        ' 0" would still print.
        If Dato(411) = "0" Then Dato(411) = ""
        PdfBuilder.ShowTextAt(134, Riga, Dato(411))
        ' The width-like second argument varies by row (10, 13, 8, 16, 11) to fit each box group,
        ' while the third argument is 2 on every call.
        PdfBuilder.ShowTextAt(188, Riga, BasCostanti.FormattaADestra(Dato(412), 10, 2))
        PdfBuilder.ShowTextAt(288, Riga, BasCostanti.FormattaADestra(Dato(413), 10, 2))
        ' The date is printed only if it is non-empty and IsDate accepts it under the current
        ' culture; otherwise the three boxes stay empty. Day and month are padded by "00", so 5
        ' March 2021 prints "05", "03" and "2021".
        If Len(Dato(415)) > 0 Then
            If IsDate(Dato(415)) Then
                PdfBuilder.ShowTextAt(487, Riga, Format(CDate(Dato(415)).Day, "00"))
                PdfBuilder.ShowTextAt(509, Riga, Format(CDate(Dato(415)).Month, "00"))
                PdfBuilder.ShowTextAt(529, Riga, CDate(Dato(415)).Year)
            End If
        End If

        Riga = 125
        PdfBuilder.ShowTextAt(142, Riga, BasCostanti.FormattaADestra(Dato(416), 13, 2))
        PdfBuilder.ShowTextAt(244, Riga, BasCostanti.FormattaADestra(Dato(417), 13, 2))
        PdfBuilder.ShowTextAt(344, Riga, BasCostanti.FormattaADestra(Dato(418), 13, 2))
        PdfBuilder.ShowTextAt(448, Riga, BasCostanti.FormattaADestra(Dato(419), 13, 2))
        ' Same rule as above: an exact "0" is blanked before printing.
        If Dato(420) = "0" Then Dato(420) = ""
        PdfBuilder.ShowTextAt(544, Riga, Dato(420))

        Riga = 160
        PdfBuilder.ShowTextAt(142, Riga, BasCostanti.FormattaADestra(Dato(421), 13, 2))
        PdfBuilder.ShowTextAt(244, Riga, BasCostanti.FormattaADestra(Dato(422), 13, 2))
        PdfBuilder.ShowTextAt(344, Riga, BasCostanti.FormattaADestra(Dato(423), 13, 2))

        Riga = 198
        PdfBuilder.ShowTextAt(142, Riga, BasCostanti.FormattaADestra(Dato(431), 13, 2))
        ' The three code boxes on this row (432, 434, 436) each alternate with an amount, and each
        ' code is blanked when it is "0".
        If Dato(432) = "0" Then Dato(432) = ""
        PdfBuilder.ShowTextAt(231, Riga, Dato(432))
        PdfBuilder.ShowTextAt(268, Riga, BasCostanti.FormattaADestra(Dato(433), 10, 2))
        If Dato(434) = "0" Then Dato(434) = ""
        PdfBuilder.ShowTextAt(347, Riga, Dato(434))
        PdfBuilder.ShowTextAt(386, Riga, BasCostanti.FormattaADestra(Dato(435), 10, 2))
        If Dato(436) = "0" Then Dato(436) = ""
        PdfBuilder.ShowTextAt(463, Riga, Dato(436))
        PdfBuilder.ShowTextAt(500, Riga, BasCostanti.FormattaADestra(Dato(437), 10, 2))

        Riga = 232
        PdfBuilder.ShowTextAt(142, Riga, BasCostanti.FormattaADestra(Dato(440), 13, 2))
        PdfBuilder.ShowTextAt(235, Riga, BasCostanti.FormattaADestra(Dato(441), 13, 2))
        PdfBuilder.ShowTextAt(332, Riga, BasCostanti.FormattaADestra(Dato(442), 13, 2))
        ' An empty string becomes "0" so that CBool does not throw on it. CBool("0") is False and
        ' CBool("1") is True. A non-numeric value other than "True"/"False" still raises
        ' InvalidCastException and stops the page.
        If Len(Dato(444)) = 0 Then Dato(444) = "0"
        PdfBuilder.ShowTextAt(440, Riga, BasCostanti.DaBooleanAX(CBool(Dato(444))))

        Riga = 278
        PdfBuilder.ShowTextAt(125, Riga, BasCostanti.FormattaADestra(Dato(455), 8, 2))
        PdfBuilder.ShowTextAt(190, Riga, BasCostanti.FormattaADestra(Dato(456), 8, 2))
        PdfBuilder.ShowTextAt(254, Riga, BasCostanti.FormattaADestra(Dato(457), 8, 2))
        ' Dato(462) and Dato(464) are printed unformatted and are not blanked, so a "0" here
        ' appears on the page.
        PdfBuilder.ShowTextAt(333, Riga, Dato(462))
        PdfBuilder.ShowTextAt(362, Riga, BasCostanti.FormattaADestra(Dato(463), 8, 2))
        PdfBuilder.ShowTextAt(414, Riga, Dato(464))
        PdfBuilder.ShowTextAt(444, Riga, BasCostanti.FormattaADestra(Dato(465), 8, 2))

        Riga = 318
        PdfBuilder.ShowTextAt(142, Riga, BasCostanti.FormattaADestra(Dato(469), 10, 2))
        PdfBuilder.ShowTextAt(235, Riga, BasCostanti.FormattaADestra(Dato(471), 10, 2))
        ' Same empty-to-"0" guard as Dato(444) before the boolean conversion.
        If Len(Dato(472)) = 0 Then Dato(472) = "0"
        PdfBuilder.ShowTextAt(340, Riga, BasCostanti.DaBooleanAX(CBool(Dato(472))))
        ' Dato(473) is printed unformatted, between a flag and an amount.
        PdfBuilder.ShowTextAt(383, Riga, Dato(473))
        PdfBuilder.ShowTextAt(430, Riga, BasCostanti.FormattaADestra(Dato(474), 10, 2))

        Riga = 353
        ' The rows at 353 and 386 use width 16. The rows from 450 onward use 11.
        PdfBuilder.ShowTextAt(125, Riga, BasCostanti.FormattaADestra(Dato(481), 16, 2))
        PdfBuilder.ShowTextAt(240, Riga, BasCostanti.FormattaADestra(Dato(482), 16, 2))
        PdfBuilder.ShowTextAt(362, Riga, BasCostanti.FormattaADestra(Dato(483), 16, 2))

        Riga = 386
        PdfBuilder.ShowTextAt(125, Riga, BasCostanti.FormattaADestra(Dato(496), 16, 2))
        PdfBuilder.ShowTextAt(240, Riga, BasCostanti.FormattaADestra(Dato(497), 16, 2))
        PdfBuilder.ShowTextAt(362, Riga, BasCostanti.FormattaADestra(Dato(498), 16, 2))
        PdfBuilder.ShowTextAt(464, Riga, BasCostanti.FormattaADestra(Dato(499), 16, 2))

        Riga = 413
        PdfBuilder.ShowTextAt(125, Riga, BasCostanti.FormattaADestra(Dato(500), 16, 2))
        PdfBuilder.ShowTextAt(240, Riga, BasCostanti.FormattaADestra(Dato(501), 16, 2))

        Riga = 450
        PdfBuilder.ShowTextAt(125, Riga, BasCostanti.FormattaADestra(Dato(511), 11, 2))
        PdfBuilder.ShowTextAt(240, Riga, BasCostanti.FormattaADestra(Dato(512), 11, 2))
        PdfBuilder.ShowTextAt(362, Riga, BasCostanti.FormattaADestra(Dato(513), 11, 2))
        PdfBuilder.ShowTextAt(464, Riga, BasCostanti.FormattaADestra(Dato(514), 11, 2))

        Riga = 484
        PdfBuilder.ShowTextAt(125, Riga, BasCostanti.FormattaADestra(Dato(515), 11, 2))
        PdfBuilder.ShowTextAt(218, Riga, BasCostanti.FormattaADestra(Dato(516), 11, 2))
        PdfBuilder.ShowTextAt(318, Riga, BasCostanti.FormattaADestra(Dato(517), 11, 2))
        PdfBuilder.ShowTextAt(391, Riga, BasCostanti.FormattaADestra(Dato(518), 11, 2))


        Riga = 534
        PdfBuilder.ShowTextAt(125, Riga, BasCostanti.FormattaADestra(Dato(531), 11, 2))
        PdfBuilder.ShowTextAt(218, Riga, BasCostanti.FormattaADestra(Dato(532), 11, 2))
        PdfBuilder.ShowTextAt(304, Riga, BasCostanti.FormattaADestra(Dato(533), 11, 2))
        PdfBuilder.ShowTextAt(391, Riga, BasCostanti.FormattaADestra(Dato(534), 11, 2))
        PdfBuilder.ShowTextAt(478, Riga, BasCostanti.FormattaADestra(Dato(535), 11, 2))

        Riga = 555
        ' Dato(536) is printed raw at the start of the row, and the two amounts sit at the same x
        ' positions (391, 478) as the row above.
        PdfBuilder.ShowTextAt(132, Riga, Dato(536))
        PdfBuilder.ShowTextAt(391, Riga, BasCostanti.FormattaADestra(Dato(538), 11, 2))
        PdfBuilder.ShowTextAt(478, Riga, BasCostanti.FormattaADestra(Dato(539), 11, 2))

        Riga = 580
        PdfBuilder.ShowTextAt(125, Riga, BasCostanti.FormattaADestra(Dato(540), 11, 2))
        PdfBuilder.ShowTextAt(218, Riga, BasCostanti.FormattaADestra(Dato(541), 11, 2))
        PdfBuilder.ShowTextAt(304, Riga, BasCostanti.FormattaADestra(Dato(542), 11, 2))
        PdfBuilder.ShowTextAt(391, Riga, BasCostanti.FormattaADestra(Dato(543), 11, 2))

        Riga = 606
        PdfBuilder.ShowTextAt(125, Riga, BasCostanti.FormattaADestra(Dato(544), 11, 2))
        PdfBuilder.ShowTextAt(218, Riga, BasCostanti.FormattaADestra(Dato(545), 11, 2))
        PdfBuilder.ShowTextAt(304, Riga, BasCostanti.FormattaADestra(Dato(546), 11, 2))

        Riga = 641
        PdfBuilder.ShowTextAt(125, Riga, BasCostanti.FormattaADestra(Dato(561), 11, 2))
        PdfBuilder.ShowTextAt(235, Riga, BasCostanti.FormattaADestra(Dato(562), 11, 2))
        PdfBuilder.ShowTextAt(346, Riga, BasCostanti.FormattaADestra(Dato(563), 11, 2))
        PdfBuilder.ShowTextAt(456, Riga, BasCostanti.FormattaADestra(Dato(564), 11, 2))

        Riga = 678
        ' The leading code of this row is blanked on "0". The next five amounts fill the boxes at
        ' x 176 to 491, and the row at 700 repeats the pattern shifted left.
        If Dato(571) = "0" Then Dato(571) = ""
        PdfBuilder.ShowTextAt(132, Riga, Dato(571))
        PdfBuilder.ShowTextAt(176, Riga, BasCostanti.FormattaADestra(Dato(572), 11, 2))
        PdfBuilder.ShowTextAt(257, Riga, BasCostanti.FormattaADestra(Dato(573), 11, 2))
        PdfBuilder.ShowTextAt(333, Riga, BasCostanti.FormattaADestra(Dato(574), 11, 2))
        PdfBuilder.ShowTextAt(412, Riga, BasCostanti.FormattaADestra(Dato(575), 11, 2))
        PdfBuilder.ShowTextAt(491, Riga, BasCostanti.FormattaADestra(Dato(576), 11, 2))

        Riga = 700
        PdfBuilder.ShowTextAt(125, Riga, BasCostanti.FormattaADestra(Dato(577), 11, 2))
        PdfBuilder.ShowTextAt(204, Riga, BasCostanti.FormattaADestra(Dato(578), 11, 2))
        PdfBuilder.ShowTextAt(283, Riga, BasCostanti.FormattaADestra(Dato(579), 11, 2))
        PdfBuilder.ShowTextAt(360, Riga, BasCostanti.FormattaADestra(Dato(580), 11, 2))
        PdfBuilder.ShowTextAt(453, Riga, BasCostanti.FormattaADestra(Dato(581), 11, 2))

        Riga = 738
        ' This pair of rows (738 and 762) repeats the layout of 678 and 700 at index 591 onward.
        ' The last column moves to x 463 instead of 453.
        If Dato(591) = "0" Then Dato(591) = ""
        PdfBuilder.ShowTextAt(132, Riga, Dato(591))
        PdfBuilder.ShowTextAt(176, Riga, BasCostanti.FormattaADestra(Dato(592), 11, 2))
        PdfBuilder.ShowTextAt(257, Riga, BasCostanti.FormattaADestra(Dato(593), 11, 2))
        PdfBuilder.ShowTextAt(333, Riga, BasCostanti.FormattaADestra(Dato(594), 11, 2))
        PdfBuilder.ShowTextAt(412, Riga, BasCostanti.FormattaADestra(Dato(595), 11, 2))
        PdfBuilder.ShowTextAt(491, Riga, BasCostanti.FormattaADestra(Dato(596), 11, 2))

        Riga = 762
        PdfBuilder.ShowTextAt(125, Riga, BasCostanti.FormattaADestra(Dato(597), 11, 2))
        PdfBuilder.ShowTextAt(204, Riga, BasCostanti.FormattaADestra(Dato(598), 11, 2))
        PdfBuilder.ShowTextAt(283, Riga, BasCostanti.FormattaADestra(Dato(599), 11, 2))
        PdfBuilder.ShowTextAt(360, Riga, BasCostanti.FormattaADestra(Dato(600), 11, 2))
        PdfBuilder.ShowTextAt(463, Riga, BasCostanti.FormattaADestra(Dato(601), 11, 2))

        Riga = 809
        PdfBuilder.ShowTextAt(125, Riga, BasCostanti.FormattaADestra(Dato(611), 11, 2))
        PdfBuilder.ShowTextAt(231, Riga, BasCostanti.FormattaADestra(Dato(612), 11, 2))
        ' Indices on this row jump from 612 to 631, so adjacent boxes here do not map to adjacent
        ' Dato entries.
        PdfBuilder.ShowTextAt(347, Riga, BasCostanti.FormattaADestra(Dato(631), 11, 2))
        PdfBuilder.ShowTextAt(491, Riga, BasCostanti.FormattaADestra(Dato(632), 11, 2))


        ' The builder is not closed here; SalvaFile receives it after every field has been
        ' written.
        SalvaFile(PdfBuilder)
    End Sub

End Class
