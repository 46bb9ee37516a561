' Fills a page PDF template with one record's values and saves it. The template is opened from
' PathModelli & "\4.pdf". The code writes text at fixed page coordinates in one 8-point font:
' first the header fields, then a grid built from DatoG, then single values from Dato. The
' finished document goes to SalvaFile. DatoG and Dato(706) are rewritten in place, so the caller's
' arrays also see the blanked zeros and "X" flags.
Partial Public Class clsStampaModelloSintetico

    ''' <summary>
    ''' DatoG must hold indices 1 to 67 and Dato index 775, or an IndexOutOfRangeException is raised
    ''' partway through, before SalvaFile runs.
    ''' </summary>
    Sub CreaFoglio4(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String, ByVal DatoG() As String)

        Dim Doc As PDFCreatorPilotLib.PDFDocument4
        Dim Font As Integer

        Dim Cont As Short
        Dim Riga As Integer
        Dim Mod1 As String = ""
        Dim Mod2 As String = ""

        Doc = New PDFCreatorPilotLib.PDFDocument4
        Doc.SetLicenseData("YOUR_LICENSE_NAME", "YOUR_LICENSE_KEY")
        Doc.Open(PathModelli & "\4.pdf")
        ' All text uses this one font handle at size 8. In a fixed-width font, strings of equal
        ' length take equal width, so padded values line up in their columns.
        Font = Doc.AddFont("Lucida Console")
        Doc.UseFont(Font, 8)

        Doc.ShowTextAt(128, 27, CF)

        ' A two-character MODULO prints its characters at x 544 and 560. A single character goes
        ' only to x 560, so "7" lands where the second character of "17" would. Any other length
        ' prints nothing.
        If Len(MODULO) = 2 Then
            Mod1 = Mid(MODULO, 1, 1)
            Mod2 = Mid(MODULO, 2, 1)
            '24/02/2005
            Doc.ShowTextAt(544, 27, Mod1)
            Doc.ShowTextAt(560, 27, Mod2)
        ElseIf Len(MODULO) = 1 Then
            Mod1 = Mid(MODULO, 1, 1)
            '24/02/2005
            Doc.ShowTextAt(560, 27, Mod1)
        End If

        ' Values are normalised before any grid text is drawn. Amounts in columns x 435, 473 and
        ' 500 that equal "0" become blank. Flags in the x 545 column become "X" or "": "True" and
        ' "-1" give "X", "False" and "0" give "". An existing "X" is kept as it is. Non-boolean
        ' text such as "abc" makes CBool throw InvalidCastException.
        For Cont = 1 To 67
            Select Case Cont
                Case 3, 7, 8, 9, 15, 16, 17, 23, 24, 25, 31, 32, 33, 39, 40, 41, 47, 48, 49, 55, 56, 57, 63, 64, 65
                    If DatoG(Cont) = "0" Then
                        DatoG(Cont) = ""
                    End If
                Case 1, 10, 18, 26, 34, 42, 50, 58, 66
                    ' Only a non-empty value is converted: CBool cannot convert an empty string.
                    If Len(DatoG(Cont)) > 0 Then
                        If DatoG(Cont) <> "X" Then
                            If CBool(DatoG(Cont)) Then
                                DatoG(Cont) = "X"
                            Else
                                DatoG(Cont) = ""
                            End If
                        End If
                    End If
            End Select
        Next Cont

        ' The first row carries only three values, and DatoG(1) is a flag printed at x 139 rather
        ' than at x 545.
        Riga = 73
        Doc.ShowTextAt(139, Riga, DatoG(1))
        Doc.ShowTextAt(242, Riga, DatoG(2))
        Doc.ShowTextAt(435, Riga, DatoG(3))

        ' This row has seven values and no x 175 column. From row 98 on, each row is 12 points
        ' lower and takes eight consecutive indices, 11+8k to 18+8k. For k = 6 that is row 170
        ' with indices 59 to 66.
        Riga = 85
        Doc.ShowTextAt(139, Riga, DatoG(4))
        Doc.ShowTextAt(213, Riga, DatoG(5))
        Doc.ShowTextAt(242, Riga, DatoG(6))
        Doc.ShowTextAt(435, Riga, DatoG(7))
        Doc.ShowTextAt(473, Riga, DatoG(8))
        Doc.ShowTextAt(500, Riga, FormattaADestra(DatoG(9), 1, 3))
        Doc.ShowTextAt(545, Riga, DatoG(10))

        Riga = 98
        Doc.ShowTextAt(139, Riga, DatoG(11))
        Doc.ShowTextAt(175, Riga, DatoG(12))
        Doc.ShowTextAt(213, Riga, DatoG(13))
        Doc.ShowTextAt(242, Riga, DatoG(14))
        Doc.ShowTextAt(435, Riga, DatoG(15))
        Doc.ShowTextAt(473, Riga, DatoG(16))
        Doc.ShowTextAt(500, Riga, FormattaADestra(DatoG(17), 1, 3))
        Doc.ShowTextAt(545, Riga, DatoG(18))

        Riga = 110
        Doc.ShowTextAt(139, Riga, DatoG(19))
        Doc.ShowTextAt(175, Riga, DatoG(20))
        Doc.ShowTextAt(213, Riga, DatoG(21))
        Doc.ShowTextAt(242, Riga, DatoG(22))
        Doc.ShowTextAt(435, Riga, DatoG(23))
        Doc.ShowTextAt(473, Riga, DatoG(24))
        Doc.ShowTextAt(500, Riga, FormattaADestra(DatoG(25), 1, 3))
        Doc.ShowTextAt(545, Riga, DatoG(26))

        Riga = 122
        Doc.ShowTextAt(139, Riga, DatoG(27))
        Doc.ShowTextAt(175, Riga, DatoG(28))
        Doc.ShowTextAt(213, Riga, DatoG(29))
        Doc.ShowTextAt(242, Riga, DatoG(30))
        Doc.ShowTextAt(435, Riga, DatoG(31))
        Doc.ShowTextAt(473, Riga, DatoG(32))
        Doc.ShowTextAt(500, Riga, FormattaADestra(DatoG(33), 1, 3))
        Doc.ShowTextAt(545, Riga, DatoG(34))

        Riga = 134
        Doc.ShowTextAt(139, Riga, DatoG(35))
        Doc.ShowTextAt(175, Riga, DatoG(36))
        Doc.ShowTextAt(213, Riga, DatoG(37))
        Doc.ShowTextAt(242, Riga, DatoG(38))
        Doc.ShowTextAt(435, Riga, DatoG(39))
        Doc.ShowTextAt(473, Riga, DatoG(40))
        Doc.ShowTextAt(500, Riga, FormattaADestra(DatoG(41), 1, 3))
        Doc.ShowTextAt(545, Riga, DatoG(42))

        Riga = 146
        Doc.ShowTextAt(139, Riga, DatoG(43))
        Doc.ShowTextAt(175, Riga, DatoG(44))
        Doc.ShowTextAt(213, Riga, DatoG(45))
        Doc.ShowTextAt(242, Riga, DatoG(46))
        Doc.ShowTextAt(435, Riga, DatoG(47))
        Doc.ShowTextAt(473, Riga, DatoG(48))
        Doc.ShowTextAt(500, Riga, FormattaADestra(DatoG(49), 1, 3))
        Doc.ShowTextAt(545, Riga, DatoG(50))

        Riga = 158
        Doc.ShowTextAt(139, Riga, DatoG(51))
        Doc.ShowTextAt(175, Riga, DatoG(52))
        Doc.ShowTextAt(213, Riga, DatoG(53))
        Doc.ShowTextAt(242, Riga, DatoG(54))
        Doc.ShowTextAt(435, Riga, DatoG(55))
        Doc.ShowTextAt(473, Riga, DatoG(56))
        Doc.ShowTextAt(500, Riga, FormattaADestra(DatoG(57), 1, 3))
        Doc.ShowTextAt(545, Riga, DatoG(58))

        Riga = 170
        Doc.ShowTextAt(139, Riga, DatoG(59))
        Doc.ShowTextAt(175, Riga, DatoG(60))
        Doc.ShowTextAt(213, Riga, DatoG(61))
        Doc.ShowTextAt(242, Riga, DatoG(62))
        Doc.ShowTextAt(435, Riga, DatoG(63))
        Doc.ShowTextAt(473, Riga, DatoG(64))
        Doc.ShowTextAt(500, Riga, FormattaADestra(DatoG(65), 1, 3))
        Doc.ShowTextAt(545, Riga, DatoG(66))

        Riga = 182
        ' Index 67 matches no Case in the loop above, so its zero is blanked here instead.
        If DatoG(67) = "0" Then DatoG(67) = ""
        Doc.ShowTextAt(388, Riga, DatoG(67))

        Riga = 219
        Doc.ShowTextAt(135, Riga, Dato(701))
        Doc.ShowTextAt(228, Riga, Dato(702))
        Doc.ShowTextAt(300, Riga, Dato(703))
        Doc.ShowTextAt(358, Riga, FormattaADestra(Dato(704), 11, 2))

        Riga = 242
        Doc.ShowTextAt(135, Riga, Dato(705))
        ' An empty value becomes "0" so that CBool returns False instead of throwing. The rewrite
        ' also persists in the caller's Dato array.
        If Len(Dato(706)) = 0 Then Dato(706) = "0"
        Doc.ShowTextAt(358, Riga, DaBooleanAX(CBool(Dato(706))))

        ' Two blocks share the x columns 125, 240 and 362. Indices 761 to 766 fill rows 281 and
        ' 317, and the first of those rows also uses x 464. Indices 771 to 775 fill rows 353 and
        ' 389.
        Riga = 281
        Doc.ShowTextAt(125, Riga, FormattaADestra(Dato(761), 16, 2))
        Doc.ShowTextAt(240, Riga, FormattaADestra(Dato(762), 16, 2))
        Doc.ShowTextAt(362, Riga, FormattaADestra(Dato(763), 16, 2))
        Doc.ShowTextAt(464, Riga, FormattaADestra(Dato(764), 16, 2))
        Riga = 317
        Doc.ShowTextAt(125, Riga, FormattaADestra(Dato(765), 16, 2))
        Doc.ShowTextAt(240, Riga, FormattaADestra(Dato(766), 16, 2))

        Riga = 353
        Doc.ShowTextAt(125, Riga, FormattaADestra(Dato(771), 16, 2))
        Doc.ShowTextAt(240, Riga, FormattaADestra(Dato(772), 16, 2))
        Doc.ShowTextAt(362, Riga, FormattaADestra(Dato(773), 16, 2))
        Riga = 389
        Doc.ShowTextAt(125, Riga, FormattaADestra(Dato(774), 16, 2))
        Doc.ShowTextAt(240, Riga, FormattaADestra(Dato(775), 16, 2))

        ' Saving must come after every ShowTextAt call, since text added afterwards would not be
        ' in the saved file.
        SalvaFile(Doc)


    End Sub


End Class
