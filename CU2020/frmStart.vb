' Splash form that sets Italian number and date formatting on the UI thread, then, on a TimerAvvio
' tick or a click, finds the database file and builds an ADO connection string for either a
' LocalDB SQL Server file or a Jet file. It checks the licence, opens the shared Base connection
' and runs Conversioni before handing off to frmInputAzienda. Paths and the server type persist in
' the VB registry settings under "CU2020", so later starts skip the file dialogs. TimerDissolvenza
' fades the form while it waits.
Imports System.Threading
Imports RegistrazioneCU2020
Imports ADODB

Public NotInheritable Class frmStart
    ''' <summary>
    ''' Current form opacity: it starts at 1 in Load and drops on each fade tick.
    ''' </summary>
    Dim ValoreOP As Double

    Private Sub frmStart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The separators are set explicitly after choosing it-IT, so later parsing uses comma
        ' decimals, dot grouping, "/" in dates and ":" in times whatever the culture data says.
        Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("it-IT")
        Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = ","
        Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyGroupSeparator = "."
        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = ","
        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberGroupSeparator = "."
        Thread.CurrentThread.CurrentCulture.DateTimeFormat.DateSeparator = "/"
        Thread.CurrentThread.CurrentCulture.DateTimeFormat.TimeSeparator = ":"

        Version.Text = "Versione: " & _
         My.Application.Info.Version.Major & _
         "." & _
         My.Application.Info.Version.Minor

        TimerAvvio.Enabled = True
        TimerDissolvenza.Enabled = True

        ValoreOP = 1

        ' The ChiudiXErrore flag is cleared on every start.
        SaveSetting("CU2020", "Run", "ChiudiXErrore", "")

    End Sub

    ''' <summary>
    ''' Clicking the form, main logo, version or title starts at once instead of waiting for TimerAvvio.
    ''' </summary>
    Private Sub Form_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseClick, PictureBoxLogo.MouseClick, Version.MouseClick, ApplicationTitle.MouseClick
        EseguiProgramma()
    End Sub

    ''' <summary>
    ''' Runs from either the start timer or a click, and must run only once.
    ''' </summary>
    Private Sub EseguiProgramma()
        SaveSetting("CU2020", "Costanti", "Rel", My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor)
        On Error GoTo Err_EseguiProgramma

        ' Both timers and the form are disabled first so that no tick or click re-enters this
        ' method while the licence loop pumps messages with DoEvents.
        TimerAvvio.Enabled = False
        TimerDissolvenza.Enabled = False
        Me.Enabled = False

        Cursor.Current = Windows.Forms.Cursors.AppStarting

        ' Only the exact value "SQL" selects SQL Server; an empty or other value takes the Jet
        ' path.
        TipoServerDB = GetSetting("CU2020", "Costanti", "TipoServer", "")

        CartellaDtb = GetSetting("CU2020", "Costanti", "Connessione", "")
        ' With no stored path, the default file in the common application data subfolder is used
        ' and saved, with an .mdf extension for SQL and .mdb otherwise.
        If Trim(CartellaDtb) = "" Then
            CartellaDtb = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)
            If TipoServerDB = "SQL" Then
                CartellaDtb &= "\ZallaFen\CU2020\DatiCU2020.mdf"
            Else
                CartellaDtb &= "\ZallaFen\CU2020\DatiCU2020.mdb"
            End If
            SaveSetting("CU2020", "Costanti", "Connessione", CartellaDtb)
        End If

        ' An existing file at the default .mdf path forces SQL even when TipoServer was empty.
        If System.IO.File.Exists(CartellaDtb) Then
            'Se ho già un database
            If CartellaDtb = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\ZallaFen\CU2020\DatiCU2020.mdf" Then
                'Se viene aggiornata un vecchio database, di default lo trasforma in SQL
                TipoServerDB = "SQL"
            End If
            ' SQL attaches the file to the LocalDB instance DatiCU2020 using Windows
            ' authentication. Jet opens the .mdb read-write without denying sharing.
            If TipoServerDB = "SQL" Then
                '!!!IMPORTANTE: Se al posto di LocalDB mettete il vostro Server Sql (es: Personal) testate per evitare problemi su installazione target!!!
                StringaConnessioneDB = "Provider=SQLNCLI11;Server=(LocalDB)\DatiCU2020;Trusted_Connection=yes;AttachDbFileName=" & CartellaDtb & ""
            Else
                StringaConnessioneDB = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & CartellaDtb & ";Mode=ReadWrite|Share Deny None;Persist Security Info=False;Jet OLEDB:Database Password=<DB_PASSWORD>;"
            End If
            ' The connection string is only assigned here; it opens after the licence check.
            Base.ConnectionString = StringaConnessioneDB
        Else
            'Chiedo dove voglio il database
            Me.Enabled = True
            ' The form is re-enabled for the dialog. In the SQL case, a folder without
            ' DatiCU2020.mdf clears the stored path and ends the process.
            If TipoServerDB = "SQL" Then
                FolderBrowserDialogDatabase.ShowDialog()
                If System.IO.File.Exists(FolderBrowserDialogDatabase.SelectedPath & "\DatiCU2020.mdf") Then
                    SaveSetting("CU2020", "Costanti", "Connessione", FolderBrowserDialogDatabase.SelectedPath & "\DatiCU2020.mdf")
                    CartellaDtb = FolderBrowserDialogDatabase.SelectedPath & "\DatiCU2020.mdf"
                    StringaConnessioneDB = "Provider=SQLNCLI11;Server=(LocalDB)\DatiCU2020;Trusted_Connection=yes;AttachDbFileName=" & CartellaDtb & ""
                    Base.ConnectionString = StringaConnessioneDB
                    ' SQL uses client-side cursors here, while the Jet branch below uses
                    ' server-side cursors.
                    Base.CursorLocation = CursorLocationEnum.adUseClient
                Else
                    SaveSetting("CU2020", "Costanti", "Connessione", "")
                    End
                End If
            Else
                openfiledialogDatabase.InitialDirectory = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)
                openfiledialogDatabase.ShowDialog()
                If openfiledialogDatabase.FileName <> "DatiCU2020.mdb" Then
                    SaveSetting("CU2020", "Costanti", "Connessione", openfiledialogDatabase.FileName)
                    CartellaDtb = openfiledialogDatabase.FileName
                    StringaConnessioneDB = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & CartellaDtb & ";Mode=ReadWrite|Share Deny None;Persist Security Info=False;Jet OLEDB:Database Password=<DB_PASSWORD>;"
                    Base.ConnectionString = StringaConnessioneDB
                    Base.CursorLocation = CursorLocationEnum.adUseServer
                Else
                    End
                End If
            End If
            ' The form is disabled again after the dialog so that input stays blocked while
            ' startup continues.
            Me.Enabled = False

        End If
        ' The type is saved so that a forced switch to SQL persists.
        SaveSetting("CU2020", "Costanti", "TipoServer", TipoServerDB)

        PrimoControlloLicenza()

        ' Zero timeouts make ADO wait without limit for the connection and for commands.
        Base.ConnectionTimeout = 0
        Base.CommandTimeout = 0
        Base.Open()

        ' The label is shown and the form repainted before Conversioni, because the UI thread
        ' stays busy until it returns.
        Me.lblConversioni.Visible = True
        Me.Refresh()

        ' Only a True result hands off to frmInputAzienda. On False the splash stays open and
        ' disabled.
        If Conversioni() Then
            Me.lblConversioni.Visible = False
            Cursor.Current = Windows.Forms.Cursors.Default
            Me.Enabled = True
            frmInputAzienda.Show()
            Me.Close()
            Me.Dispose()
        End If
        Exit Sub

Err_EseguiProgramma:
        ' A result from GestioneERRORE other than "N" resumes at the statement after the failure.
        ' A result of "N" ends the process.
        If GestioneERRORE(Err.Number, Err.Description, "EseguiProgramma", False) <> "N" Then
            Resume Next
        End If
        End
    End Sub

    ''' <summary>
    ''' If a paprika.cfg file exists in the startup folder, the alternate logo replaces the wave
    ''' image and the default logo.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        If (System.IO.File.Exists(Application.StartupPath & "\paprika.cfg")) Then
            PictureBoxOnda.Visible = False
            PictureBoxLogo.Visible = False
            PictureBoxLogoPaprika.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Starts the activation check, then spins on FinitoAttivazione with DoEvents so the window
    ''' keeps painting. If no licence is found, the process ends.
    ''' </summary>
    Private Sub PrimoControlloLicenza()
        'Controllo Attivazione
        Dim CKR As clsRegistrazioneCU2020
        CKR = New clsRegistrazioneCU2020
        CKR.ControlloAttivazione(False, Application.StartupPath)
        Cursor.Current = Windows.Forms.Cursors.Default
        While CKR.FinitoAttivazione() = False
            Application.DoEvents()
        End While
        If CKR.PresenzaLicenza() = False Then
            End
        End If
        CKR = Nothing
    End Sub

    Private Sub TimerAvvio_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAvvio.Tick
        EseguiProgramma()
    End Sub

    ''' <summary>
    ''' Fires every 500 ms starting from opacity 1. When TimerAvvio fires at 5000 ms, ten ticks have
    ''' run, so the splash is at 1 - 10 × 0.05 = 0.5 opacity.
    ''' </summary>
    Private Sub TimerDissolvenza_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDissolvenza.Tick
        ' Each tick subtracts 0.05, so four ticks give 0.8 and twenty reach about 0, unless
        ' EseguiProgramma stops the timer first.
        ValoreOP = ValoreOP - 0.05
        Me.Opacity = ValoreOP
    End Sub

End Class
