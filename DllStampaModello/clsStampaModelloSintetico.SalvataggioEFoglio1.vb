' Fills one PDF page per record and then merges all pages into a single file. CreaFoglio1 opens
' the template "1.pdf" from PathModelli and writes the Dato values and FIRMA at fixed positions.
' SalvaFile saves each page to a timestamp-named file in StrTmp and adds its path to
' FrmL.lstvLista. StampaDefinitivamente then joins the listed files in list order and saves the
' result under a unique name. FrmL, frmProg, StrTmp, PathModelli and FIRMA must be set before the
' first CreaFoglio1 call, and the forms are closed only after a merge.
Imports PDFCreatorPilotLib
Imports System.IO
Imports System.Threading

Partial Public Class clsStampaModelloSintetico
    ''' <summary>
    ''' Merged output document, rebuilt on each StampaDefinitivamente call.
    ''' </summary>
    Private PDFPrincipale As PDFDocument4
    Private StrTmp As String
    Private PathModelli As String
    Private FrmL As frmLista
    ''' <summary>
    ''' Progress counter shown in frmProg; SalvaFile counts saved pages and the merge resets it to
    ''' count appended files.
    ''' </summary>
    Private Pagine As Long
    Private frmProg As frmProgresso
    Private FIRMA As String

    Public Sub StampaDefinitivamente(Optional ByVal NomeFile As String = "", Optional ByVal CartellaDestinazioneSingoliFile As String = "", Optional ByVal StampaSingola As Boolean = False)
        On Error GoTo GestioneErrori
        Dim DesktopPath As String
        Dim Numero As Integer = 1

        DesktopPath = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        Dim NuovoNome As String = ""

        Pagine = Pagine + 1
        frmProg.Text = "Creazione file PDF in corso, attendere  (2/2).... "

        Dim Cartella As String
        Dim Path_Nuovo As String
        Path_Nuovo = NomeFile
        ' With no name given, or a name but no folder, the result goes to the desktop as
        ' Modello_CU_2019.pdf; only a name plus a folder gives Folder\Name.pdf.
        If Len(NomeFile) = 0 Then
            NomeFile = DesktopPath & "\Modello_CU_2019.pdf"
        Else
            If CartellaDestinazioneSingoliFile = "" Then
                NomeFile = DesktopPath & "\Modello_CU_2019.pdf"
            Else
                NomeFile = CartellaDestinazioneSingoliFile & "\" & NomeFile & ".pdf"
            End If
        End If
        Path_Nuovo = NomeFile
        ' Each new candidate is built from the first path, so suffixes don't stack: if
        ' Modello_CU_2019.pdf exists, it tries "Modello_CU_2019- Copia(1).pdf", then Copia(2).
        Do Until File.Exists(NomeFile) = False
            NuovoNome = System.IO.Path.GetFileName(Path_Nuovo)
            NuovoNome = Replace(NuovoNome, ".pdf", "")
            Cartella = Path.GetDirectoryName(Path_Nuovo) & "\"
            NomeFile = Cartella & NuovoNome & "- Copia(" & Numero & ").pdf"
            Numero = Numero + 1
        Loop

        Call FrmL.OrdinaLista()

        ' On an empty list the method exits here, before any file is written, and both forms stay
        ' open.
        If FrmL.lstvLista.Items.Count = 0 Then
            MsgBox("Nessuna stampa creata", vbInformation, "Controllo:")
            Exit Sub
        End If
        Pagine = 0
        PDFPrincipale = New PDFDocument4Class
        PDFPrincipale.SetLicenseData("Ditta Esempio", "LICENSE-KEY-PLACEHOLDER")
        ' The first listed file becomes the base document, and the loop appends the rest by index,
        ' so list order is page order. Numero is reused here as the loop index.
        PDFPrincipale.Open(FrmL.lstvLista.Items(0).Text, "")
        For Numero = 1 To FrmL.lstvLista.Items.Count - 1
            PDFPrincipale.Append(FrmL.lstvLista.Items(Numero).Text, "")
            Thread.Sleep(1000)
            Pagine = Pagine + 1
            frmProg.Text = "Creazione file PDF in corso, attendere (2/2).... " & Pagine.ToString
            frmProg.Refresh()
        Next Numero

        PDFPrincipale.SaveToFile(NomeFile, False)
        FrmL.Close()
        FrmL.Dispose()
        frmProg.Close()
        frmProg.Dispose()
        If StampaSingola = False Then
            MsgBox("Il file PDF è stato salvato nella cartella " & NomeFile & ".", MsgBoxStyle.Information, "Creazione file ultimata")
        End If
        Exit Sub

GestioneErrori:
        ' A result of "N" falls through to the cursor reset and ends the method. Any other result
        ' resumes at the statement after the one that failed.
        Select Case GestioneERRORE(Err.Number, Err.Description, "DLLStampaModello - StampaDefinitivamente Sintetico", False)
            Case "N"
            Case Else
                Resume Next
        End Select

        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub SalvaFile(ByVal FileP As PDFDocument4)

        Dim NomeF As String = ""
        Dim ItemL As New ListViewItem
        Dim SottoItemL As New ListViewItem.ListViewSubItem

        On Error GoTo GestioneErrori

        ' Now is turned into a string and its separators and spaces are stripped, so the name
        ' depends on the current date format.
        NomeF = Now
        NomeF = Replace(NomeF, "/", "")
        NomeF = Replace(NomeF, "\", "")
        NomeF = Replace(NomeF, ":", "")
        NomeF = Replace(NomeF, ".", "")
        NomeF = Replace(NomeF, " ", "")
        NomeF = Trim(NomeF) & "PDF00.pdf"
        NomeF = StrTmp & "\" & NomeF

        ' An older file with the same name is deleted before saving.
        If File.Exists(NomeF) = True Then Kill(NomeF)
        FileP.SaveToFile(NomeF, False)
        ItemL.Text = NomeF
        ' The list count before the add is used, so the pages are numbered "000", "001", and so
        ' on, in save order.
        SottoItemL.Text = Format(FrmL.lstvLista.Items.Count, "000")
        ItemL.SubItems.Add(SottoItemL)
        FrmL.lstvLista.Items.Add(ItemL)

        ' Waits up to a second for the file; a save that failed and was resumed leaves none.
        Dim Attese As Integer = 0
        Do Until File.Exists(NomeF) = True Or Attese = 10
            Thread.Sleep(100)
            Attese = Attese + 1
        Loop
        ' The pause also puts at least a second between calls, and the timestamp name relies on
        ' that to stay unique.
        Thread.Sleep(1000)
        Pagine = Pagine + 1
        frmProg.Text = "Stampa in corso, attendere (1/2).... " & Pagine.ToString
        frmProg.Refresh()

        Exit Sub

GestioneErrori:
        Select Case GestioneERRORE(Err.Number, Err.Description, "DLLStampaModello - SalvaFile Sintetico", False)
            Case "N"
            Case Else
                Resume Next
        End Select

        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Clears DatoS(Da) through DatoS(L) inclusive, so Da=3 and L=5 clears 3, 4 and 5. An
    ''' out-of-range index is swallowed, leaving the entries before it cleared.
    ''' </summary>
    Private Sub SvuotaCampi(ByVal DatoS() As String, ByVal Da As Short, ByVal L As Short)
        Dim Indice As Short
        Try
            For Indice = Da To L
                DatoS(Indice) = ""
            Next Indice
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Dato needs at least 41 elements, from 0 to 40. There is no error handler here, so failures
    ''' reach the caller. Arrays are reference types, so the caller sees the changes made to
    ''' Dato(22) and Dato(36).
    ''' </summary>
    Public Sub CreaFoglio1(ByVal Dato() As String)
        Dim FileP As PDFDocument4 = New PDFDocument4Class
        FileP.SetLicenseData("Ditta Esempio", "LICENSE-KEY-PLACEHOLDER")
        FileP.Open(PathModelli & "\1.pdf", "")
        Dim idFontTxt As Integer
        idFontTxt = FileP.AddFont("Lucida Console", False, False, False, False, fontCharset.CHARSET_DEFAULT)
        FileP.UseFont(idFontTxt, 8.0!)
        FileP.ShowTextAt(475, 73, Dato(0))

        FileP.ShowTextAt(127, 146, Dato(1)) 'P1
        FileP.ShowTextAt(270, 146, Dato(2)) 'P1
        FileP.ShowTextAt(443, 146, Dato(3)) 'P1
        FileP.ShowTextAt(127, 168, Dato(4)) 'P1
        FileP.ShowTextAt(321, 168, Dato(5)) 'P1
        FileP.ShowTextAt(351, 168, Dato(6)) 'P1
        FileP.ShowTextAt(401, 168, Dato(7)) 'P1
        FileP.ShowTextAt(127, 195, Dato(8)) 'P1
        FileP.ShowTextAt(270, 195, Dato(9)) 'P1
        FileP.ShowTextAt(478, 195, Dato(10)) 'P1
        FileP.ShowTextAt(526, 195, Dato(11)) 'P1
        FileP.ShowTextAt(127, 218, Dato(12)) 'P1
        FileP.ShowTextAt(270, 218, Dato(13)) 'P1
        FileP.ShowTextAt(443, 218, Dato(14)) 'P1

        FileP.ShowTextAt(127, 255, Dato(15)) 'P1
        FileP.ShowTextAt(152, 255, Dato(16)) 'P1
        FileP.ShowTextAt(172, 255, Dato(17)) 'P1
        FileP.ShowTextAt(192, 255, Dato(18)) 'P1
        FileP.ShowTextAt(235, 255, Dato(19)) 'P1
        FileP.ShowTextAt(365, 255, Dato(20)) 'P1
        FileP.ShowTextAt(445, 255, Dato(21)) 'P1
        ' A value of "0" in this field prints as blank.
        If Dato(22) = "0" Then
            Dato(22) = ""
        End If
        FileP.ShowTextAt(488, 255, Dato(22)) 'P1
        FileP.ShowTextAt(532, 255, Dato(23)) 'P1

        'RIQ2
        FileP.ShowTextAt(127, 291, Dato(24)) 'P1
        FileP.ShowTextAt(444, 291, Dato(25)) 'P1
        FileP.ShowTextAt(472, 291, Dato(26)) 'P1
        FileP.ShowTextAt(519, 291, Dato(27)) 'P1
        FileP.ShowTextAt(127, 325, Dato(28)) 'P1
        FileP.ShowTextAt(444, 325, Dato(29)) 'P1
        FileP.ShowTextAt(472, 325, Dato(30)) 'P1
        FileP.ShowTextAt(519, 325, Dato(31)) 'P1
        FileP.ShowTextAt(127, 362, Dato(32)) 'P1

        FileP.ShowTextAt(127, 400, Dato(33)) 'P1
        FileP.ShowTextAt(268, 400, Dato(34)) 'P1
        FileP.ShowTextAt(127, 434, Dato(35)) 'P1
        ' An empty value becomes "0", so CBool gives False instead of raising an error.
        If Len(Dato(36)) = 0 Then
            Dato(36) = "0"
        End If
        FileP.ShowTextAt(482, 434, DaBooleanAX(CBool(Dato(36))))
        FileP.ShowTextAt(530, 434, Dato(37)) 'P1

        FileP.ShowTextAt(132, 471, Dato(38)) 'P1
        FileP.ShowTextAt(157, 471, Dato(39)) 'P1
        FileP.ShowTextAt(175, 471, Dato(40)) 'P1
        FileP.ShowTextAt(228, 471, FIRMA)
        SalvaFile(FileP)
    End Sub

End Class
