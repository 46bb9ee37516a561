' Stand-in for the maker's shared error library, which can't be had here: it shows the error and
' asks the user whether to go on.
Namespace Global.ZallaFenGestioneErrore

    Public Module BasGestioneErrore

        ''' <summary>
        ''' Shows the error number, description and routine, and answers "N" when the user chooses
        ''' to stop, "S" when the user goes on.
        ''' </summary>
        Public Function GestioneERRORE(ByVal Numero As Long, ByVal Descrizione As String, ByVal Routine As String, ByVal Flag As Boolean) As String
            If MsgBox("Errore n. " & Numero & vbCrLf & Descrizione & vbCrLf & "Routine: " & Routine & vbCrLf & vbCrLf & "Continuare?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, "Errore") = MsgBoxResult.No Then
                Return "N"
            End If
            Return "S"
        End Function

    End Module

End Namespace
