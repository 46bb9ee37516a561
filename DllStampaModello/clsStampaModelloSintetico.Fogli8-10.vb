' Fills three PDF template pages (8.pdf, 9.pdf and 10.pdf under PathModelli) by opening each
' template with PDFCreatorPilot, selecting 8-point Lucida Console, writing strings at fixed page
' coordinates and passing the document to SalvaFile. CreaFoglio8 and CreaFoglio9 read a Dato array
' indexed by field number, and they produce nothing when Dato(1) is empty. CreaFoglio10 places
' sixteen characters of a split code, one per box. Each method builds its own PDFDocument4 and
' shares no state with the others, so they can be called in any order.
Partial Public Class clsStampaModelloSintetico
    ''' <summary>
    ''' Holds indices 0 to 16. CreaFoglio10 has a parameter with the same name, which hides this
    ''' field, so that method reads the array passed to it and not this one.
    ''' </summary>
    Dim CFSPEZZATO(16) As String

    ''' <summary>
    ''' Writes a header with CF and MODULO, then five blocks of the same layout. Block k reads
    ''' Dato(k*100+1) to Dato(k*100+16), with block 0 using 1 to 16, and each block sits about 120
    ''' points lower on the page (rows at 106, 226, 346, 466, 586). Dato is an array, so the "0" to
    ''' "" replacements below also change the caller's array. The array needs at least 417 elements.
    ''' </summary>
    Sub CreaFoglio8(ByVal Dato() As String, ByVal PROGRESSIVO As String, _
               ByVal MODULO As String, ByVal CF As String)

        Dim Pdf8 As New PDFCreatorPilotLib.PDFDocument4
        Dim Font As Integer
        Dim SUBMODULO1 As String = ""
        Dim SUBMODULO2 As String = ""

        ' With an empty first field, no template is opened and no file is saved.
        If Len(Dato(1)) = 0 Then Exit Sub

        Pdf8.SetLicenseData("Studio Esempio", "LICENSE-KEY-PLACEHOLDER")

        Pdf8.Open(PathModelli & "\8.pdf", "")
        Font = Pdf8.AddFont("Lucida Console")
        Pdf8.UseFont(Font, 8)

        Pdf8.ShowTextAt(128, 27, CF)

        ' Two characters fill the two boxes at x 544 and 560. A single character goes in the right
        ' box, so "12" prints 1 at 544 and 2 at 560, while "7" prints 7 at 560. Any other length
        ' prints nothing.
        If Len(MODULO) = 2 Then
            SUBMODULO1 = Mid$(MODULO, 1, 1)
            SUBMODULO2 = Mid$(MODULO, 2, 1)
            Pdf8.ShowTextAt(544, 27, SUBMODULO1)
            Pdf8.ShowTextAt(560, 27, SUBMODULO2)

        ElseIf Len(MODULO) = 1 Then
            SUBMODULO1 = Mid$(MODULO, 1, 1)
            Pdf8.ShowTextAt(560, 27, SUBMODULO1)
        End If

        ' A field holding "0" is blanked so it prints as an empty box. This happens before any of
        ' the writes below read these fields.
        If Dato(101) = "0" Then Dato(101) = ""
        If Dato(105) = "0" Then Dato(105) = ""
        If Dato(114) = "0" Then Dato(114) = ""
        If Dato(115) = "0" Then Dato(115) = ""

        If Dato(201) = "0" Then Dato(201) = ""
        If Dato(205) = "0" Then Dato(205) = ""
        If Dato(214) = "0" Then Dato(214) = ""
        If Dato(215) = "0" Then Dato(215) = ""

        If Dato(301) = "0" Then Dato(301) = ""
        If Dato(305) = "0" Then Dato(305) = ""
        If Dato(314) = "0" Then Dato(314) = ""
        If Dato(315) = "0" Then Dato(315) = ""

        If Dato(401) = "0" Then Dato(401) = ""
        If Dato(405) = "0" Then Dato(405) = ""
        If Dato(413) = "0" Then Dato(413) = ""
        If Dato(414) = "0" Then Dato(414) = ""
        If Dato(415) = "0" Then Dato(415) = ""


        Pdf8.ShowTextAt(118, 106, Dato(1))
        
        ' "0" is cleared before DaBooleanAX turns the value into the text for the tick box.
        If Dato(2) = "0" Then Dato(2) = ""
        Pdf8.ShowTextAt(190, 106, DaBooleanAX(Dato(2)))
        
        If Dato(3) = "0" Then Dato(3) = ""
        Pdf8.ShowTextAt(247, 106, DaBooleanAX(Dato(3)))
        
        Pdf8.ShowTextAt(305, 106, Dato(4))
        Pdf8.ShowTextAt(384, 106, Dato(5))
        Pdf8.ShowTextAt(118, 143, Dato(6))
        Pdf8.ShowTextAt(449, 143, Dato(7))
        ' This value is placed 3 points above the rest of its row, at 140 instead of 143; the
        ' other blocks repeat the same offset (260, 379, 500, 619).
        Pdf8.ShowTextAt(492, 140, Dato(8))
        Pdf8.ShowTextAt(118, 167, Dato(9))
        Pdf8.ShowTextAt(197, 167, Dato(10))
        Pdf8.ShowTextAt(485, 167, Dato(11))
        Pdf8.ShowTextAt(514, 167, Dato(12))
        Pdf8.ShowTextAt(543, 167, Dato(13))
        ' Amount fields go through FormattaADestra with 11 and 2 before they are printed at the
        ' fixed x.
        Pdf8.ShowTextAt(118, 190, FormattaADestra(Dato(14), 11, 2))
        Pdf8.ShowTextAt(213, 190, FormattaADestra(Dato(15), 11, 2))

        If Dato(16) = "0" Then Dato(16) = ""
        Pdf8.ShowTextAt(332, 190, DaBooleanAX(Dato(16)))


        Pdf8.ShowTextAt(118, 226, Dato(101))
        
        If Dato(102) = "0" Then Dato(102) = ""
        Pdf8.ShowTextAt(190, 226, DaBooleanAX(Dato(102)))
        
        If Dato(103) = "0" Then Dato(103) = ""
        Pdf8.ShowTextAt(247, 226, DaBooleanAX(Dato(103)))
        
        Pdf8.ShowTextAt(305, 226, Dato(104))
        Pdf8.ShowTextAt(384, 226, Dato(105))
        Pdf8.ShowTextAt(118, 263, Dato(106))
        Pdf8.ShowTextAt(449, 263, Dato(107))
        Pdf8.ShowTextAt(492, 260, Dato(108))
        Pdf8.ShowTextAt(118, 287, Dato(109))
        Pdf8.ShowTextAt(197, 287, Dato(110))
        Pdf8.ShowTextAt(485, 287, Dato(111))
        Pdf8.ShowTextAt(514, 287, Dato(112))
        Pdf8.ShowTextAt(543, 287, Dato(113))
        Pdf8.ShowTextAt(118, 310, FormattaADestra(Dato(114), 11, 2))
        Pdf8.ShowTextAt(213, 310, FormattaADestra(Dato(115), 11, 2))

        If Dato(116) = "0" Then Dato(116) = ""
        Pdf8.ShowTextAt(332, 310, DaBooleanAX(Dato(116)))

        Pdf8.ShowTextAt(118, 346, Dato(201))
        
        If Dato(202) = "0" Then Dato(202) = ""
        Pdf8.ShowTextAt(190, 346, DaBooleanAX(Dato(202)))
        If Dato(203) = "0" Then Dato(203) = ""
        Pdf8.ShowTextAt(247, 346, DaBooleanAX(Dato(203)))
        Pdf8.ShowTextAt(305, 346, Dato(204))
        Pdf8.ShowTextAt(384, 346, Dato(205))
        Pdf8.ShowTextAt(118, 382, Dato(206))
        Pdf8.ShowTextAt(449, 382, Dato(207))
        Pdf8.ShowTextAt(492, 379, Dato(208))
        Pdf8.ShowTextAt(118, 407, Dato(209))
        Pdf8.ShowTextAt(197, 407, Dato(210))
        Pdf8.ShowTextAt(485, 407, Dato(211))
        Pdf8.ShowTextAt(514, 407, Dato(212))
        Pdf8.ShowTextAt(543, 407, Dato(213))
        Pdf8.ShowTextAt(118, 430, FormattaADestra(Dato(214), 11, 2))
        Pdf8.ShowTextAt(213, 430, FormattaADestra(Dato(215), 11, 2))

        If Dato(216) = "0" Then Dato(216) = ""
        Pdf8.ShowTextAt(332, 430, DaBooleanAX(Dato(216)))

        Pdf8.ShowTextAt(118, 466, Dato(301))
        
        If Dato(302) = "0" Then Dato(302) = ""
        Pdf8.ShowTextAt(190, 466, DaBooleanAX(Dato(302)))
        If Dato(303) = "0" Then Dato(303) = ""
        Pdf8.ShowTextAt(247, 466, DaBooleanAX(Dato(303)))
        Pdf8.ShowTextAt(305, 466, Dato(304))
        Pdf8.ShowTextAt(384, 466, Dato(305))
        Pdf8.ShowTextAt(118, 503, Dato(306))
        Pdf8.ShowTextAt(449, 503, Dato(307))
        Pdf8.ShowTextAt(492, 500, Dato(308))
        Pdf8.ShowTextAt(118, 527, Dato(309))
        Pdf8.ShowTextAt(197, 527, Dato(310))
        Pdf8.ShowTextAt(485, 527, Dato(311))
        Pdf8.ShowTextAt(514, 527, Dato(312))
        Pdf8.ShowTextAt(543, 527, Dato(313))
        Pdf8.ShowTextAt(118, 549, FormattaADestra(Dato(314), 11, 2))
        Pdf8.ShowTextAt(213, 549, FormattaADestra(Dato(315), 11, 2))

        If Dato(316) = "0" Then Dato(316) = ""
        Pdf8.ShowTextAt(332, 549, DaBooleanAX(Dato(316)))

        Pdf8.ShowTextAt(118, 586, Dato(401))
        
        If Dato(402) = "0" Then Dato(402) = ""
        Pdf8.ShowTextAt(190, 586, DaBooleanAX(Dato(402)))
        If Dato(403) = "0" Then Dato(403) = ""
        Pdf8.ShowTextAt(247, 586, DaBooleanAX(Dato(403)))
        
        Pdf8.ShowTextAt(305, 586, Dato(404))
        Pdf8.ShowTextAt(384, 586, Dato(405))
        Pdf8.ShowTextAt(118, 622, Dato(406))
        Pdf8.ShowTextAt(449, 622, Dato(407))
        Pdf8.ShowTextAt(492, 619, Dato(408))
        Pdf8.ShowTextAt(118, 647, Dato(409))
        Pdf8.ShowTextAt(197, 647, Dato(410))
        Pdf8.ShowTextAt(485, 647, Dato(411))
        Pdf8.ShowTextAt(514, 647, Dato(412))
        Pdf8.ShowTextAt(543, 647, Dato(413))
        Pdf8.ShowTextAt(118, 670, FormattaADestra(Dato(414), 11, 2))
        Pdf8.ShowTextAt(213, 670, FormattaADestra(Dato(415), 11, 2))

        If Dato(416) = "0" Then Dato(416) = ""
        Pdf8.ShowTextAt(332, 670, DaBooleanAX(Dato(416)))

        ' Saving and naming of the filled page happen in SalvaFile.
        SalvaFile(Pdf8)
    End Sub

    ''' <summary>
    ''' Reads only Dato(1) and Dato(12) to Dato(20); indices 2 to 11 are never read. Unlike
    ''' CreaFoglio8, it does not blank "0" values.
    ''' </summary>
    Sub CreaFoglio9(ByVal Dato() As String)

        Dim Pdf9 As New PDFCreatorPilotLib.PDFDocument4
        Dim Font As Integer

        If Len(Dato(1)) = 0 Then Exit Sub

        Pdf9.SetLicenseData("Studio Esempio", "LICENSE-KEY-PLACEHOLDER")
        Pdf9.Open(PathModelli & "\9.pdf", "")

        Font = Pdf9.AddFont("Lucida Console")
        Pdf9.UseFont(Font, 8)

        Pdf9.ShowTextAt(108, 158, Dato(1))

        Pdf9.ShowTextAt(108, 230, Dato(12))

        Pdf9.ShowTextAt(108, 280, Dato(13))
        Pdf9.ShowTextAt(320, 280, Dato(14))
        Pdf9.ShowTextAt(542, 280, Dato(15))

        Pdf9.ShowTextAt(108, 330, Dato(16))
        Pdf9.ShowTextAt(151, 330, Dato(17))
        Pdf9.ShowTextAt(180, 330, Dato(18))
        Pdf9.ShowTextAt(223, 330, Dato(19))
        Pdf9.ShowTextAt(519, 330, Dato(20))

        SalvaFile(Pdf9)
    End Sub

    ''' <summary>
    ''' Has no empty-input check, so it always opens the template and saves a file.
    ''' </summary>
    Sub CreaFoglio10(ByVal CFSPEZZATO() As String)

        Dim Pdf10 As New PDFCreatorPilotLib.PDFDocument4
        Dim Font As Integer
        Dim x As Short = 0

        Pdf10.SetLicenseData("Studio Esempio", "LICENSE-KEY-PLACEHOLDER")
        Pdf10.Open(PathModelli & "\10.pdf", "")

        Font = Pdf10.AddFont("Lucida Console")
        Pdf10.UseFont(Font, 8)

        ' Box positions start at x 92 and step 14 points each. Position 1 prints at 92, position 2
        ' at 106 and position 16 at 92 + 15*14 = 302. Index 0 of the array is never read, so it
        ' needs at least 17 elements.
        x = 92
        For Posizione As Integer = 1 To 16
            Pdf10.ShowTextAt(x, 31, CFSPEZZATO(Posizione))
            x = x + 14
        Next

        SalvaFile(Pdf10)
    End Sub
End Class
