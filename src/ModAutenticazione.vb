' Logs in to an authentication service with the configured user and password, then copies four
' string parameters into module-level globals. IMSignGetParameters sets the application code,
' creates and initialises the authentication object, and shows the login; on success it stores the
' user and ticket. IMSignGetStringParameter depends on gAutenticazione, gUser.Ticket and
' gApplicazione.Code, so it can only run inside that window. Every exit clears the user,
' authentication and application globals, so the four parameter strings are the only lasting
' result.
Imports imsign3
Imports Brividor.Solo1.Core

Friend Module ModAutenticazione

    Public gApplicazione As tImsignApplication
    Public gAutenticazione As clsAutenticazione = Nothing
    Public gUser As tImsignUser

    Public gDenominazioneSUAP As String = ""
    Public gCodiceAOO As String = ""
    Public gCodiceAmministrazione As String = ""
    Public gIdentificativiSUAP As String = ""

    Public Function IMSignGetParameters() As Boolean

        On Error GoTo GestioneErrori

        Dim OK As Boolean

        ' An empty user name returns False without contacting the service.
        If Configurazione.User = "" Then
            GoTo Uscita
        End If

        gApplicazione.Code = "Solo1"

        gAutenticazione = New imsign3.clsAutenticazione
        gAutenticazione.Init()

        Dim Ok1 As Boolean = gAutenticazione.ShowLogin(gApplicazione, Configurazione.User, Configurazione.Password)
        If Not Ok1 Then
            GoTo Uscita
        End If

        gUser = gAutenticazione.User
        gUser.Ticket = gAutenticazione.Ticket

        gIdentificativiSUAP = IMSignGetStringParameter("MUTA_IDENTIFICATIVOSUAP")
        gDenominazioneSUAP = IMSignGetStringParameter("MUTA_DENOMINAZIONESUAP")
        gCodiceAOO = IMSignGetStringParameter("MUTA_CODICEAOO")
        gCodiceAmministrazione = IMSignGetStringParameter("MUTA_CODICEAMMINISTRAZIONE")

        OK = True

        GoTo Uscita

' Any runtime error jumps here and falls through to the cleanup; OK is still False, so the
' function reports failure.
GestioneErrori:

        Dim errore As Exception = Err.GetException

' Every path passes through here, including success, so later code cannot reuse the login.
Uscita:

        gUser = Nothing
        gAutenticazione = Nothing
        gApplicazione = Nothing

        Return OK

    End Function

    Private Function IMSignGetStringParameter(ByVal sName As String) As String

        Dim Tmp As imsign3.tImsignStringParameter

        Tmp = gAutenticazione.GetStringParameter(gUser.Ticket.Value, gApplicazione.Code, sName)

        ' A missing value, or the literal text NULL in any letter case, becomes an empty string.
        If Tmp.Value Is Nothing OrElse Tmp.Value.ToUpper = "NULL" Then
            Return ""
        End If

        Return GetNotNullString(Tmp.Value, "")

    End Function


End Module
