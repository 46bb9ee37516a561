' Dialogs and print runs share the one UI thread and the temporary page folder.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Supporto

    Public ReadOnly Radice As String = TrovaRadice()

    Private Function TrovaRadice() As String
        Dim Cartella As String = Path.GetDirectoryName(GetType(Supporto).Assembly.Location)
        Do Until File.Exists(Path.Combine(Cartella, "CU2020.sln"))
            Cartella = Path.GetDirectoryName(Cartella)
        Loop
        Return Cartella
    End Function

    Public Function NuovaCartella() As String
        Dim Cartella As String = Path.Combine(Path.GetTempPath(), "cu2020test", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Cartella)
        Return Cartella
    End Function

    ''' <summary>A database file made from the shipped schema and, when asked, the example data.</summary>
    Public Function NuovoDatabase(ByVal ConEsempio As Boolean) As String
        Dim NomeFile As String = Path.Combine(NuovaCartella(), "DatiCU2020.mdb")
        Esegui(NomeFile, File.ReadAllText(Path.Combine(Radice, "CU2020", "DatiCU2020.sql")))
        If ConEsempio Then Esegui(NomeFile, File.ReadAllText(Path.Combine(Radice, "examples", "esempio.sql")))
        Return NomeFile
    End Function

    Public Sub Esegui(ByVal NomeFile As String, ByVal Sql As String, ByVal ParamArray Valori() As Object)
        Using Connessione As New SqliteConnection("Data Source=" & NomeFile & ";Version=3")
            Connessione.Open()
            Using Comando As New SqliteCommand(Sql, Connessione)
                For I As Integer = 0 To Valori.Length - 1
                    Comando.Parameters.AddWithValue("@p" & I, Valori(I))
                Next
                Comando.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Function Jet(ByVal NomeFile As String) As String
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & NomeFile & ";Mode=ReadWrite|Share Deny None;Persist Security Info=False;"
    End Function

    ''' <summary>The text of each page of a PDF, read back by pdftotext.</summary>
    Public Function TestoPagine(ByVal Pdf As String) As String()
        Dim Processo As Process = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & Pdf & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim Testo As String = Processo.StandardOutput.ReadToEnd()
        Processo.WaitForExit()
        Return Testo.TrimEnd(ControlChars.FormFeed, ControlChars.Lf).Split(ControlChars.FormFeed)
    End Function

End Module

''' <summary>
''' Closes every message box that opens on this thread and records its caption and text, so an
''' unexpected dialog fails the test instead of stopping the run. With a Risposta, that button
''' answers it instead.
''' </summary>
Class Finestre
    Implements IDisposable
    Public ReadOnly Testi As New List(Of String)
    Public Risposta As DialogResult = DialogResult.None
    Private WithEvents Orologio As New Timer With {.Interval = 200, .Enabled = True}

    Private Sub Orologio_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Orologio.Tick
        For Each Modulo As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
            If Modulo.GetType().Name = "MessageBoxForm" Then
                Testi.Add(Modulo.Text & ": " & CStr(Modulo.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Modulo)))
                If Risposta = DialogResult.None Then Modulo.Close() Else Modulo.DialogResult = Risposta
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Orologio.Dispose()
    End Sub
End Class
