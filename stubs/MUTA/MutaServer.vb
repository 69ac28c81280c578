' Stand-in for the regional MUTA web service (HttpListener on 127.0.0.1). It issues OAuth2 tokens
' for the consumer key and secret it was started with, and answers ComunicazioneEnte requests
' (multipart/related SOAP) from what they carry: registration opens a practice, integration requests
' and answers are numbered per service, closure closes a known practice. Its state lives in memory.
Imports System.IO
Imports System.Net
Imports System.Security
Imports System.Text

''' <summary>
''' Start opens the loopback listener and runs Ascolta on a background thread, which queues each
''' request to the thread pool until Stop closes the listener. Rispondi buffers the body, accepts
''' only POST, routes by exact path, and answers any escaped exception with a plain-text 500. A
''' token call needs Basic credentials built from the key and secret plus the client_credentials
''' grant, and gets a random token good for 3600 seconds. A service call needs that token as Bearer,
''' a root part named by start, and a part for every cid reference before Elabora runs. Tokens,
''' practices and the one counter are touched only under mLock.
''' </summary>
Public Class MutaServer

    Private Class Pratica
        Public IdPratica As String
        Public Chiusa As Boolean
        Public RichiesteAperte As New List(Of String)
    End Class

    Private Class Parte
        Public ContentId As String = ""
        Public Corpo As Byte()
    End Class

    ''' <summary>A refusal: the eccezione sent back with its tipo, descrizione and nota.</summary>
    Private Class Rifiuto
        Inherits Exception
        Public ReadOnly Tipo As String
        Public ReadOnly Nota As String
        Public ReadOnly Stato As Integer
        Public Sub New(tipo As String, descrizione As String, nota As String, Optional stato As Integer = 500)
            MyBase.New(descrizione)
            Me.Tipo = tipo
            Me.Nota = nota
            Me.Stato = stato
        End Sub
    End Class

    Public Const PercorsoToken As String = "/oauth2/token"
    Public Const PercorsoServizio As String = "/t/servizi.rl/mutahub/ComunicazioneEnteWSService"

    Private ReadOnly mListener As New HttpListener()
    Private ReadOnly mKey As String
    Private ReadOnly mSecret As String
    Private ReadOnly mTokens As New Dictionary(Of String, Date)
    Private ReadOnly mPratiche As New Dictionary(Of String, Pratica)
    Private ReadOnly mLock As New Object()
    Private mContatore As Integer

    Public ReadOnly Property BaseAddress As String

    Public Sub New(port As Integer, consumerKey As String, consumerSecret As String)
        mKey = consumerKey
        mSecret = consumerSecret
        BaseAddress = "http://127.0.0.1:" & port & "/"
        mListener.Prefixes.Add(BaseAddress)
    End Sub

    Public Sub Start()
        mListener.Start()
        Dim thread As New Threading.Thread(AddressOf Ascolta) With {.IsBackground = True}
        thread.Start()
    End Sub

    Public Sub [Stop]()
        mListener.Close()
    End Sub

    Private Sub Ascolta()
        While mListener.IsListening
            Dim context As HttpListenerContext
            Try
                context = mListener.GetContext()
            Catch ex As Exception
                Return
            End Try
            Threading.ThreadPool.QueueUserWorkItem(Sub() Rispondi(context))
        End While
    End Sub

    Private Sub Rispondi(context As HttpListenerContext)
        Try
            Dim corpo As Byte()
            Using buffer As New MemoryStream()
                context.Request.InputStream.CopyTo(buffer)
                corpo = buffer.ToArray()
            End Using
            Dim percorso As String = context.Request.Url.AbsolutePath
            If context.Request.HttpMethod <> "POST" Then
                Scrivi(context, 405, "text/plain", "Metodo non ammesso")
            ElseIf percorso = PercorsoToken Then
                Token(context, Encoding.UTF8.GetString(corpo))
            ElseIf percorso = PercorsoServizio Then
                ComunicazioneEnte(context, corpo)
            Else
                Scrivi(context, 404, "text/plain", "Risorsa non trovata: " & percorso)
            End If
        Catch ex As Exception
            Scrivi(context, 500, "text/plain", ex.Message)
        End Try
    End Sub

    Private Shared Sub Scrivi(context As HttpListenerContext, stato As Integer, contentType As String, testo As String)
        Dim dati As Byte() = Encoding.UTF8.GetBytes(testo)
        context.Response.StatusCode = stato
        context.Response.ContentType = contentType
        context.Response.ContentLength64 = dati.Length
        context.Response.OutputStream.Write(dati, 0, dati.Length)
        context.Response.Close()
    End Sub

    Private Shared Function Json(testo As String) As String
        Return """" & testo.Replace("\", "\\").Replace("""", "\""") & """"
    End Function

    '------------------------------------------------------------------------------------------
    '   POST /oauth2/token
    '------------------------------------------------------------------------------------------
    Private Sub Token(context As HttpListenerContext, corpo As String)
        Dim attese As String = "Basic " & Convert.ToBase64String(Encoding.UTF8.GetBytes(mKey & ":" & mSecret))
        If context.Request.Headers("Authorization") <> attese Then
            Scrivi(context, 401, "application/json", "{""error"":""invalid_client"",""error_description"":" & Json("Autenticazione non riuscita: codice utente o password non validi") & "}")
        ElseIf Not corpo.Split("&"c).Contains("grant_type=client_credentials") Then
            Scrivi(context, 400, "application/json", "{""error"":""unsupported_grant_type"",""error_description"":" & Json("È ammesso solo grant_type=client_credentials") & "}")
        Else
            Dim accesso As String = Guid.NewGuid().ToString("N")
            SyncLock mLock
                mTokens(accesso) = Date.UtcNow.AddSeconds(3600)
            End SyncLock
            Scrivi(context, 200, "application/json", "{""access_token"":" & Json(accesso) & ",""scope"":""muta_coes muta_rcs"",""token_type"":""Bearer"",""expires_in"":3600}")
        End If
    End Sub

    '------------------------------------------------------------------------------------------
    '   POST ComunicazioneEnteWSService
    '------------------------------------------------------------------------------------------
    Private Sub ComunicazioneEnte(context As HttpListenerContext, corpo As Byte())
        Try
            VerificaToken(context.Request.Headers("Authorization"))
            Dim contentType As String = If(context.Request.ContentType, "")
            Dim boundary As String = Parametro(contentType, "boundary")
            If Not contentType.StartsWith("multipart/related", StringComparison.OrdinalIgnoreCase) OrElse boundary = "" Then
                Throw New Rifiuto("RICHIESTA_NON_VALIDA", "La richiesta non è multipart/related", contentType, 400)
            End If
            Dim parti As List(Of Parte) = LeggiParti(corpo, boundary)
            Dim inizio As String = Parametro(contentType, "start").Trim("<"c, ">"c)
            Dim radice As Parte = parti.FirstOrDefault(Function(p) p.ContentId = inizio)
            If radice Is Nothing Then Throw New Rifiuto("RICHIESTA_NON_VALIDA", "Manca la parte radice della richiesta", "start=" & inizio, 400)

            Dim busta As New XmlDocument()
            busta.LoadXml(Encoding.UTF8.GetString(radice.Corpo))
            For Each riferimento As XmlNode In busta.SelectNodes("//*[local-name()='embedded-file-ref']")
                Dim cid As String = riferimento.InnerText.Trim()
                If Not cid.StartsWith("cid:") OrElse Not parti.Any(Function(p) p.ContentId = cid.Substring(4)) Then
                    Throw New Rifiuto("ALLEGATO_MANCANTE", "Allegato non presente nella richiesta", cid)
                End If
            Next
            Scrivi(context, 200, "multipart/related; type=""application/xop+xml""; boundary=""" & BoundaryRisposta & """; start=""<root>""", Multipart(Elabora(busta, parti)))
        Catch rifiuto As Rifiuto
            Scrivi(context, rifiuto.Stato, "text/xml; charset=UTF-8", Busta("<eccezione><tipo>" & SecurityElement.Escape(rifiuto.Tipo) & "</tipo><descrizione>" & SecurityElement.Escape(rifiuto.Message) & "</descrizione><nota>" & SecurityElement.Escape(rifiuto.Nota) & "</nota></eccezione>"))
        Catch ex As XmlException
            Scrivi(context, 400, "text/xml; charset=UTF-8", Busta("<eccezione><tipo>RICHIESTA_NON_VALIDA</tipo><descrizione>Busta SOAP non leggibile</descrizione><nota>" & SecurityElement.Escape(ex.Message) & "</nota></eccezione>"))
        End Try
    End Sub

    Private Sub VerificaToken(autorizzazione As String)
        Dim accesso As String = If(autorizzazione, "")
        If accesso.StartsWith("Bearer ") Then accesso = accesso.Substring(7)
        Dim scadenza As Date
        SyncLock mLock
            If Not mTokens.TryGetValue(accesso, scadenza) OrElse scadenza < Date.UtcNow Then
                Throw New Rifiuto("ERRORE_AUTENTICAZIONE", "Token di accesso non valido o scaduto", "Richiedere un nuovo token a " & PercorsoToken, 401)
            End If
        End SyncLock
    End Sub

    ''' <summary>The value of a parameter of a header such as Content-Type, without quotes.</summary>
    Private Shared Function Parametro(intestazione As String, nome As String) As String
        For Each parte As String In intestazione.Split(";"c)
            Dim coppia() As String = parte.Split({"="c}, 2)
            If coppia.Length = 2 AndAlso coppia(0).Trim().Equals(nome, StringComparison.OrdinalIgnoreCase) Then Return coppia(1).Trim().Trim(""""c)
        Next
        Return ""
    End Function

    ''' <summary>The parts between the "--boundary" delimiters, a base64 part decoded; a part with no header block is refused.</summary>
    Private Shared Function LeggiParti(corpo As Byte(), boundary As String) As List(Of Parte)
        Dim parti As New List(Of Parte)
        Dim delimitatore As Byte() = Encoding.ASCII.GetBytes("--" & boundary)
        Dim posizioni As New List(Of Integer)
        Dim i As Integer = Cerca(corpo, delimitatore, 0)
        While i >= 0
            posizioni.Add(i)
            i = Cerca(corpo, delimitatore, i + delimitatore.Length)
        End While
        For k As Integer = 0 To posizioni.Count - 2
            Dim inizio As Integer = posizioni(k) + delimitatore.Length
            Dim fine As Integer = posizioni(k + 1)
            If inizio + 1 < corpo.Length AndAlso corpo(inizio) = 13 AndAlso corpo(inizio + 1) = 10 Then inizio += 2
            If fine - 2 >= inizio AndAlso corpo(fine - 2) = 13 AndAlso corpo(fine - 1) = 10 Then fine -= 2
            Dim separatore As Integer = Cerca(corpo, {13, 10, 13, 10}, inizio)
            If separatore < 0 OrElse separatore > fine Then Throw New Rifiuto("RICHIESTA_NON_VALIDA", "Parte della richiesta senza intestazioni", "parte " & (k + 1), 400)
            Dim parte As New Parte()
            Dim base64 As Boolean = False
            For Each riga As String In Encoding.UTF8.GetString(corpo, inizio, separatore - inizio).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                If riga.StartsWith("Content-ID:", StringComparison.OrdinalIgnoreCase) Then parte.ContentId = riga.Substring(11).Trim().Trim("<"c, ">"c)
                If riga.StartsWith("Content-Transfer-Encoding:", StringComparison.OrdinalIgnoreCase) Then base64 = riga.Substring(26).Trim().Equals("base64", StringComparison.OrdinalIgnoreCase)
            Next
            parte.Corpo = New Byte(Math.Max(0, fine - separatore - 4) - 1) {}
            Array.Copy(corpo, separatore + 4, parte.Corpo, 0, parte.Corpo.Length)
            If base64 Then
                Try
                    parte.Corpo = Convert.FromBase64String(Encoding.ASCII.GetString(parte.Corpo))
                Catch ex As FormatException
                    Throw New Rifiuto("ALLEGATO_NON_VALIDO", "Parte dichiarata base64 ma non codificata in base64", parte.ContentId, 400)
                End Try
            End If
            parti.Add(parte)
        Next
        Return parti
    End Function

    Private Shared Function Cerca(dati As Byte(), cercato As Byte(), da As Integer) As Integer
        For i As Integer = da To dati.Length - cercato.Length
            Dim j As Integer = 0
            While j < cercato.Length AndAlso dati(i + j) = cercato(j)
                j += 1
            End While
            If j = cercato.Length Then Return i
        Next
        Return -1
    End Function

    Private Shared Function Testo(busta As XmlDocument, nome As String) As String
        Dim nodo As XmlNode = busta.SelectSingleNode("//*[local-name()='" & nome & "']")
        Return If(nodo Is Nothing, "", nodo.InnerText.Trim())
    End Function

    ''' <summary>Carries out the communication and returns the content of its risposta.</summary>
    Private Function Elabora(busta As XmlDocument, parti As List(Of Parte)) As String
        Dim codicePratica As String = Testo(busta, "CodicePratica")
        Dim registrazione As String = Testo(busta, "registrazione")
        Dim cooperazione As XmlElement = CType(busta.SelectSingleNode("//*[local-name()='TipoCooperazione']"), XmlElement)
        Dim tipo As String = If(cooperazione Is Nothing, "", cooperazione.GetAttribute("tipo-cooperazione"))
        If codicePratica = "" Then Throw New Rifiuto("RICHIESTA_NON_VALIDA", "Codice pratica mancante", "pratica:CodicePratica")

        SyncLock mLock
            Dim pratica As Pratica = Nothing
            mPratiche.TryGetValue(codicePratica, pratica)
            If registrazione = "PRIMA_REGISTRAZIONE" Then
                If pratica IsNot Nothing Then Throw New Rifiuto("PRATICA_GIA_REGISTRATA", "La pratica è già registrata", codicePratica & " = " & pratica.IdPratica)
                Dim archivio As XmlElement = CType(busta.SelectSingleNode("//*[local-name()='AllegatoPratica'][@formato='PRATICA_COMPLETA']"), XmlElement)
                If archivio Is Nothing Then Throw New Rifiuto("ALLEGATO_MANCANTE", "Manca l'archivio della pratica completa", codicePratica)
                Dim cid As String = archivio.SelectSingleNode(".//*[local-name()='embedded-file-ref']").InnerText.Trim()
                Dim zip As Parte = parti.First(Function(p) "cid:" & p.ContentId = cid)
                If zip.Corpo.Length < 4 OrElse zip.Corpo(0) <> AscW("P"c) OrElse zip.Corpo(1) <> AscW("K"c) Then
                    Throw New Rifiuto("ARCHIVIO_NON_VALIDO", "L'archivio della pratica non è un file zip", archivio.GetAttribute("nome-file"))
                End If
                mContatore += 1
                pratica = New Pratica With {.IdPratica = "MUTA-" & mContatore.ToString("0000000")}
                mPratiche(codicePratica) = pratica
                Return Esito("Pratica registrata", "<idPratica>" & pratica.IdPratica & "</idPratica>")
            End If

            If pratica Is Nothing Then Throw New Rifiuto("PRATICA_SCONOSCIUTA", "Pratica non registrata in MUTA", codicePratica)
            If pratica.Chiusa Then Throw New Rifiuto("PRATICA_CHIUSA", "La pratica è già chiusa", codicePratica & " = " & pratica.IdPratica)

            If registrazione = "AGGIORNAMENTO_FINALE" Then
                Dim stato As String = Testo(busta, "statoPratica")
                If stato <> "AUTORIZZATA" AndAlso stato <> "RIFIUTATA" Then Throw New Rifiuto("STATO_NON_VALIDO", "Stato finale della pratica non valido", stato)
                pratica.Chiusa = True
                Return Esito("Pratica chiusa: " & stato, "<idPratica>" & pratica.IdPratica & "</idPratica>")
            End If

            mContatore += 1
            Select Case tipo
                Case "richiesta-integrazione", "altro"
                    Dim id As String = "INT" & mContatore.ToString("0000000")
                    If tipo = "richiesta-integrazione" Then pratica.RichiesteAperte.Add(id)
                    Return Esito("Comunicazione registrata", "<idPratica>" & pratica.IdPratica & "</idPratica><idIntegrazione>" & id & "</idIntegrazione>")
                Case "integrazione-documentale"
                    Dim richiesta As String = Testo(busta, "idIntegrazione")
                    If Not pratica.RichiesteAperte.Remove(richiesta) Then Throw New Rifiuto("INTEGRAZIONE_SCONOSCIUTA", "Nessuna richiesta di integrazione aperta con questo codice", richiesta)
                    Return Esito("Integrazione registrata", "<idPratica>" & pratica.IdPratica & "</idPratica><idRispostaIntegrazione>RINT" & mContatore.ToString("0000000") & "</idRispostaIntegrazione>")
                Case Else
                    Throw New Rifiuto("COOPERAZIONE_NON_GESTITA", "Tipo di cooperazione non gestito", tipo)
            End Select
        End SyncLock
    End Function

    Private Shared Function Esito(dettaglio As String, rispostaAUA As String) As String
        Return "<risposta><esitoComunicazione>COMUNICAZIONE_RICEVUTA</esitoComunicazione><dettaglioEsitoComunicazione>" & SecurityElement.Escape(dettaglio) &
               "</dettaglioEsitoComunicazione><informazioniAusiliarie><rispostaAUA>" & rispostaAUA & "</rispostaAUA></informazioniAusiliarie></risposta>"
    End Function

    Private Shared Function Busta(contenuto As String) As String
        Return "<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" &
               "<ns2:RispostaComunicazioneEnte xmlns:ns2=""http://interop.servizirl.it/schema/comunicaente/1.0"">" & contenuto &
               "</ns2:RispostaComunicazioneEnte></soap:Body></soap:Envelope>"
    End Function

    Private Const BoundaryRisposta As String = "uuid:risposta-muta"

    ''' <summary>An accepted reply goes back as multipart/related, the envelope in its root part.</summary>
    Private Shared Function Multipart(risposta As String) As String
        Return "--" & BoundaryRisposta & vbCrLf & "Content-Type: application/xop+xml; charset=UTF-8; type=""text/xml""" & vbCrLf &
               "Content-Transfer-Encoding: binary" & vbCrLf & "Content-ID: <root>" & vbCrLf & vbCrLf &
               Busta(risposta) & vbCrLf & "--" & BoundaryRisposta & "--" & vbCrLf
    End Function

End Class
