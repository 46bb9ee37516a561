''' <summary>
''' Runs the CU2020 program and its database code against throwaway homes and database files, then
''' checks what it stores and shows. Avvia starts CU2020.exe under mono with HOME set to a fresh
''' folder and waits for it to exit. It then reads back the settings XML that Impostazioni locates
''' inside that home. The other tests skip the process: ApriBase opens the shared
''' CU2020.BasCostanti.Base connection on a file, after which Conversioni or frmInputAzienda runs
''' against it, and Colonne lists a table's columns through that same connection. Each test that
''' calls ApriBase closes Base as its last step.
''' </summary>
Public Class CU2020Tests

    Private Shared Function Impostazioni(ByVal Casa As String) As String
        ' The file lies inside Casa, so a fresh home has no saved settings unless the test writes
        ' this file first.
        Return Path.Combine(Casa, ".mono", "registry", "CurrentUser", "software", "vb and vba program settings", "cu2020", "costanti", "values.xml")
    End Function

    ''' <summary>Starts CU2020.exe as a user does, with HOME at Casa, and returns its settings.</summary>
    Private Shared Function Avvia(ByVal Casa As String) As Dictionary(Of String, String)
        ' The exe is looked for beside the assembly holding frmStart, and the quotes keep a path
        ' with spaces as one argument. UseShellExecute must be False for EnvironmentVariables to
        ' apply.
        Dim Avvio As New ProcessStartInfo("mono", """" & Path.Combine(Path.GetDirectoryName(GetType(CU2020.frmStart).Assembly.Location), "CU2020.exe") & """") With {.UseShellExecute = False}
        Avvio.EnvironmentVariables("HOME") = Casa
        Avvio.EnvironmentVariables("MONO_IOMAP") = "all"
        Using Processo As Process = Process.Start(Avvio)
            ' The splash goes on after 5 s; the licence check then ends the program.
            If Not Processo.WaitForExit(60000) Then
                Processo.Kill()
                Assert.Fail("CU2020.exe did not end at the licence check")
            End If
        End Using
        ' Each value element becomes an entry keyed by its name attribute. A missing file makes
        ' Load throw, and a repeated name makes ToDictionary throw.
        Return XDocument.Load(Impostazioni(Casa)).Root.Elements("value").ToDictionary(Function(V) V.Attribute("name").Value, Function(V) V.Value)
    End Function

    <Fact>
    Public Sub SenzaImpostazioniSalvaIlDatabasePredefinitoEFinisceAllaLicenza()
        Dim Predefinito As String = "/usr/share/ZallaFen/CU2020/DatiCU2020.mdb"
        ' The default database is created empty only when absent, and Finally deletes it only in
        ' that case, so a file already there is left untouched.
        Dim Creato As Boolean = Not File.Exists(Predefinito)
        If Creato Then
            Directory.CreateDirectory(Path.GetDirectoryName(Predefinito))
            File.WriteAllBytes(Predefinito, {})
        End If
        Try
            Dim Valori = Avvia(NuovaCartella())
            ' With no saved settings the program records the default database as Connessione, an
            ' empty TipoServer and Rel 1.0.
            Assert.Equal("/usr/share\ZallaFen\CU2020\DatiCU2020.mdb", Valori("Connessione"))
            Assert.Equal("", Valori("TipoServer"))
            Assert.Equal("1.0", Valori("Rel"))
        Finally
            If Creato Then File.Delete(Predefinito)
        End Try
    End Sub

    <Fact>
    Public Sub UnaConnessioneAUnFileEsistenteVieneMantenuta()
        Dim Casa As String = NuovaCartella()
        Dim Database As String = NuovoDatabase(False)
        Directory.CreateDirectory(Path.GetDirectoryName(Impostazioni(Casa)))
        ' Only Connessione is written, in the same element and attribute layout that Avvia reads
        ' back, pointing at a database that exists.
        Call New XElement("values", New XElement("value", New XAttribute("name", "Connessione"), New XAttribute("type", "string"), Database)).Save(Impostazioni(Casa))

        Dim Valori = Avvia(Casa)

        Assert.Equal(Database, Valori("Connessione"))
        Assert.Equal("", Valori("TipoServer"))
    End Sub

    ''' <summary>Opens Base on the file as frmStart does behind the licence check.</summary>
    Private Shared Sub ApriBase(ByVal NomeFile As String)
        ' Each call replaces the shared connection with a new one on the given file.
        CU2020.BasCostanti.Base = New ADODB.Connection
        CU2020.BasCostanti.Base.ConnectionString = Jet(NomeFile)
        CU2020.BasCostanti.Base.Open()
    End Sub

    Private Shared Function Colonne(ByVal Tabella As String) As List(Of String)
        Dim rs As New ADODB.Recordset
        Dim Nomi As New List(Of String)
        ' WHERE 1=0 returns no rows but still the field list. A missing table makes Open throw.
        rs.Open("SELECT * FROM " & Tabella & " WHERE 1=0", CU2020.BasCostanti.Base)
        For Each f As ADODB.Field In rs.Fields
            Nomi.Add(f.Name)
        Next
        Return Nomi
    End Function

    <Fact>
    Public Sub ConversioniRendeUsabileUnFileVuoto()
        Dim NomeFile As String = Path.Combine(NuovaCartella(), "DatiCU2020.mdb")
        ' A zero-byte file has no tables, so Conversioni has to create every table of the schema.
        File.WriteAllBytes(NomeFile, {})
        ApriBase(NomeFile)
        Using Dialoghi As New Finestre
            ' Testi staying empty shows that no error dialog was raised during conversion.
            Assert.True(CU2020.BasCostanti.Conversioni())
            Assert.Empty(Dialoghi.Testi)
        End Using
        ' One column from each of three tables shows that all three were created.
        Assert.Contains("DATANASCITA", Colonne("D"))
        Assert.Contains("ANNOTAZIONI", Colonne("G3"))
        Assert.Contains("LB001416", Colonne("L"))
        CU2020.BasCostanti.Base.Close()
    End Sub

    <Fact>
    Public Sub ConversioniAggiungeLeColonneMancanti()
        Dim NomeFile As String = Path.Combine(NuovaCartella(), "DatiCU2020.mdb")
        Esegui(NomeFile, "CREATE TABLE AB_AZIENDE (CodiceAz TEXT, RS TEXT)")
        Esegui(NomeFile, "INSERT INTO AB_AZIENDE (CodiceAz, RS) VALUES (@p0, @p1)", "A1", "ROSSI SRL")
        ApriBase(NomeFile)

        Using Dialoghi As New Finestre
            Assert.True(CU2020.BasCostanti.Conversioni())
            Assert.Empty(Dialoghi.Testi)
        End Using

        ' AB_AZIENDE started with two columns and one row; the conversion must bring it to 20
        ' columns without losing the row.
        Assert.Equal(20, Colonne("AB_AZIENDE").Count)
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT * FROM AB_AZIENDE", CU2020.BasCostanti.Base)
        Assert.Equal("ROSSI SRL", rs.Fields("RS").Value)
        Assert.Equal(False, rs.Fields("PERSONA").Value)
        CU2020.BasCostanti.Base.Close()
    End Sub

    <Fact>
    Public Sub LaSelezioneAziendaElencaLeAziende()
        Dim NomeFile As String = NuovoDatabase(False)
        ' A company (PERSONA 0, shown by RS) and a person (PERSONA 1, shown as COGNOME then NOME).
        Esegui(NomeFile, "INSERT INTO AB_AZIENDE (CodiceAz, PERSONA, RS) VALUES (@p0, 0, @p1)", "A1", "ROSSI SRL")
        Esegui(NomeFile, "INSERT INTO AB_AZIENDE (CodiceAz, PERSONA, COGNOME, NOME) VALUES (@p0, 1, @p1, @p2)", "B2", "BIANCHI", "LAURA")
        ApriBase(NomeFile)

        Using Dialoghi As New Finestre, Selezione As New CU2020.frmInputAzienda
            ' Showing the form runs its Load handler, which fills the list; an error there would
            ' surface as a recorded dialog.
            Selezione.Show()
            Assert.Empty(Dialoghi.Testi)
            ' Find with True also searches nested controls.
            Dim Elenco As ListView = CType(Selezione.Controls.Find("lstvAziende", True)(0), ListView)
            Assert.Equal(2, Elenco.Items.Count)
            ' Rows come ordered by CodiceAz, so A1 precedes B2.
            Assert.Equal("A1", Elenco.Items(0).Text)
            Assert.Equal("ROSSI SRL", Elenco.Items(0).SubItems(1).Text)
            Assert.Equal("BIANCHI LAURA", Elenco.Items(1).SubItems(1).Text)
            Selezione.Close()
        End Using
        CU2020.BasCostanti.Base.Close()
    End Sub

End Class
