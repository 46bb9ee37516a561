' Stand-in for the licence check, which can't be had here. It always refuses: the check finishes
' at once and no licence is ever present, whatever key, file, setting or date there is.
Namespace Global.RegistrazioneCU2020

    Public Class clsRegistrazioneCU2020
        Private Finito As Boolean

        Public Sub ControlloAttivazione(ByVal Flag As Boolean, ByVal Percorso As String)
            Finito = True
        End Sub

        Public Function FinitoAttivazione() As Boolean
            Return Finito
        End Function

        Public Function PresenzaLicenza() As Boolean
            Return False
        End Function

    End Class

End Namespace
