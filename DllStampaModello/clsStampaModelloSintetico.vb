' Builds the printed model for one declaration of one company by reading database rows and passing
' String arrays to the CreaFoglio methods. IniziaStampa opens the connection, checks the
' templates, loads the company record and signature date, then walks each person row of table D.
' For each person it walks that person's modules in G1 (with G2 and G3), then H, then L. Each
' array slot is filled from the column whose numeric suffix equals the slot index. NomeColonnaD
' turns the caller's sort name into a real column of D before the person query is built.
Partial Public Class clsStampaModelloSintetico

    ''' <summary>
    ''' Resp starts True and is then replaced by the result of ControllaEsistenzaModelli. The
    ''' handler sets it False only when GestioneERRORE answers "N"; errors that resume leave it
    ''' unchanged. Progressivo 0 adds no single-progressive filter here. An empty
    ''' CampoOrdinamentoDaStampare adds no value filter. CampoDOrdinamento is matched against the
    ''' columns of D without regard to case.
    ''' </summary>
    Public Function IniziaStampa(ByVal Path As String, ByVal Idc As String, iStringaConnessioneDB As String, ByVal CodiceAzienda As String, ByVal Progressivo As Long, ByVal CampoDOrdinamento As String, CampoOrdinamentoDaStampare As String) As Boolean

        Dim Resp As Boolean
        Resp = True

        ' From here on any runtime error jumps to errori, such as a Null read straight into a
        ' String or a column name the recordset lacks. When the handler resumes, execution goes on
        ' with the statement after the failing one, so only that assignment or call is skipped and
        ' the run continues.
        On Error GoTo errori

        ' Each array is declared by its upper bound, so Cmodello01(44) has slots 0 to 44. Slots
        ' are addressed by the numeric suffix of the source column, which is why modello1001
        ' reaches 393 and modello1004 reaches 920 even though many slots in between are never
        ' filled.
        Dim Cmodello01(44) As String
        Dim modello1001(393) As String
        Dim modello1002(632) As String
        Dim modello1003(775) As String
        Dim modello1004(920) As String
        Dim qDB006(67) As String
        Dim qDC001(12) As String
        Dim qDC002(12) As String
        Dim qDC003(12) As String
        Dim qDC004(12) As String
        Dim qDC007(12) As String
        Dim modelloLB(416) As String
        Dim modelloAU(138) As String
        ' The fill loops below use slots 1 to 16 for one character each, so a 16-character value
        ' fits exactly. A longer source value would index past slot 16 and raise an error handled
        ' by errori.
        Dim CFRappresentante(16) As String
        Dim CFVuoto(16) As String

        Dim AzIRAP As String = ""
        Dim AzCOGNOME As String = ""
        Dim AzNOME As String = ""
        Dim AzCODICECARICA As String = ""
        Dim AzCOMUNE As String = ""
        Dim AzPR As String = ""
        Dim AzCAP As String = ""
        Dim AzINDIRIZZO As String = ""
        Dim CODATTIVITA As String = ""
        Dim CODSEDE As String = ""
        Dim dataFir As String = ""


        ' The recordsets follow the nesting. ril holds the company, then the signature row, then
        ' the person rows of D. ril1 holds the current person's G1, H and L modules. ril2 holds G2
        ' and then the G3 annotation read. ril3 holds the G3 values for modello1004.
        Dim ril As New ADODB.Recordset
        Dim ril1 As New ADODB.Recordset
        Dim ril2 As New ADODB.Recordset
        Dim ril3 As New ADODB.Recordset

        Dim Ripetuto As Boolean = False

        ' K1 is the counter of every For loop in the method, including the nested ones. None of
        ' the enclosing Do loops iterates on K1, so reusing it inside them does not disturb the
        ' outer walk.
        Dim K1 As Integer


        ' The list view and PDFPrincipale are reset before any work, so output from a previous
        ' call does not mix with this run.
        FrmL.lstvLista.Items.Clear()
        PDFPrincipale = Nothing

        ' PathModelli and IDs are set as shared state rather than passed to the sheet methods. IDs
        ' receives Idc as the caller passed it, before the numeric normalization two lines below.
        PathModelli = Path
        IDs = Idc

        ' Single quotes are doubled because both values are embedded inside single-quoted SQL
        ' literals. For example, D'ARCO becomes D''ARCO, which the database reads back as D'ARCO.
        CodiceAzienda = Replace(CodiceAzienda, "'", "''")
        CampoOrdinamentoDaStampare = Replace(CampoOrdinamentoDaStampare, "'", "''")
        ' Val keeps only the leading number and Str adds a leading space for positive values,
        ' which Trim removes. For example, "12abc" becomes 12, then " 12", then "12". A
        ' non-numeric "abc" becomes "0", which then matches no row.
        Idc = Trim(Str(Val(Idc)))


        ' Every query below passes BasCostanti.Base as its connection. Base is closed before
        ' returning on both the normal path and the error path that stops the run.
        Call BasCostanti.ApriDataBase(iStringaConnessioneDB)

        ' All data reading and sheet building sits inside this If. When the template check fails,
        ' no query runs and the method still closes Base and returns False.
        Resp = ControllaEsistenzaModelli(Path)
        If Resp = True Then

            'AZIENDA  
            For K1 = 0 To 16
                ' CFVuoto is cleared over its full range 0 to 16.
                CFVuoto(K1) = ""
            Next K1

            ' For example, Progressivo 5 gives " AND PROGRESSIVO=5 ", which is appended to the D
            ' query so only that person is printed.
            If Progressivo <> 0 Then
                FiltroSingoloProgressivo = " AND PROGRESSIVO=" & Progressivo & " "
            End If

            Cursor.Current = Cursors.WaitCursor
            ' The progress form and the wait cursor are shown before the first query. The cursor
            ' is reset to default on both exits.
            frmProg = New frmProgresso
            frmProg.Show()


            ril = New ADODB.Recordset

            ' The company is looked up by the quoted code alone, and only its first matching row
            ' is used.
            ril.Open("SELECT * FROM AB_AZIENDE WHERE CodiceAz='" & CodiceAzienda & "'", BasCostanti.Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)


            ' If no company row matches, the local Az strings, CODATTIVITA and CODSEDE stay empty,
            ' and the shared company fields are not assigned here.
            If Not ril.EOF Then

                ' The tax code is kept twice: whole in CFAZINTERO and one character per slot in
                ' CFAZ.
                CFAZINTERO = ril.Fields("CF").Value

                ' Mid(value, K1, 1) puts character K1 into slot K1. For example, an 11-character
                ' code fills CFAZ(1) to CFAZ(11) and leaves slot 0 and any higher slots as they
                ' were.
                If Len(ril.Fields("CF").Value) > 0 Then
                    For K1 = 1 To Len(ril.Fields("CF").Value)
                        CFAZ(K1) = Mid(ril.Fields("CF").Value, K1, 1)
                    Next K1
                End If

                ' For a natural person, COGNOME and NOME give the two name lines. Otherwise the
                ' single RS value is the denomination and the name is empty.
                If ril.Fields("PERSONA").Value = True Then
                    DENOMINAZIONEAZ = ril.Fields("COGNOME").Value
                    NOMEAZ = ril.Fields("NOME").Value
                Else
                    DENOMINAZIONEAZ = ril.Fields("RS").Value
                    NOMEAZ = ""
                End If


                TELAZ = ril.Fields("TEL_FAX").Value
                EMAILAZ = ril.Fields("EMAIL").Value

                ' The representative's code is split the same way into CFRappresentante, one
                ' character per slot from 1.
                If Len(ril.Fields("RCFRS").Value) > 0 Then
                    For K1 = 1 To Len(ril.Fields("RCFRS").Value)
                        CFRappresentante(K1) = Mid(ril.Fields("RCFRS").Value, K1, 1)
                    Next K1
                End If

                ' These columns are read without a Null check, so a Null here raises an error
                ' handled by errori. COMUNE, PR, CAP, INDIRIZZO, CODICEATTIVITA and CODICESEDE are
                ' later copied into Cmodello01(4) to (11) for every person.
                AzIRAP = ril.Fields("RCF").Value
                AzCODICECARICA = ril.Fields("RCODICECARICA").Value
                AzCOGNOME = ril.Fields("RCOGNOME").Value
                AzNOME = ril.Fields("RNOME").Value
                ' CFINTERMEDIARIO is shared state, set once per run from the company row.
                CFINTERMEDIARIO = ril.Fields("INTCF").Value
                AzCOMUNE = ril.Fields("COMUNE").Value
                AzPR = ril.Fields("PR").Value
                AzCAP = ril.Fields("CAP").Value
                AzINDIRIZZO = ril.Fields("INDIRIZZO").Value

                CODATTIVITA = ril.Fields("CODICEATTIVITA").Value
                CODSEDE = ril.Fields("CODICESEDE").Value

            End If

            ril.Close()
            ril = Nothing


            'Trovo la data della frma
            ril = New ADODB.Recordset
            ' The frontispiece row is found by declaration ID and company. Its DATAFIRMA is kept
            ' as text and parsed separately for each person into Cmodello01(38) to (40).
            ril.Open("SELECT * FROM AB_FRONTESPIZIO WHERE ID=" & Idc & "  AND CodiceAz='" & CodiceAzienda & "'", BasCostanti.Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not ril.EOF Then
                dataFir = ril.Fields("DATAFIRMA").Value

                'RECUPERA LA FIRMA
                If Not IsDBNull(ril.Fields("FIRMAST").Value) Then
                    FIRMA = ril.Fields("FIRMAST").Value
                Else
                    FIRMA = ""
                End If


            End If
            ril.Close()
            ril = Nothing

            '*******  CICLO PER OGNI DICHIARAZIONE PER Idc E CodiceAz
            For K1 = 1 To 16
                ' CFSPEZZATO slots 1 to 16 are blanked before the person loop, and each person's
                ' code is split into them again below.
                CFSPEZZATO(K1) = ""
            Next K1

            Cursor.Current = Cursors.WaitCursor

            ril = New ADODB.Recordset


            ' The caller's sort name is replaced by the exact column name found in D, and that
            ' name is used both for the value filter and for ORDER BY.
            Dim ColonnaOrdinamento As String = NomeColonnaD(CampoDOrdinamento)

            Dim FiltroCampoOrdinamento As String = ""
            ' For example, column COGNOME with value ROSSI gives " AND COGNOME='ROSSI'",
            ' restricting the run to persons with that value.
            If CampoOrdinamentoDaStampare <> "" Then
                FiltroCampoOrdinamento = " AND " & ColonnaOrdinamento & "='" & CampoOrdinamentoDaStampare & "'"
            End If


            ' The query joins the ID, the quoted company code, the optional progressive filter and
            ' the optional value filter, then sorts by the resolved column. For example: SELECT *
            ' FROM D WHERE ID=12 AND CodiceAz='X' AND PROGRESSIVO=5 ORDER BY COGNOME.
            ril.Open("SELECT * FROM D WHERE ID=" & Idc & "  AND CodiceAz='" & CodiceAzienda & "'" & FiltroSingoloProgressivo & FiltroCampoOrdinamento & " ORDER BY " & ColonnaOrdinamento & "", BasCostanti.Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            ' Each D row produces sheets in a fixed order: CreaFoglio1 first, then per G1 module
            ' CreaFoglio2 to CreaFoglio6, then CreaFoglio7 per H module or CreaFoglio9 and
            ' CreaFoglio10 when H has none, then CreaFoglio8 per L module.
            Do While Not ril.EOF

                'QUADRO A 
                SvuotaCampi(Cmodello01, 0, 37)

                ' Slot 0 gets a fixed text value for every person. Slots 1 to 11 repeat the
                ' company data read before the loop, so every person's first sheet carries the
                ' same header.
                Cmodello01(0) = "2019"

                Cmodello01(1) = CFAZINTERO
                Cmodello01(2) = DENOMINAZIONEAZ
                Cmodello01(3) = NOMEAZ
                Cmodello01(4) = AzCOMUNE
                Cmodello01(5) = AzPR
                Cmodello01(6) = AzCAP
                Cmodello01(7) = AzINDIRIZZO
                Cmodello01(8) = TELAZ
                Cmodello01(9) = EMAILAZ
                Cmodello01(10) = CODATTIVITA
                Cmodello01(11) = CODSEDE


                'CF
                Cmodello01(12) = ril.Fields("CF").Value
                ' The person's code goes whole into Cmodello01(12) and, split by character, into
                ' CFSPEZZATO. CreaFoglio10 receives CFSPEZZATO only when the person has no H rows.
                SvuotaCampi(CFSPEZZATO, 1, 16)
                If Len(ril.Fields("CF").Value) > 0 Then
                    For K1 = 1 To Len(ril.Fields("CF").Value)
                        CFSPEZZATO(K1) = Mid(ril.Fields("CF").Value, K1, 1)
                    Next K1
                End If

                Cmodello01(13) = ril.Fields("COGNOME").Value
                Cmodello01(14) = ril.Fields("NOME").Value
                Cmodello01(15) = ril.Fields("SESSO").Value
                ' The three date slots are blanked first, so an empty or unparsable DATANASCITA
                ' leaves them empty rather than holding the previous person's date.
                Cmodello01(16) = ""
                Cmodello01(17) = ""
                Cmodello01(18) = ""
                If Len(ril.Fields("DATANASCITA").Value) > 0 Then
                    If IsDate(ril.Fields("DATANASCITA").Value) = True Then
                        ' Day and month are zero-padded to two digits and the year goes in as an
                        ' Integer. For example, 5 March 1980 gives "05", "03" and "1980".
                        Cmodello01(16) = Format(CDate(ril.Fields("DATANASCITA").Value).Day, "00")
                        Cmodello01(17) = Format(CDate(ril.Fields("DATANASCITA").Value).Month, "00")
                        Cmodello01(18) = CDate(ril.Fields("DATANASCITA").Value).Year
                    End If
                End If
                Cmodello01(19) = ril.Fields("COMUNENASCITA").Value
                Cmodello01(20) = ril.Fields("PRNASCITA").Value
                Cmodello01(21) = ril.Fields("CATECORIEPARTICOLARI").Value
                Cmodello01(22) = ril.Fields("EVENTIECCEZ").Value
                Cmodello01(23) = ril.Fields("CASIDIESCLUSIONE").Value


                Cmodello01(24) = ril.Fields("COMUNE2019").Value
                Cmodello01(25) = ril.Fields("PR2019").Value
                Cmodello01(26) = ril.Fields("CODICECOMUNE2019").Value
                ' The fusion columns are the only ones here checked for Null. When they are Null,
                ' slot 27 or 31 keeps the value left by the earlier clearing call.
                If Not IsDBNull(ril.Fields("FUSIONECOMUNI2019").Value) Then
                    Cmodello01(27) = ril.Fields("FUSIONECOMUNI2019").Value
                End If


                Cmodello01(28) = ril.Fields("COMUNE2020").Value
                Cmodello01(29) = ril.Fields("PR2020").Value
                Cmodello01(30) = ril.Fields("CODICECOMUNE2020").Value
                If Not IsDBNull(ril.Fields("FUSIONECOMUNI2020").Value) Then
                    Cmodello01(31) = ril.Fields("FUSIONECOMUNI2020").Value
                End If


                'DELEGA
                Cmodello01(32) = ril.Fields("RCF").Value
                ' Slots 32 to 37 come from RCF and the E columns of the person row, read without
                ' Null checks.
                Cmodello01(33) = ril.Fields("ECF").Value
                Cmodello01(34) = ril.Fields("ELOCALITA").Value
                Cmodello01(35) = ril.Fields("EINDIRIZZO").Value
                Cmodello01(36) = ril.Fields("ENORESSHUMAKER").Value
                Cmodello01(37) = ril.Fields("ECODICESTATO").Value

                ' The signature date is split exactly as the birth date is. It is blanked first,
                ' so an empty or unparsable DATAFIRMA leaves slots 38 to 40 empty.
                Cmodello01(38) = ""
                Cmodello01(39) = ""
                Cmodello01(40) = ""

                If Len(dataFir) > 0 Then
                    If IsDate(dataFir) = True Then
                        Cmodello01(38) = Format(CDate(dataFir).Day, "00")
                        Cmodello01(39) = Format(CDate(dataFir).Month, "00")
                        Cmodello01(40) = CDate(dataFir).Year
                    End If
                End If


                ' CreaFoglio1 runs once per person, before any of that person's modules.
                CreaFoglio1(Cmodello01)


                ril1 = New ADODB.Recordset
                ' The G1 modules are selected for the current person's PROGRESSIVO and processed
                ' in MODULO order. Each module row drives sheets 2 to 6.
                ril1.Open("SELECT * FROM G1 WHERE ID=" & Idc & " AND CodiceAz='" & CodiceAzienda & "' AND PROGRESSIVO=" & ril.Fields("PROGRESSIVO").Value & " ORDER BY MODULO", BasCostanti.Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                Do While Not ril1.EOF

                    'modello 1001
                    SvuotaCampi(modello1001, 0, 393)
                    ' All working arrays of the module are passed to the clearing call before
                    ' refilling, so no value from the previous module leaks into this one.
                    SvuotaCampi(qDB006, 0, 77)
                    SvuotaCampi(qDC001, 0, 12)
                    SvuotaCampi(qDC002, 0, 12)
                    SvuotaCampi(qDC003, 0, 12)
                    SvuotaCampi(qDC004, 0, qDC004.Length)
                    SvuotaCampi(qDC007, 0, qDC007.Length)


                    For K1 = 1 To 11
                        ' The column name is built from the slot number. K1 = 7 gives "DB001" &
                        ' "007" = "DB001007", and K1 = 121 gives "DB001121", so slot and column
                        ' suffix always match.
                        modello1001(K1) = ril1.Fields("DB001" & Format(K1, "000").ToString).Value
                    Next K1

                    For K1 = 21 To 36
                        modello1001(K1) = ril1.Fields("DB001" & Format(K1, "000").ToString).Value
                    Next K1
                    ' Isolated slots are read one by one because the columns between them are not
                    ' copied into modello1001.
                    modello1001(51) = ril1.Fields("DB001051").Value
                    modello1001(52) = ril1.Fields("DB001052").Value
                    modello1001(53) = ril1.Fields("DB001053").Value
                    modello1001(54) = ril1.Fields("DB001054").Value
                    modello1001(55) = ril1.Fields("DB001055").Value
                    modello1001(63) = ril1.Fields("DB001063").Value
                    modello1001(64) = ril1.Fields("DB001064").Value
                    modello1001(73) = ril1.Fields("DB001073").Value
                    modello1001(74) = ril1.Fields("DB001074").Value
                    modello1001(83) = ril1.Fields("DB001083").Value
                    modello1001(84) = ril1.Fields("DB001084").Value
                    modello1001(93) = ril1.Fields("DB001093").Value
                    modello1001(94) = ril1.Fields("DB001094").Value

                    For K1 = 121 To 127
                        modello1001(K1) = ril1.Fields("DB001" & Format(K1, "000").ToString).Value
                    Next K1
                    For K1 = 131 To 133
                        modello1001(K1) = ril1.Fields("DB001" & Format(K1, "000").ToString).Value
                    Next K1

                    modello1001(263) = ril1.Fields("DB001263").Value
                    modello1001(264) = ril1.Fields("DB001264").Value
                    modello1001(273) = ril1.Fields("DB001273").Value
                    modello1001(274) = ril1.Fields("DB001274").Value
                    modello1001(283) = ril1.Fields("DB001283").Value
                    modello1001(284) = ril1.Fields("DB001284").Value
                    modello1001(293) = ril1.Fields("DB001293").Value
                    modello1001(294) = ril1.Fields("DB001294").Value

                    modello1001(321) = ril1.Fields("DB001321").Value
                    modello1001(322) = ril1.Fields("DB001322").Value
                    modello1001(324) = ril1.Fields("DB001324").Value
                    modello1001(326) = ril1.Fields("DB001326").Value
                    modello1001(327) = ril1.Fields("DB001327").Value
                    modello1001(331) = ril1.Fields("DB001331").Value
                    modello1001(332) = ril1.Fields("DB001332").Value
                    modello1001(333) = ril1.Fields("DB001333").Value

                    For K1 = 341 To 352
                        modello1001(K1) = ril1.Fields("DB001" & Format(K1, "000").ToString).Value
                    Next K1

                    For K1 = 361 To 383
                        modello1001(K1) = ril1.Fields("DB001" & Format(K1, "000").ToString).Value
                    Next K1

                    For K1 = 391 To 393
                        modello1001(K1) = ril1.Fields("DB001" & Format(K1, "000").ToString).Value
                    Next K1

                    ' Each module sheet receives the array plus the module's PROGRESSIVO, its
                    ' MODULO and the person's CF, so the sheet can be tied to its person and
                    ' module.
                    CreaFoglio2(modello1001, ril1.Fields("PROGRESSIVO").Value, ril1.Fields("MODULO").Value, ril.Fields("CF").Value)

                    'modello 1002
                    SvuotaCampi(modello1002, 411, 632)
                    ' modello1002 mixes two tables. Slots 411 to 501 come from the G1 row, and
                    ' slots 511 to 632 come from the matching G2 row below.
                    For K1 = 411 To 413
                        modello1002(K1) = ril1.Fields("DB001" & Format(K1, "000").ToString).Value
                    Next K1

                    For K1 = 415 To 423
                        modello1002(K1) = ril1.Fields("DB001" & Format(K1, "000").ToString).Value
                    Next K1

                    For K1 = 431 To 437
                        modello1002(K1) = ril1.Fields("DB001" & Format(K1, "000").ToString).Value
                    Next K1

                    modello1002(440) = ril1.Fields("DB001440").Value
                    modello1002(441) = ril1.Fields("DB001441").Value
                    modello1002(442) = ril1.Fields("DB001442").Value
                    modello1002(444) = ril1.Fields("DB001444").Value

                    For K1 = 455 To 457
                        modello1002(K1) = ril1.Fields("DB001" & Format(K1, "000").ToString).Value
                    Next K1
                    For K1 = 462 To 465
                        modello1002(K1) = ril1.Fields("DB001" & Format(K1, "000").ToString).Value
                    Next K1

                    modello1002(469) = ril1.Fields("DB001469").Value
                    For K1 = 471 To 474
                        modello1002(K1) = ril1.Fields("DB001" & Format(K1, "000").ToString).Value
                    Next K1
                    modello1002(481) = ril1.Fields("DB001481").Value
                    modello1002(482) = ril1.Fields("DB001482").Value
                    modello1002(483) = ril1.Fields("DB001483").Value

                    For K1 = 496 To 501
                        modello1002(K1) = ril1.Fields("DB001" & Format(K1, "000").ToString).Value
                    Next K1

                    ril2 = New ADODB.Recordset
                    ' G2 is matched on the same ID, company, PROGRESSIVO and MODULO, and only its
                    ' first row is read. When no G2 row exists, sheets 3, 4 and 5 are skipped for
                    ' this module, while sheet 6 is still produced.
                    ril2.Open("SELECT * FROM G2 WHERE ID=" & Idc & " And CodiceAz='" & CodiceAzienda & "' AND PROGRESSIVO=" & ril.Fields("PROGRESSIVO").Value & " AND MODULO=" & ril1.Fields("MODULO").Value & "", BasCostanti.Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    If Not ril2.EOF Then
                        For K1 = 511 To 518
                            modello1002(K1) = ril2.Fields("DB001" & Format(K1, "000").ToString).Value
                        Next K1
                        For K1 = 531 To 536
                            modello1002(K1) = ril2.Fields("DB001" & Format(K1, "000").ToString).Value
                        Next K1
                        For K1 = 538 To 546
                            modello1002(K1) = ril2.Fields("DB001" & Format(K1, "000").ToString).Value
                        Next K1
                        For K1 = 561 To 564
                            modello1002(K1) = ril2.Fields("DB001" & Format(K1, "000").ToString).Value
                        Next K1
                        For K1 = 571 To 581
                            modello1002(K1) = ril2.Fields("DB001" & Format(K1, "000").ToString).Value
                        Next K1
                        For K1 = 591 To 601
                            modello1002(K1) = ril2.Fields("DB001" & Format(K1, "000").ToString).Value
                        Next K1
                        modello1002(611) = ril2.Fields("DB001611").Value
                        modello1002(612) = ril2.Fields("DB001612").Value
                        modello1002(631) = ril2.Fields("DB001631").Value
                        modello1002(632) = ril2.Fields("DB001632").Value

                        ' CreaFoglio3 is called only after both the G1 and the G2 parts of
                        ' modello1002 are filled.
                        CreaFoglio3(modello1002, ril1.Fields("PROGRESSIVO").Value, ril1.Fields("MODULO").Value, ril.Fields("CF").Value)

                        'modello 1003
                        SvuotaCampi(modello1003, 633, 775)
                        ' qDB006 packs the DB6 columns of G2 into consecutive slots. A flag column
                        ' is copied only when it is True, and the stored text is then "True".
                        ' DB601 gives slots 1 to 3.
                        If ril2.Fields("DB601001").Value = True Then qDB006(1) = ril2.Fields("DB601001").Value
                        qDB006(2) = ril2.Fields("DB601004").Value
                        qDB006(3) = ril2.Fields("DB601005").Value

                        ' DB602 takes only F or D and marks slot 4 or 5 with "X". Any other letter
                        ' marks neither.
                        Select Case ril2.Fields("DB602001").Value
                            Case "F"
                                qDB006(4) = "X"
                            Case "D"
                                qDB006(5) = "X"
                        End Select
                        qDB006(6) = ril2.Fields("DB602004").Value
                        qDB006(7) = ril2.Fields("DB602005").Value
                        qDB006(8) = ril2.Fields("DB602006").Value

                        ' B07 wins whenever it is non-empty. Otherwise A07 is used only if its
                        ' decimal value is above zero. For example, B07 "" with A07 "150" stores
                        ' "150", while A07 "0" leaves slot 9 empty.
                        If Len(ril2.Fields("DB602B07").Value) > 0 Then
                            qDB006(9) = ril2.Fields("DB602B07").Value
                        Else
                            If CDec(ril2.Fields("DB602A07").Value) > 0 Then
                                qDB006(9) = ril2.Fields("DB602A07").Value
                            End If
                        End If
                        If ril2.Fields("DB602008").Value = True Then qDB006(10) = ril2.Fields("DB602008").Value

                        ' From DB603 on, each block uses eight slots: three choice marks for F, A
                        ' and D, three values, the B07 or A07 amount, and the flag. Block DB6n
                        ' starts at slot 11 + 8 × (n − 3), so DB603 uses 11 to 18 and DB609 uses
                        ' 59 to 66.
                        Select Case ril2.Fields("DB603001").Value
                            Case "F"
                                qDB006(11) = "X"
                            Case "A"
                                qDB006(12) = "X"
                            Case "D"
                                qDB006(13) = "X"
                        End Select
                        qDB006(14) = ril2.Fields("DB603004").Value
                        qDB006(15) = ril2.Fields("DB603005").Value
                        qDB006(16) = ril2.Fields("DB603006").Value

                        If Len(ril2.Fields("DB603B07").Value) > 0 Then
                            qDB006(17) = ril2.Fields("DB603B07").Value
                        Else
                            If CDec(ril2.Fields("DB603A07").Value) > 0 Then
                                qDB006(17) = ril2.Fields("DB603A07").Value
                            End If
                        End If
                        If ril2.Fields("DB603008").Value = True Then qDB006(18) = ril2.Fields("DB603008").Value

                        Select Case ril2.Fields("DB604001").Value
                            Case "F"
                                qDB006(19) = "X"
                            Case "A"
                                qDB006(20) = "X"
                            Case "D"
                                qDB006(21) = "X"
                        End Select
                        qDB006(22) = ril2.Fields("DB604004").Value
                        qDB006(23) = ril2.Fields("DB604005").Value
                        qDB006(24) = ril2.Fields("DB604006").Value

                        If Len(ril2.Fields("DB604B07").Value) > 0 Then
                            qDB006(25) = ril2.Fields("DB604B07").Value
                        Else
                            If CDec(ril2.Fields("DB604A07").Value) > 0 Then
                                qDB006(25) = ril2.Fields("DB604A07").Value
                            End If
                        End If
                        If ril2.Fields("DB604008").Value = True Then qDB006(26) = ril2.Fields("DB604008").Value

                        Select Case ril2.Fields("DB605001").Value
                            Case "F"
                                qDB006(27) = "X"
                            Case "A"
                                qDB006(28) = "X"
                            Case "D"
                                qDB006(29) = "X"
                        End Select
                        qDB006(30) = ril2.Fields("DB605004").Value
                        qDB006(31) = ril2.Fields("DB605005").Value
                        qDB006(32) = ril2.Fields("DB605006").Value

                        If Len(ril2.Fields("DB605B07").Value) > 0 Then
                            qDB006(33) = ril2.Fields("DB605B07").Value
                        Else
                            If CDec(ril2.Fields("DB605A07").Value) > 0 Then
                                qDB006(33) = ril2.Fields("DB605A07").Value
                            End If
                        End If
                        If ril2.Fields("DB605008").Value = True Then qDB006(34) = ril2.Fields("DB605008").Value

                        Select Case ril2.Fields("DB606001").Value
                            Case "F"
                                qDB006(35) = "X"
                            Case "A"
                                qDB006(36) = "X"
                            Case "D"
                                qDB006(37) = "X"
                        End Select
                        qDB006(38) = ril2.Fields("DB606004").Value
                        qDB006(39) = ril2.Fields("DB606005").Value
                        qDB006(40) = ril2.Fields("DB606006").Value

                        If Len(ril2.Fields("DB606B07").Value) > 0 Then
                            qDB006(41) = ril2.Fields("DB606B07").Value
                        Else
                            If CDec(ril2.Fields("DB606A07").Value) > 0 Then
                                qDB006(41) = ril2.Fields("DB606A07").Value
                            End If
                        End If
                        If ril2.Fields("DB606008").Value = True Then qDB006(42) = ril2.Fields("DB606008").Value

                        Select Case ril2.Fields("DB607001").Value
                            Case "F"
                                qDB006(43) = "X"
                            Case "A"
                                qDB006(44) = "X"
                            Case "D"
                                qDB006(45) = "X"
                        End Select
                        qDB006(46) = ril2.Fields("DB607004").Value
                        qDB006(47) = ril2.Fields("DB607005").Value
                        qDB006(48) = ril2.Fields("DB607006").Value

                        If Len(ril2.Fields("DB607B07").Value) > 0 Then
                            qDB006(49) = ril2.Fields("DB607B07").Value
                        Else
                            If CDec(ril2.Fields("DB607A07").Value) > 0 Then
                                qDB006(49) = ril2.Fields("DB607A07").Value
                            End If
                        End If

                        If ril2.Fields("DB607008").Value = True Then qDB006(50) = ril2.Fields("DB607008").Value

                        Select Case ril2.Fields("DB608001").Value
                            Case "F"
                                qDB006(51) = "X"
                            Case "A"
                                qDB006(52) = "X"
                            Case "D"
                                qDB006(53) = "X"
                        End Select
                        qDB006(54) = ril2.Fields("DB608004").Value
                        qDB006(55) = ril2.Fields("DB608005").Value
                        qDB006(56) = ril2.Fields("DB608006").Value

                        If Len(ril2.Fields("DB608B07").Value) > 0 Then
                            qDB006(57) = ril2.Fields("DB608B07").Value
                        Else
                            If CDec(ril2.Fields("DB608A07").Value) > 0 Then
                                qDB006(57) = ril2.Fields("DB608A07").Value
                            End If
                        End If

                        If ril2.Fields("DB608008").Value = True Then qDB006(58) = ril2.Fields("DB608008").Value

                        Select Case ril2.Fields("DB609001").Value
                            Case "F"
                                qDB006(59) = "X"
                            Case "A"
                                qDB006(60) = "X"
                            Case "D"
                                qDB006(61) = "X"
                        End Select
                        qDB006(62) = ril2.Fields("DB609004").Value
                        qDB006(63) = ril2.Fields("DB609005").Value
                        qDB006(64) = ril2.Fields("DB609006").Value

                        If Len(ril2.Fields("DB609B07").Value) > 0 Then
                            qDB006(65) = ril2.Fields("DB609B07").Value
                        Else
                            If CDec(ril2.Fields("DB609A07").Value) > 0 Then
                                qDB006(65) = ril2.Fields("DB609A07").Value
                            End If
                        End If
                        If ril2.Fields("DB609008").Value = True Then qDB006(66) = ril2.Fields("DB609008").Value
                        ' The last slot, 67, takes DB610001 as stored.
                        qDB006(67) = ril2.Fields("DB610001").Value

                        ' modello1003 is filled only in three slot ranges, 701 to 706, 761 to 766
                        ' and 771 to 775, each read from G2 columns with the same numeric suffix.
                        For K1 = 701 To 706
                            modello1003(K1) = ril2.Fields("DB001" & Format(K1, "000").ToString).Value
                        Next K1
                        For K1 = 761 To 766
                            modello1003(K1) = ril2.Fields("DB001" & Format(K1, "000").ToString).Value
                        Next K1

                        For K1 = 771 To 775
                            modello1003(K1) = ril2.Fields("DB001" & Format(K1, "000").ToString).Value
                        Next K1
                        ' CreaFoglio4 receives both modello1003 and the packed qDB006 array.
                        CreaFoglio4(modello1003, ril1.Fields("PROGRESSIVO").Value, ril1.Fields("MODULO").Value, ril.Fields("CF").Value, qDB006)

                        'modello 1004
                        SvuotaCampi(modello1004, 0, 920)
                        ' Slot 13 is built from two columns joined as text. For example, DC001A13
                        ' "AB" and DC001B13 "12" give "AB12". The other slots from 1 to 51 read
                        ' DC001 plus the three-digit number.
                        For K1 = 1 To 51
                            If K1 <> 13 Then
                                modello1004(K1) = ril2.Fields("DC001" & Format(K1, "000").ToString).Value
                            Else
                                modello1004(K1) = ril2.Fields("DC001A13").Value & ril2.Fields("DC001B13").Value
                            End If
                        Next K1
                        For K1 = 52 To 60
                            modello1004(K1) = ril2.Fields("DC001" & Format(K1, "000").ToString).Value
                        Next K1
                        For K1 = 71 To 76
                            modello1004(K1) = ril2.Fields("DC001" & Format(K1, "000").ToString).Value
                        Next K1


                        ' The first G3 row for the same module adds slots 801 to 813 and slot 920.
                        ' When G3 has no row, those slots stay as cleared.
                        ril3 = New ADODB.Recordset
                        ril3.Open("SELECT * FROM G3 WHERE ID=" & Idc & " And CodiceAz='" & CodiceAzienda & "' AND PROGRESSIVO=" & ril.Fields("PROGRESSIVO").Value & " AND MODULO=" & ril1.Fields("MODULO").Value & "", BasCostanti.Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                        If Not ril3.EOF Then

                            For K1 = 801 To 813
                                modello1004(K1) = ril3.Fields("DF001" & Format(K1, "000").ToString).Value
                            Next K1

                            modello1004(920) = ril3.Fields("DF001920").Value

                        End If
                        ril3.Close()
                        ril3 = Nothing

                        ' Each of the five trimmed values is read as up to 12 positions, where "0"
                        ' becomes empty and any other character becomes "X". For example,
                        ' "010000000001" marks positions 2 and 12. A position past the end of a
                        ' shorter value comes back empty, which is not "0", so it is marked too.
                        modello1004(8) = Trim(modello1004(8))
                        For K1 = 1 To 12
                            qDC001(K1) = Mid(modello1004(8), K1, 1)
                            If qDC001(K1) = "0" Then qDC001(K1) = "" Else qDC001(K1) = "X"
                        Next K1

                        modello1004(36) = Trim(modello1004(36))
                        For K1 = 1 To 12
                            qDC002(K1) = Mid(modello1004(36), K1, 1)
                            If qDC002(K1) = "0" Then qDC002(K1) = "" Else qDC002(K1) = "X"
                        Next K1

                        modello1004(38) = Trim(modello1004(38))
                        For K1 = 1 To 12
                            qDC003(K1) = Mid(modello1004(38), K1, 1)
                            If qDC003(K1) = "0" Then qDC003(K1) = "" Else qDC003(K1) = "X"
                        Next K1

                        modello1004(42) = Trim(modello1004(42))
                        For K1 = 1 To 12
                            qDC004(K1) = Mid(modello1004(42), K1, 1)
                            If qDC004(K1) = "0" Then qDC004(K1) = "" Else qDC004(K1) = "X"
                        Next K1

                        modello1004(48) = Trim(modello1004(48))
                        For K1 = 1 To 12
                            qDC007(K1) = Mid(modello1004(48), K1, 1)
                            If qDC007(K1) = "0" Then qDC007(K1) = "" Else qDC007(K1) = "X"
                        Next K1

                        ' CreaFoglio5 receives modello1004 and the five 12-position mark arrays.
                        CreaFoglio5(modello1004, ril1.Fields("PROGRESSIVO").Value, ril1.Fields("MODULO").Value, ril.Fields("CF").Value, qDC001, qDC002, qDC003, qDC004, qDC007)

                    End If
                    ril2.Close()
                    ril2 = Nothing

                    ril2 = New ADODB.Recordset
                    ' G3 is read again only for ANNOTAZIONI. annotazio stays "" when G3 has no row
                    ' or the column is Null, so CreaFoglio6 always receives text.
                    ril2.Open("SELECT * FROM G3 WHERE ID=" & Idc & " And CodiceAz='" & CodiceAzienda & "' AND PROGRESSIVO=" & ril.Fields("PROGRESSIVO").Value & " AND MODULO=" & ril1.Fields("MODULO").Value & "", BasCostanti.Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    Dim annotazio As Object = ""
                    If Not ril2.EOF Then
                        If Not IsDBNull(ril2.Fields("ANNOTAZIONI").Value) Then
                            annotazio = ril2.Fields("ANNOTAZIONI").Value
                        Else
                            annotazio = ""
                        End If
                    End If
                    ril2.Close()
                    ril2 = Nothing

                    ' CreaFoglio6 runs for every G1 module, whether or not the module had G2 or G3
                    ' rows.
                    CreaFoglio6(annotazio, ril1.Fields("PROGRESSIVO").Value, ril1.Fields("MODULO").Value, ril.Fields("CF").Value)
                    ril1.MoveNext()

                Loop

                ril1.Close()
                ril1 = Nothing

                ' Ripetuto is reset for each person and set by any H row, and it decides the
                ' fallback sheets after the H loop.
                Ripetuto = False

                ril1 = New ADODB.Recordset

                ' The H modules of the same person are processed in MODULO order, and each one
                ' produces one CreaFoglio7 sheet.
                ril1.Open("SELECT * FROM H WHERE ID=" & Idc & " AND CodiceAz='" & CodiceAzienda & "' AND PROGRESSIVO=" & ril.Fields("PROGRESSIVO").Value & " ORDER BY MODULO", BasCostanti.Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                Do While Not ril1.EOF

                    Ripetuto = True

                    SvuotaCampi(modelloAU, 1, 138)

                    ' K1 is advanced after each assignment. For example, after AU001021 it reaches
                    ' 22.
                    K1 = 1
                    modelloAU(K1) = ril1.Fields("AU001001").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001002").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001003").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001004").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001005").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001006").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001007").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001008").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001009").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001010").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001011").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001012").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001013").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001014").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001015").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001016").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001017").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001018").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001019").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001020").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001021").Value
                    K1 += 1

                    ' K1 is reset at the start of each group, so slots 22 to 28, 31, 40 and
                    ' similar gaps are never filled. The last increment of each group has no
                    ' effect.
                    K1 = 29
                    modelloAU(K1) = ril1.Fields("AU001029").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001030").Value
                    K1 += 1

                    K1 = 32
                    modelloAU(K1) = ril1.Fields("AU001032").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001033").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001034").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001035").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001036").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001037").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001038").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001039").Value
                    K1 += 1

                    K1 = 41
                    modelloAU(K1) = ril1.Fields("AU001041").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001042").Value
                    K1 += 1

                    K1 = 52
                    modelloAU(K1) = ril1.Fields("AU001052").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001053").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001054").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001055").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001056").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001057").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001058").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001059").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001060").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001061").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001062").Value
                    K1 += 1

                    K1 = 71
                    modelloAU(K1) = ril1.Fields("AU001071").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001072").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001073").Value
                    K1 += 1

                    K1 = 101
                    modelloAU(K1) = ril1.Fields("AU001101").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001102").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001103").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001104").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001105").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001106").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001107").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001108").Value
                    K1 += 1

                    K1 = 131
                    modelloAU(K1) = ril1.Fields("AU001131").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001132").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001133").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001134").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001135").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001136").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001137").Value
                    K1 += 1
                    modelloAU(K1) = ril1.Fields("AU001138").Value
                    K1 += 1

                    ' CreaFoglio7 receives slots 1 to 138, of which only the listed groups hold
                    ' data.
                    CreaFoglio7(modelloAU, ril1.Fields("PROGRESSIVO").Value, ril1.Fields("MODULO").Value, ril.Fields("CF").Value)
                    ril1.MoveNext()
                Loop
                ril1.Close()
                ril1 = Nothing

                ' A person without any H row gets CreaFoglio9, built from the first-sheet data,
                ' and CreaFoglio10, built from the character-split CF.
                If Ripetuto = False Then
                    CreaFoglio9(Cmodello01)
                    CreaFoglio10(CFSPEZZATO)
                End If

                ril1 = New ADODB.Recordset

                ' The L modules of the same person are processed in MODULO order, and each one
                ' produces one CreaFoglio8 sheet.
                ril1.Open("SELECT * FROM L WHERE ID=" & Idc & " AND CodiceAz='" & CodiceAzienda & "' AND PROGRESSIVO=" & ril.Fields("PROGRESSIVO").Value & " ORDER BY MODULO", BasCostanti.Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                Do While Not ril1.EOF

                    ' The clearing range of modelloLB starts at slot 1, and slot 0 is never
                    ' filled.
                    SvuotaCampi(modelloLB, 1, modelloLB.Length)

                    ' Five groups of 16 slots are filled, starting at 1, 101, 201, 301 and 401,
                    ' each from LB001 plus the three-digit slot number.
                    For K1 = 1 To 16
                        modelloLB(K1) = ril1.Fields("LB001" & Format(K1, "000").ToString).Value
                    Next K1
                    For K1 = 101 To 116
                        modelloLB(K1) = ril1.Fields("LB001" & Format(K1, "000").ToString).Value
                    Next K1
                    For K1 = 201 To 216
                        modelloLB(K1) = ril1.Fields("LB001" & Format(K1, "000").ToString).Value
                    Next K1
                    For K1 = 301 To 316
                        modelloLB(K1) = ril1.Fields("LB001" & Format(K1, "000").ToString).Value
                    Next K1
                    For K1 = 401 To 416
                        modelloLB(K1) = ril1.Fields("LB001" & Format(K1, "000").ToString).Value
                    Next K1

                    CreaFoglio8(modelloLB, ril1.Fields("PROGRESSIVO").Value, ril1.Fields("MODULO").Value, ril.Fields("CF").Value)
                    ril1.MoveNext()

                Loop
                ril1.Close()
                ril1 = Nothing

                ' The next person is read only after all of this person's G1, H and L modules are
                ' done, so each person's sheets stay contiguous.
                ril.MoveNext()

            Loop
            ril.Close()
            ril = Nothing

        End If
        'LOOP PRINCIPALE ANAGRAFICA

        Base.Close()
        ' Base is closed and cleared both after a full run and after a failed template check,
        ' since this code sits outside the If.
        Base = Nothing

        Cursor.Current = Cursors.Default


        ' The normal exit returns before the errori label, so the handler code runs only through
        ' an error jump.
        Return Resp
errori:
        ' Only the answer "N" stops the run: the connection is closed and False is returned.
        If GestioneERRORE(Err.Number, Err.Description, "DLLStampaModello - InizioStampa", False) <> "N" Then
            ' Resume Next continues with the statement after the one that failed, which can also
            ' be inside a nested loop.
            Resume Next
        End If
        ' On "N" the run stops: Base is closed, the cursor is restored and False is returned. The
        ' recordsets and the progress form are left as they are.
        Base.Close()
        Base = Nothing
        Resp = False
        Cursor.Current = Cursors.Default

        Return Resp
    End Function

    ''' <summary>
    ''' Returns the name of the column of D that matches Nome, spelled as the database stores it, or
    ''' "" when no column matches.
    ''' </summary>
    Private Function NomeColonnaD(ByVal Nome As String) As String
        Dim Trovato As String = ""
        Dim rs As New ADODB.Recordset
        ' WHERE 1=0 returns no rows but still exposes the full Fields collection, so the column
        ' list is read without fetching data.
        rs.Open("SELECT * FROM D WHERE 1=0", BasCostanti.Base, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        For Each f As ADODB.Field In rs.Fields
            ' Nome is trimmed and compared without regard to case. For example, " cognome "
            ' matches a column named COGNOME and returns "COGNOME". The first match ends the
            ' search.
            If String.Equals(f.Name, Trim(Nome), StringComparison.OrdinalIgnoreCase) Then
                Trovato = f.Name
                Exit For
            End If
        Next
        rs.Close()
        Return Trovato
    End Function


End Class
