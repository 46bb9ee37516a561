' Example of the library's caller (the program's print screens, which are not in this
' repository): prints one company's declaration into one PDF as those screens do.
' Uso: StampaEsempio.exe database cartellaModelli CodiceAz Idc cartellaDestinazione nomeFile
Module Program

    <STAThread()>
    Sub Main(ByVal Argomenti() As String)
        If Argomenti.Length < 6 Then
            Console.WriteLine("Uso: StampaEsempio.exe database cartellaModelli CodiceAz Idc cartellaDestinazione nomeFile")
            Environment.Exit(2)
        End If
        ' The program runs with Italian separators (frmStart_Load).
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("it-IT")

        Dim Stampa As New DllStampaModello.clsStampaModelloSintetico
        Dim Connessione As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & Argomenti(0) & ";Mode=ReadWrite|Share Deny None;Persist Security Info=False;"
        If Not Stampa.IniziaStampa(Argomenti(1), Argomenti(3), Connessione, Argomenti(2), 0, "PROGRESSIVO", "") Then
            Console.WriteLine("Stampa interrotta, o modelli mancanti in " & Argomenti(1))
            Environment.Exit(1)
        End If
        Stampa.StampaDefinitivamente(Argomenti(5), Argomenti(4), True)
        Console.WriteLine("Scritto " & IO.Path.Combine(Argomenti(4), Argomenti(5) & ".pdf"))
    End Sub

End Module
