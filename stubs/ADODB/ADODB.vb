' Stand-in for ADO (ADODB), a COM library that can't be had here. It holds only the members that
' the program and the library call, and hands the SQL, unchanged, to SQLite through
' Mono.Data.Sqlite. The database file named by the connection string is a SQLite file.

Namespace Global.ADODB

    Public Enum CursorTypeEnum
        adOpenForwardOnly = 0
        adOpenKeyset = 1
    End Enum

    Public Enum LockTypeEnum
        adLockReadOnly = 1
    End Enum

    Public Enum CursorLocationEnum
        adUseServer = 2
        adUseClient = 3
    End Enum

    Public Class Connection
        Public Property ConnectionString As String = ""
        Public Property CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer
        Public Property ConnectionTimeout As Integer = 15
        Public Property CommandTimeout As Integer = 30
        Friend Sqlite As SqliteConnection

        ''' <summary>
        ''' Opens the file named by "Data Source" (Jet) or "AttachDbFileName" (SQL Server). Other
        ''' keys are read past. A missing file is an error, as it is for Jet.
        ''' </summary>
        Public Sub Open(Optional ByVal ConnectionString As String = "")
            If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
            Dim NomeFile As String = ""
            For Each Parte As String In Me.ConnectionString.Split(";"c)
                Dim Uguale As Integer = Parte.IndexOf("="c)
                If Uguale > 0 Then
                    Dim Chiave As String = Parte.Substring(0, Uguale).Trim()
                    If String.Equals(Chiave, "Data Source", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(Chiave, "AttachDbFileName", StringComparison.OrdinalIgnoreCase) Then
                        NomeFile = Parte.Substring(Uguale + 1).Trim()
                    End If
                End If
            Next
            If IO.Path.DirectorySeparatorChar = "/"c Then NomeFile = NomeFile.Replace("\", "/")
            If NomeFile = "" OrElse Not IO.File.Exists(NomeFile) Then
                Throw New IO.FileNotFoundException("Could not find file '" & NomeFile & "'.", NomeFile)
            End If
            Sqlite = New SqliteConnection("Data Source=" & NomeFile & ";Version=3;FailIfMissing=True")
            Sqlite.Open()
        End Sub

        ''' <summary>
        ''' Runs the SQL and returns nothing, whereas ADO's Connection.Execute returns a Recordset;
        ''' CommandTimeout is applied, but ConnectionTimeout and CursorLocation are read nowhere in
        ''' this stub.
        ''' </summary>
        Public Sub Execute(ByVal CommandText As String)
            Using Comando As New SqliteCommand(CommandText, Sqlite)
                Comando.CommandTimeout = CommandTimeout
                Comando.ExecuteNonQuery()
            End Using
        End Sub

        Public Sub Close()
            If Sqlite IsNot Nothing Then Sqlite.Close()
            Sqlite = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' Reads every row of the query at Open; Fields then shows the current row.
    ''' </summary>
    Public Class Recordset
        Private ReadOnly Righe As New List(Of Object())
        Private Posizione As Integer
        Public ReadOnly Property Fields As New Fields(Me)

        ''' <summary>
        ''' CursorType and LockType are ignored and every row is copied in at once, so the result is
        ''' forward-only and read-only whatever is asked, unlike ADO, where adOpenKeyset gives a
        ''' scrollable cursor.
        ''' </summary>
        Public Sub Open(ByVal Source As String, ByVal ActiveConnection As Connection, Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenForwardOnly, Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockReadOnly)
            If ActiveConnection Is Nothing OrElse ActiveConnection.Sqlite Is Nothing Then
                Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            End If
            Righe.Clear()
            Fields.Nomi.Clear()
            Posizione = 0
            Using Comando As New SqliteCommand(Source, ActiveConnection.Sqlite)
                Using Lettore = Comando.ExecuteReader()
                    For I As Integer = 0 To Lettore.FieldCount - 1
                        Fields.Nomi.Add(Lettore.GetName(I))
                    Next
                    While Lettore.Read()
                        Dim Riga(Lettore.FieldCount - 1) As Object
                        Lettore.GetValues(Riga)
                        Righe.Add(Riga)
                    End While
                End Using
            End Using
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return Posizione >= Righe.Count
            End Get
        End Property

        Public Sub MoveNext()
            If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
            Posizione += 1
        End Sub

        Public Sub Close()
            Righe.Clear()
        End Sub

        Friend Function Valore(ByVal Indice As Integer) As Object
            If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
            Return Righe(Posizione)(Indice)
        End Function
    End Class

    Public Class Fields
        Implements IEnumerable
        Private ReadOnly Insieme As Recordset
        Friend ReadOnly Nomi As New List(Of String)

        Friend Sub New(ByVal Insieme As Recordset)
            Me.Insieme = Insieme
        End Sub

        ''' <summary>A name the row doesn't have is an error, as in ADO.</summary>
        Default Public ReadOnly Property Item(ByVal Nome As String) As Field
            Get
                For I As Integer = 0 To Nomi.Count - 1
                    If String.Equals(Nomi(I), Nome, StringComparison.OrdinalIgnoreCase) Then Return New Field(Insieme, Nomi(I), I)
                Next
                Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal: " & Nome)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim Elenco As New List(Of Field)
            For I As Integer = 0 To Nomi.Count - 1
                Elenco.Add(New Field(Insieme, Nomi(I), I))
            Next
            Return Elenco.GetEnumerator()
        End Function
    End Class

    Public Class Field
        Private ReadOnly Insieme As Recordset
        Private ReadOnly Indice As Integer
        Public ReadOnly Property Name As String

        Friend Sub New(ByVal Insieme As Recordset, ByVal Nome As String, ByVal Indice As Integer)
            Me.Insieme = Insieme
            Me.Name = Nome
            Me.Indice = Indice
        End Sub

        ''' <summary>
        ''' Read-only here, whereas ADO's Field.Value can also be assigned.
        ''' </summary>
        Public ReadOnly Property Value As Object
            Get
                Return Insieme.Valore(Indice)
            End Get
        End Property
    End Class

End Namespace
