Public Module BasCostanti

    ' Database type ("SQL" or Jet), file and connection string found by frmStart.
    Public TipoServerDB As String = ""
    Public CartellaDtb As String = ""
    Public StringaConnessioneDB As String = ""
    ' frmStart sets its properties before opening it.
    Public Base As New ADODB.Connection

    ''' <summary>
    ''' Brings the open database Base to the schema shipped beside CU2020.exe (DatiCU2020.sql):
    ''' each table the database lacks is created and each column it lacks is added. True when
    ''' the database matches the schema, False after GestioneERRORE when a conversion fails.
    ''' </summary>
    Public Function Conversioni() As Boolean
        Dim Schema As String
        Dim Esistenti As List(Of String)
        Dim Colonna As String
        On Error GoTo Err_Conversioni

        Schema = IO.File.ReadAllText(IO.Path.Combine(IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location), "DatiCU2020.sql"))
        For Each Tabella As Match In Regex.Matches(Schema, "CREATE TABLE (\w+) \(([^;]*)\);")
            Esistenti = ColonneTabella(Tabella.Groups(1).Value)
            If Esistenti Is Nothing Then
                Base.Execute(Tabella.Value)
            Else
                For Each Definizione As String In Tabella.Groups(2).Value.Split(","c)
                    Colonna = Split(Definizione.Trim(), " ")(0)
                    If Not Esistenti.Contains(UCase(Colonna)) Then
                        Base.Execute("ALTER TABLE " & Tabella.Groups(1).Value & " ADD COLUMN " & Definizione.Trim())
                    End If
                Next
            End If
        Next
        Return True

Err_Conversioni:
        GestioneERRORE(Err.Number, Err.Description, "Conversioni", False)
        Return False
    End Function

    ''' <summary>
    ''' The column names of a table of Base in upper case, or Nothing when the table doesn't exist.
    ''' </summary>
    Private Function ColonneTabella(ByVal Tabella As String) As List(Of String)
        Dim Colonne As New List(Of String)
        Dim rs As New ADODB.Recordset
        Try
            rs.Open("SELECT * FROM " & Tabella & " WHERE 1=0", Base, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        Catch ex As Exception
            Return Nothing
        End Try
        For Each f As ADODB.Field In rs.Fields
            Colonne.Add(UCase(f.Name))
        Next
        rs.Close()
        Return Colonne
    End Function

End Module
