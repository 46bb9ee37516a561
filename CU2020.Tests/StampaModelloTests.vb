''' <summary>
''' Drives clsStampaModelloSintetico end to end: a database built from the schema, usually with the
''' example data, is printed with the templates under DllStampaModello/Modelli, merged into one PDF
''' in a fresh folder and read back page by page through pdftotext. Stampa wraps the usual sequence,
''' IniziaStampa then StampaDefinitivamente, inside a Finestre so any message box is recorded and
''' closed. Tests that expect questions call the class themselves with a Finestre that answers
''' through Risposta. The constructor sets Italian culture on the test thread, which
''' FormattaADestra's "." thousands and "," decimals depend on. The last two tests call the
''' formatting helpers of DllStampaModello.BasCostanti directly.
''' </summary>
Public Class StampaModelloTests

    ''' <summary>
    ''' Radice is the solution folder, found by walking up from the test assembly until CU2020.sln
    ''' appears.
    ''' </summary>
    Private ReadOnly Modelli As String = Path.Combine(Radice, "DllStampaModello", "Modelli")

    ''' <summary>
    ''' xUnit builds a new instance for each test, so the culture is set before every test.
    ''' </summary>
    Public Sub New()
        ' The program prints with Italian separators (frmStart_Load).
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("it-IT")
    End Sub

    ''' <summary>Prints and merges as the print screens do; returns the pages' text.</summary>
    Private Function Stampa(ByVal Database As String, ByVal Progressivo As Long, ByVal Ordine As String, ByVal Filtro As String) As String()
        ' A new folder each call means CU.pdf never exists beforehand, so the merged file keeps
        ' its plain name.
        Dim Cartella As String = NuovaCartella()
        Using Dialoghi As New Finestre
            Dim Modello As New clsStampaModelloSintetico
            ' Progressivo 0 prints every person and 1 only that person, as the tests below show;
            ' IniziaStampa must return True before anything is merged.
            Assert.True(Modello.IniziaStampa(Modelli, "1", Jet(Database), "AZ01", Progressivo, Ordine, Filtro))
            ' With True no closing notice is expected; the tests that pass False each get exactly
            ' one message.
            Modello.StampaDefinitivamente("CU", Cartella, True)
            Assert.Empty(Dialoghi.Testi)
        End Using
        ' TestoPagine splits the text on form feeds, giving one string per page.
        Return TestoPagine(Path.Combine(Cartella, "CU.pdf"))
    End Function

    ''' <summary>The example data without module rows: each person then gets pages 1, 9 and 10.</summary>
    Private Shared Function DatabaseSenzaModuli() As String
        Dim Database As String = NuovoDatabase(True)
        ' With these tables emptied only D rows remain, so two people give 6 pages and one gives
        ' 3.
        For Each Tabella As String In {"G1", "G2", "G3", "H", "L"}
            Esegui(Database, "DELETE FROM " & Tabella)
        Next
        Return Database
    End Function

    <Fact>
    Public Sub StampaTutteLePagineDiOgniPersonaInUnSoloPdf()
        Dim Pagine() As String = Stampa(NuovoDatabase(True), 0, "PROGRESSIVO", "")

        ' BIANCHI: 1, 2, 3-5 (G2 row), 6, 7 (H row), 8 (L row). VERDI: 1, 2, 6, 9 and 10 (no H row).
        Assert.Equal(13, Pagine.Length)
        Assert.Contains("BIANCHI", Pagine(0))
        Assert.Contains("28.500,50", Pagine(1))
        ' pdftotext -layout keeps the gaps between boxes, so the date's parts are matched together
        ' with their spacing.
        Assert.Contains("30     06    2019", Pagine(2))
        Assert.Contains("350,00", Pagine(3))
        Assert.Contains("ZZ - Nota di prova", Pagine(5))
        Assert.Contains("5.000,00", Pagine(6))
        Assert.Contains("CASSA EDILE", Pagine(7))
        Assert.Contains("VERDI", Pagine(8))
        Assert.Contains("19.000,00", Pagine(9))
        Assert.Contains("VRDGPP75D12F205Z", Pagine(10))
        Assert.Contains("GIUSEPPE", Pagine(11))
        ' CreaFoglio10 puts each character in its own box 14 points apart, which the layout output
        ' renders as spaced letters.
        Assert.Contains("V   R   D   G   P   P   7   5   D   1   2   F   2   0   5   Z", Pagine(12))
        ' Amounts are padded in a fixed-width font, so their commas line up under each other.
        Assert.Equal(Pagine(1).Split(ControlChars.Lf)(1).IndexOf("28.500,50") + 6, Pagine(9).Split(ControlChars.Lf)(1).IndexOf("19.000,00") + 6)
    End Sub

    <Fact>
    Public Sub UnProgressivoStampaUnaPersonaESenzaLB001001NienteFoglio8()
        Dim Database As String = NuovoDatabase(True)
        ' CreaFoglio8 saves no page when its first value is empty. With LB001001 emptied,
        ' BIANCHI's 8 pages drop to 7.
        Esegui(Database, "UPDATE L SET LB001001 = @p0", "")

        Dim Pagine() As String = Stampa(Database, 1, "PROGRESSIVO", "")

        Assert.Equal(7, Pagine.Length)
        Assert.All(Pagine, Sub(Pagina) Assert.Contains("BNCLRA80C45A944K", Pagina))
        Assert.DoesNotContain(Pagine, Function(Pagina) Pagina.Contains("CASSA EDILE"))
    End Sub

    <Fact>
    Public Sub OrdinaEFiltraSullaColonnaScelta()
        Dim Database As String = DatabaseSenzaModuli()

        ' The column name is matched trimmed and in any case.
        Dim Pagine() As String = Stampa(Database, 0, " nome ", "")
        Assert.Equal(6, Pagine.Length)
        Assert.Contains("GIUSEPPE", Pagine(0))
        Assert.Contains("LAURA", Pagine(3))

        ' Filtering COGNOME on BIANCHI leaves one person and so 3 pages.
        Pagine = Stampa(Database, 0, "COGNOME", "BIANCHI")
        Assert.Equal(3, Pagine.Length)
        Assert.All(Pagine, Sub(Pagina) Assert.DoesNotContain("VERDI", Pagina))
    End Sub

    <Fact>
    Public Sub UnCampoIlleggibileChiedeSeProseguireEConNSiFerma()
        Dim Database As String = NuovoDatabase(True)
        Esegui(Database, "UPDATE G1 SET DB001010 = NULL, DB001415 = NULL, DB001444 = NULL WHERE PROGRESSIVO = 1")
        Esegui(Database, "UPDATE G2 SET DB001706 = NULL")

        ' The same print runs twice, once going on at each question and once stopping at the
        ' first.
        For Each Risposta As DialogResult In {DialogResult.Yes, DialogResult.No}
            Dim Cartella As String = NuovaCartella()
            Using Dialoghi As New Finestre With {.Risposta = Risposta}
                Dim Modello As New clsStampaModelloSintetico
                ' IniziaStampa returns True only when every question was answered by going on.
                Assert.Equal(Risposta = DialogResult.Yes, Modello.IniziaStampa(Modelli, "1", Jet(Database), "AZ01", 1, "PROGRESSIVO", ""))
                ' One question a field; an unset flag then prints as an empty box.
                Assert.Equal(If(Risposta = DialogResult.Yes, 4, 1), Dialoghi.Testi.Count)
                Assert.All(Dialoghi.Testi, Sub(Testo) Assert.Contains("DBNull", Testo))
                Modello.StampaDefinitivamente("CU", Cartella, True)
            End Using
            ' Going on leaves the fields empty and makes every page; "N" stops after page 1.
            Dim Pagine() As String = TestoPagine(Path.Combine(Cartella, "CU.pdf"))
            If Risposta = DialogResult.Yes Then
                Assert.Equal(8, Pagine.Length)
                Assert.DoesNotContain("06    2019", Pagine(2))
            Else
                Assert.Single(Pagine)
            End If
        Next
    End Sub

    <Fact>
    Public Sub UnaPaginaNonSalvataNonFermaLaStampa()
        Using Dialoghi As New Finestre With {.Risposta = DialogResult.Yes}
            Dim Modello As New clsStampaModelloSintetico
            ' The temporary folder is gone, so no page can be saved; going on must not hang.
            Directory.Delete(Path.Combine(Path.GetTempPath(), "StampaModelloCU"), True)
            ' Progressivo 2 without module rows makes 3 pages, so 3 failed saves give 3 questions.
            Assert.True(Modello.IniziaStampa(Modelli, "1", Jet(DatabaseSenzaModuli()), "AZ01", 2, "PROGRESSIVO", ""))
            Assert.Equal(3, Dialoghi.Testi.Count)
            Assert.All(Dialoghi.Testi, Sub(Testo) Assert.Contains("SalvaFile", Testo))
        End Using
    End Sub

    <Fact>
    Public Sub NullaDellaPersonaPrecedentePassaAllaSuccessiva()
        Dim Database As String = NuovoDatabase(True)
        ' After BIANCHI (G3 row, 16-character code) comes VERDI: a G2 row but no G3 row, 11 characters.
        Esegui(Database, "UPDATE D SET CF = @p0 WHERE PROGRESSIVO = 2", "12345678901")
        Esegui(Database, "INSERT INTO G2 (ID, CodiceAz, PROGRESSIVO, MODULO) VALUES (1, 'AZ01', 2, 1)")

        ' BIANCHI contributes 8 pages (indexes 0 to 7), so VERDI's page 5 is index 12.
        Dim Pagine() As String = Stampa(Database, 0, "PROGRESSIVO", "")

        ' BIANCHI: 1 to 8; VERDI: 1 to 6, 9 and 10.
        Assert.Equal(16, Pagine.Length)
        Assert.Contains("150,00", Pagine(4))
        Assert.DoesNotContain("150,00", Pagine(12))
        ' The last page shows only VERDI's 11 characters, with nothing carried over from BIANCHI's
        ' longer code.
        Assert.Equal("1   2   3   4   5   6   7   8   9   0   1", Pagine(15).Trim())
    End Sub

    <Fact>
    Public Sub ModelliMancantiNonCostruisconoNulla()
        Using Dialoghi As New Finestre
            Dim Modello As New clsStampaModelloSintetico
            ' An empty folder as templates makes IniziaStampa return False without showing any
            ' message.
            Assert.False(Modello.IniziaStampa(NuovaCartella(), "1", Jet(NuovoDatabase(True)), "AZ01", 0, "PROGRESSIVO", ""))
            Assert.Empty(Dialoghi.Testi)
        End Using
    End Sub

    <Fact>
    Public Sub SenzaPagineNessunFileEUnAvviso()
        Dim Cartella As String = NuovaCartella()
        Using Dialoghi As New Finestre
            Dim Modello As New clsStampaModelloSintetico
            ' With "99" and the example data no page is produced; StampaDefinitivamente with False
            ' then gives one notice and writes no file.
            Assert.True(Modello.IniziaStampa(Modelli, "99", Jet(NuovoDatabase(True)), "AZ01", 0, "PROGRESSIVO", ""))
            Modello.StampaDefinitivamente("CU", Cartella, False)
            Assert.Equal({"Controllo:: Nessuna stampa creata"}, Dialoghi.Testi)
        End Using
        Assert.Empty(Directory.GetFiles(Cartella))
    End Sub

    <Fact>
    Public Sub UnFileEsistenteNonVieneSovrascritto()
        Dim Database As String = DatabaseSenzaModuli()
        Dim Cartella As String = NuovaCartella()
        File.WriteAllText(Path.Combine(Cartella, "CU.pdf"), "precedente")

        Using Dialoghi As New Finestre
            Dim Modello As New clsStampaModelloSintetico
            Modello.IniziaStampa(Modelli, "1", Jet(Database), "AZ01", 2, "PROGRESSIVO", "")
            Modello.StampaDefinitivamente("CU", Cartella, False)
            ' An existing CU.pdf is kept, and the new file takes the "- Copia(1)" suffix, joined
            ' to the folder with a backslash.
            Assert.Equal({"Creazione file ultimata: Il file PDF è stato salvato nella cartella " & Cartella & "\CU- Copia(1).pdf."}, Dialoghi.Testi)
        End Using
        Assert.Equal("precedente", File.ReadAllText(Path.Combine(Cartella, "CU.pdf")))
        Assert.Equal(3, TestoPagine(Path.Combine(Cartella, "CU- Copia(1).pdf")).Length)
    End Sub

    <Fact>
    Public Sub FormattaADestraAllineaGliImporti()
        ' Under it-IT "1234,5" reads as 1234.5, which formats as "1.234,50" (8 characters) and is
        ' padded with 5 spaces to 13.
        Assert.Equal("     1.234,50", DllStampaModello.BasCostanti.FormattaADestra("1234,5", 13, 2))
        Assert.Equal("    0,000", DllStampaModello.BasCostanti.FormattaADestra(0, 9, 3))
        ' A result longer than Lunghezza is not cut, so "12,00" stays 5 characters wide.
        Assert.Equal("12,00", DllStampaModello.BasCostanti.FormattaADestra(12, 3, 2))
        ' Empty and DBNull give "", while text that is not a number comes back unchanged.
        Assert.Equal("", DllStampaModello.BasCostanti.FormattaADestra("", 13, 2))
        Assert.Equal("", DllStampaModello.BasCostanti.FormattaADestra(DBNull.Value, 13, 2))
        Assert.Equal("ESENTE", DllStampaModello.BasCostanti.FormattaADestra("ESENTE", 13, 2))
    End Sub

    <Fact>
    Public Sub DaBooleanAXSegnaSoloIValoriVeri()
        Assert.Equal("X", DllStampaModello.BasCostanti.DaBooleanAX(True))
        ' CBool accepts "True", "1" and -1 as true and "False" and "0" as false; "" is caught by
        ' the empty check before CBool runs.
        Assert.Equal("X", DllStampaModello.BasCostanti.DaBooleanAX("True"))
        Assert.Equal("X", DllStampaModello.BasCostanti.DaBooleanAX("1"))
        Assert.Equal("X", DllStampaModello.BasCostanti.DaBooleanAX(-1))
        Assert.Equal("", DllStampaModello.BasCostanti.DaBooleanAX(False))
        Assert.Equal("", DllStampaModello.BasCostanti.DaBooleanAX("False"))
        Assert.Equal("", DllStampaModello.BasCostanti.DaBooleanAX("0"))
        Assert.Equal("", DllStampaModello.BasCostanti.DaBooleanAX(""))
    End Sub

End Class
