Public Module BasCostanti

    ''' <summary>
    ''' The connection of the running print. IniziaStampa opens it through ApriDataBase, then
    ''' closes it and sets it to Nothing at the end.
    ''' </summary>
    Public Base As ADODB.Connection

    Public Sub ApriDataBase(ByVal StringaConnessioneDB As String)
        Base = New ADODB.Connection
        Base.ConnectionString = StringaConnessioneDB
        Base.Open()
    End Sub

    ''' <summary>
    ''' Writes an amount with Decimali decimals in the current culture, padded on the left with
    ''' spaces to Lunghezza characters, so amounts line up right in their boxes. An empty value
    ''' gives "" and text that is not a number is returned as it is.
    ''' </summary>
    Public Function FormattaADestra(ByVal Valore As Object, ByVal Lunghezza As Integer, ByVal Decimali As Integer) As String
        If IsDBNull(Valore) OrElse Valore Is Nothing Then Return ""
        If Trim(CStr(Valore)) = "" Then Return ""
        If Not IsNumeric(Valore) Then Return CStr(Valore)
        Return CDbl(Valore).ToString("N" & Decimali).PadLeft(Lunghezza)
    End Function

    ''' <summary>
    ''' "X" for a true value (True, "True" or a non-zero number), "" for a false, empty or
    ''' unreadable one.
    ''' </summary>
    Public Function DaBooleanAX(ByVal Valore As Object) As String
        If IsDBNull(Valore) OrElse Valore Is Nothing Then Return ""
        If Trim(CStr(Valore)) = "" Then Return ""
        Try
            If CBool(Valore) Then Return "X"
        Catch ex As InvalidCastException
        End Try
        Return ""
    End Function

End Module
