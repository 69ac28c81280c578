' Plain stand-in for the imsign3 sign-in library: the sign-in service is not rebuilt, so every login
' is refused and no parameter is ever read.

Namespace imsign3

    Public Structure tImsignApplication
        Public Code As String
    End Structure

    Public Structure tImsignTicket
        Public Value As String
    End Structure

    Public Structure tImsignUser
        Public Name As String
        Public Ticket As tImsignTicket
    End Structure

    Public Structure tImsignStringParameter
        Public Name As String
        Public Value As String
    End Structure

    Public Class clsAutenticazione

        Public ReadOnly Property User As tImsignUser
        Public ReadOnly Property Ticket As tImsignTicket

        Public Sub Init()
        End Sub

        ''' <summary>Always refuses: no sign-in service is reachable.</summary>
        Public Function ShowLogin(Applicazione As tImsignApplication, Utente As String, Password As String) As Boolean
            Return False
        End Function

        Public Function GetStringParameter(Ticket As String, CodiceApplicazione As String, Nome As String) As tImsignStringParameter
            Return New tImsignStringParameter With {.Name = Nome}
        End Function

    End Class

End Namespace
