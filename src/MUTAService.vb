' Obtains an OAuth2 client-credentials token from a remote service and keeps it in shared
' properties for the rest of the process, with helpers to build requests, read replies, report
' errors and write debug copies. GetToken builds a POST with GetWebRequest and GetAuthorization,
' reads the JSON reply and passes it to ControllaRisultato. ControllaRisultato converts the JSON
' to XML and fills the token fields as it goes, so GetToken judges success by reading those fields
' after the call. Errors in the reply reach the user through MostraErrore. In debug mode, replies
' and files are also written under the instance area.
Imports System.Net
Imports System.Text
Imports System.Xml
Imports System.IO
Imports Newtonsoft.Json
Imports Brividor.Solo1.Core

Public Class MUTAService

#Region "Costanti"

#End Region

#Region "Variabili"

    ''' <summary>
    ''' Shared by every caller in the process: set only by ControllaRisultato and cleared at the
    ''' start of each GetToken call.
    ''' </summary>
    Friend Shared Property AuthorizationToken As String = ""
    Friend Shared Property AuthorizationTokenType As String = ""
    ''' <summary>
    ''' Token lifetime as sent in the reply's expires_in field, e.g. "3600" becomes 3600; zero means
    ''' no usable token.
    ''' </summary>
    Friend Shared Property AuthorizationExpiresIn As Integer = 0

#End Region

#Region "API"

    ''' <summary>
    ''' Builds a Basic header from Base64 of "key:secret". An empty ConsumerKey makes it use both
    ''' key and secret from gConfigurazione, and any ConsumerSecret passed in is then ignored.
    ''' </summary>
    Friend Shared Function GetAuthorization(Optional ConsumerKey As String = "", Optional ConsumerSecret As String = "") As String

        If ConsumerKey <> "" Then
            Return "Basic " + Convert.ToBase64String(Encoding.UTF8.GetBytes(ConsumerKey + ":" + ConsumerSecret))
        End If
        Return "Basic " + Convert.ToBase64String(Encoding.UTF8.GetBytes(gConfigurazione.ConsumerKey + ":" + gConfigurazione.ConsumerSecret))

    End Function

    Friend Shared Function GetWebRequest(ServiceEndPoint As String, ServiceResource As String) As WebRequest

        If ServiceEndPoint.EndsWith("/"c) Then
            ServiceEndPoint = ServiceEndPoint.Substring(0, ServiceEndPoint.Length - 1)
        End If

        If ServiceResource.StartsWith("/"c) Then
            ServiceResource = ServiceResource.Substring(1, ServiceResource.Length - 1)
        End If

        Return WebRequest.Create(ServiceEndPoint & "/" & ServiceResource)

    End Function

    Friend Shared Function GetToken() As Boolean

        Return GetToken(gConfigurazione.ServiceEndPoint, gConfigurazione.ConsumerKey, gConfigurazione.ConsumerSecret)

    End Function

    Friend Shared Function GetToken(ServiceEndPoint As String, ConsumerKey As String, ConsumerSecret As String) As Boolean

        Dim RispostaString As String = ""
        ' A reply without token or lifetime must not leave those of an earlier call standing.
        AuthorizationToken = ""
        AuthorizationExpiresIn = 0

        Try

            ' Crea una request in POST verso il servizio

            ServicePointManager.Expect100Continue = False

            Dim OWebRequest As WebRequest = MUTAService.GetWebRequest(ServiceEndPoint, "/oauth2/token")

            OWebRequest.ContentType = "application/x-www-form-urlencoded"
            OWebRequest.Method = "POST"
            ' In milliseconds, about 16.7 minutes.
            OWebRequest.Timeout = 1000000
            OWebRequest.Headers.Add("Authorization", GetAuthorization(ConsumerKey, ConsumerSecret))

            Proxy.SetProxy(OWebRequest)

            ' Invia la request
            Dim strPostData As String = "grant_type=client_credentials&scope=muta_coes muta_rcs"
            Dim BufferPostData() As Byte = Encoding.UTF8.GetBytes(strPostData)
            ' Must be set before GetRequestStream is called, or the request cannot be sent with a
            ' known length.
            OWebRequest.ContentLength = BufferPostData.Length

            Using oRequestStream As Stream = OWebRequest.GetRequestStream
                oRequestStream.Write(BufferPostData, 0, BufferPostData.Length)
                oRequestStream.Close()
            End Using

            ' Riceve la risposta

            Dim oWebResponse As WebResponse = OWebRequest.GetResponse()
            Using oResponseStream As Stream = oWebResponse.GetResponseStream
                Using oReader As StreamReader = New StreamReader(oResponseStream)
                    RispostaString = oReader.ReadToEnd
                End Using
            End Using

            oWebResponse.Close()

        Catch exWebException As WebException

            ' An error status with a body is treated like a normal reply, so ControllaRisultato
            ' can show the server's own error text.
            If Not exWebException.Response Is Nothing Then
                Using oResponseStream As Stream = exWebException.Response.GetResponseStream()
                    Using oReader As StreamReader = New StreamReader(oResponseStream)
                        RispostaString = oReader.ReadToEnd
                    End Using
                End Using
            End If

            ' Only a failure with no readable body reaches the caller as an exception; any other
            ' exception type is never caught here.
            If RispostaString = "" Then Throw exWebException

        End Try

        DebugWriteFile("token_response.txt", RispostaString)

        ' ControllaRisultato fills AuthorizationToken and AuthorizationExpiresIn as a side effect,
        ' so a reply without errors still fails if either of them stays empty or zero.
        If ControllaRisultato(RispostaString, "token") Then
            Return MUTAService.AuthorizationToken <> "" AndAlso MUTAService.AuthorizationExpiresIn > 0
        End If

        Return False

    End Function

    ''' <summary>
    ''' Copies the whole response body into memory in small chunks, then into an array of exactly
    ''' the read length. An empty body gives an empty array.
    ''' </summary>
    Friend Shared Function GetResponseBuffer(oWebResponse As WebResponse) As Byte()

        Dim oMemoryStream As New MemoryStream

        Using oResponseStream As Stream = oWebResponse.GetResponseStream()
            Dim Buffer(256) As Byte
            Dim ReadLength = oResponseStream.Read(Buffer, 0, Buffer.Length)
            Do While ReadLength > 0
                oMemoryStream.Write(Buffer, 0, ReadLength)
                ReadLength = oResponseStream.Read(Buffer, 0, Buffer.Length)
            Loop
        End Using

        oMemoryStream.Position = 0
        Dim ReturnBuffer(CInt(oMemoryStream.Length) - 1) As Byte
        Call oMemoryStream.Read(ReturnBuffer, 0, ReturnBuffer.Length)

        Call oMemoryStream.Close()

        Return ReturnBuffer

    End Function

    Friend Shared Function GetNumeroRegistrazione(Protocollo As String) As String

        ' Val reads the leading number, so "123" gives "0000123", "12A" gives "0000012" and text
        ' with no digits gives "0000000".
        Return Format(Val(Protocollo), "0000000")

    End Function

    ''' <summary>
    ''' Returns True only for a non-blank JSON reply with no error or error_description. Token
    ''' fields found in the reply are stored even when it also holds an error.
    ''' </summary>
    Friend Shared Function ControllaRisultato(sResponse As String, CalledFunction As String) As Boolean

        Dim ErrLevel As String = ""
        Dim ErrMessage As String = ""
        Dim sXML As String = ""
        Dim oXMLDocument As XmlDocument = Nothing

        ControllaRisultato = False

        If String.IsNullOrWhiteSpace(sResponse) Then
            ControllaRisultato = False
        Else

            Try
                ' Each top-level JSON property becomes a child element of Root, which the loop
                ' below walks.
                sXML = JsonConvert.DeserializeXNode(sResponse, "Root").ToString()
            Catch ex As Exception
                MostraErrore("La risposta del Servizio MUTA non è nel formato atteso (JSON).", CalledFunction, MessageBoxIcon.Exclamation)
                ControllaRisultato = False
                Exit Function
            End Try

            Try
                oXMLDocument = New XmlDocument()
                oXMLDocument.LoadXml(sXML)
            Catch ex As Exception
                MostraErrore("La risposta del Servizio MUTA non è nel formato atteso (JSON).", CalledFunction, MessageBoxIcon.Exclamation)
                ControllaRisultato = False
                Exit Function
            End Try

            For Each oRootNode As XmlElement In oXMLDocument.DocumentElement.ChildNodes
                ' Names are matched without regard to case, and properties not listed here are
                ' ignored.
                Select Case oRootNode.Name.ToLower
                    Case "error"
                        ErrLevel = oRootNode.InnerText
                    Case "error_description"
                        ErrMessage = oRootNode.InnerText
                    Case "access_token"
                        AuthorizationToken = oRootNode.InnerText.Trim
                    Case "token_type"
                        AuthorizationTokenType = oRootNode.InnerText.Trim
                    Case "expires_in"
                        AuthorizationExpiresIn = CInt(Val(oRootNode.InnerText))
                End Select
            Next

            If String.IsNullOrWhiteSpace(ErrLevel) AndAlso String.IsNullOrWhiteSpace(ErrMessage) Then
                ControllaRisultato = True
            Else
                ' The error_description text is shown in preference to the bare error code.
                If String.IsNullOrWhiteSpace(ErrMessage) Then
                    MostraErrore(ErrLevel, CalledFunction, MessageBoxIcon.Exclamation)
                Else
                    MostraErrore(ErrMessage, CalledFunction, MessageBoxIcon.Exclamation)
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' With no CalledFunction, shows a plain message box; otherwise shows the service error dialog,
    ''' which the Using block disposes after it closes.
    ''' </summary>
    Public Shared Sub MostraErrore(Message As String, Optional CalledFunction As String = "", Optional MessageIcon As MessageBoxIcon = MessageBoxIcon.Exclamation)

        If Message = "" Then Message = "Errore non specificato."

        If CalledFunction = "" Then
            Call MessageBox.Show(Message, "Integrazione con il Servizio MUTA", MessageBoxButtons.OK, MessageIcon)
        Else
            Using fError As New frmServiceError
                Call fError.ShowDialog(Message, CalledFunction, MessageIcon)
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Returns an empty string when not in debug mode, when there is no instance area, or when
    ''' creating a folder fails.
    ''' </summary>
    Friend Shared Function DebugLogPath() As String
        Dim ReturnValue As String = ""
        Try
            Dim DebugFolder As String = ""
            If gDebugMode AndAlso Not String.IsNullOrWhiteSpace(gIstanza.AreaIstanza) Then
                ' The parent folder is created first and then its Log subfolder.
                DebugFolder = My.Computer.FileSystem.CombinePath(gIstanza.AreaIstanza, "Invio MUTA")
                If Not My.Computer.FileSystem.DirectoryExists(DebugFolder) Then
                    My.Computer.FileSystem.CreateDirectory(DebugFolder)
                End If
                DebugFolder = My.Computer.FileSystem.CombinePath(gIstanza.AreaIstanza, "Invio MUTA\Log")
                If Not My.Computer.FileSystem.DirectoryExists(DebugFolder) Then
                    My.Computer.FileSystem.CreateDirectory(DebugFolder)
                End If
                ReturnValue = DebugFolder
            End If
        Catch ex As Exception

        End Try
        Return ReturnValue
    End Function

    Friend Shared Sub DebugCopyFile(SourceFileName As String, DestinationFileName As String)
        Try
            If gDebugMode Then
                Dim sPath As String = DebugLogPath()
                If My.Computer.FileSystem.FileExists(SourceFileName) Then
                    ' Only the name part of DestinationFileName is used, so the copy always lands
                    ' in the log folder, replacing any earlier copy.
                    Dim LogFileName As String = My.Computer.FileSystem.CombinePath(sPath, CoreFunctions.GetFileName(DestinationFileName, False))
                    My.Computer.FileSystem.CopyFile(SourceFileName, LogFileName, True)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Friend Shared Sub DebugWriteFile(FileName As String, Value As String)
        Try
            If gDebugMode Then
                Dim sPath As String = DebugLogPath()
                Dim LogFileName As String = My.Computer.FileSystem.CombinePath(sPath, FileName)
                ' Deleting first means each debug file holds only the latest value written.
                If My.Computer.FileSystem.FileExists(LogFileName) Then
                    My.Computer.FileSystem.DeleteFile(LogFileName)
                End If
                Using oWriter As New StreamWriter(LogFileName)
                    Call oWriter.Write(Value)
                    Call oWriter.Close()
                End Using
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
