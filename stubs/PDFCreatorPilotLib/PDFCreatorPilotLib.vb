' Stand-in for PDFCreatorPilotLib, a commercial COM PDF library that can't be had here. It holds
' only the members that the library calls and does the work on PdfSharpCore: it opens a template,
' writes text at points measured from the page's top-left corner, appends the pages of other
' files and saves. "Lucida Console" is drawn with DejaVu Sans Mono, a fixed-width Debian font.

Namespace Global.PDFCreatorPilotLib

    Public Enum fontCharset
        CHARSET_DEFAULT = 1
    End Enum

    Public Class PDFDocument4
        Private Documento As PdfDocument
        Private Grafica As XGraphics
        Private ReadOnly Caratteri As New List(Of String)
        Private Carattere As XFont

        Shared Sub New()
            If Not TypeOf GlobalFontSettings.FontResolver Is RisolutoreCaratteri Then
                GlobalFontSettings.FontResolver = New RisolutoreCaratteri
            End If
        End Sub

        Public Sub SetLicenseData(ByVal Nome As String, ByVal Chiave As String)
        End Sub

        Public Sub Open(ByVal NomeFile As String, Optional ByVal Password As String = "")
            Documento = PdfReader.Open(Percorso(NomeFile), PdfDocumentOpenMode.Modify)
        End Sub

        Public Function AddFont(ByVal Nome As String, Optional ByVal Grassetto As Boolean = False, Optional ByVal Corsivo As Boolean = False, Optional ByVal Sottolineato As Boolean = False, Optional ByVal Barrato As Boolean = False, Optional ByVal Charset As fontCharset = fontCharset.CHARSET_DEFAULT) As Integer
            Caratteri.Add(Nome)
            Return Caratteri.Count - 1
        End Function

        Public Sub UseFont(ByVal Id As Integer, ByVal Dimensione As Single)
            Carattere = New XFont(Caratteri(Id), Dimensione)
        End Sub

        ''' <summary>Writes Testo with its baseline at Y points from the top of the first page.</summary>
        Public Sub ShowTextAt(ByVal X As Single, ByVal Y As Single, ByVal Testo As String)
            If String.IsNullOrEmpty(Testo) Then Exit Sub
            If Grafica Is Nothing Then Grafica = XGraphics.FromPdfPage(Documento.Pages(0), XGraphicsPdfPageOptions.Append)
            Grafica.DrawString(Testo, Carattere, XBrushes.Black, X, Y)
        End Sub

        ''' <summary>Adds every page of NomeFile after the pages already open.</summary>
        Public Sub Append(ByVal NomeFile As String, ByVal Password As String)
            Using Origine As PdfDocument = PdfReader.Open(Percorso(NomeFile), PdfDocumentOpenMode.Import)
                For Each Pagina As PdfPage In Origine.Pages
                    Documento.AddPage(Pagina)
                Next
            End Using
        End Sub

        Public Sub SaveToFile(ByVal NomeFile As String, ByVal Apri As Boolean)
            If Grafica IsNot Nothing Then Grafica.Dispose()
            Grafica = Nothing
            Documento.Save(Percorso(NomeFile))
        End Sub

        Private Shared Function Percorso(ByVal NomeFile As String) As String
            If System.IO.Path.DirectorySeparatorChar = "/"c Then Return NomeFile.Replace("\", "/")
            Return NomeFile
        End Function
    End Class

    Public Class PDFDocument4Class
        Inherits PDFDocument4
    End Class

    ''' <summary>Maps "Lucida Console" to DejaVu Sans Mono and hands other names on.</summary>
    Friend Class RisolutoreCaratteri
        Implements IFontResolver
        Private Const Mono As String = "/usr/share/fonts/truetype/dejavu/DejaVuSansMono.ttf"
        Private ReadOnly Altri As New PdfSharpCore.Utils.FontResolver

        Public ReadOnly Property DefaultFontName As String Implements IFontResolver.DefaultFontName
            Get
                Return Altri.DefaultFontName
            End Get
        End Property

        Public Function ResolveTypeface(ByVal Famiglia As String, ByVal Grassetto As Boolean, ByVal Corsivo As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            If String.Equals(Famiglia, "Lucida Console", StringComparison.OrdinalIgnoreCase) Then Return New FontResolverInfo(Mono)
            Return Altri.ResolveTypeface(Famiglia, Grassetto, Corsivo)
        End Function

        Public Function GetFont(ByVal Faccia As String) As Byte() Implements IFontResolver.GetFont
            If Faccia = Mono Then Return System.IO.File.ReadAllBytes(Mono)
            Return Altri.GetFont(Faccia)
        End Function
    End Class

End Namespace
