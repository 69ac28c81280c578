' Sends a "comunicazione ente" request to a SOAP web service as a multipart/related HTTP POST,
' then reads the outcome back from the reply. Callers first set the shared fields through the
' write-only properties and then call GetResponse. GetResponse obtains an authorization token from
' MUTAService and picks the registrazione, integrazione or chiusura sender from gTipoRichiesta.
' Each sender builds its SOAP envelope from gIstanza and gConfigurazione through a matching
' Get...Xml builder, streams it with base64 file parts and an optional SUAP-ENTE XML part, and
' cuts the SOAP envelope out of the reply text; GetResponseData turns that text into a
' TipoRisposta. All state is Shared, so values set for one request stay in place for the next
' until overwritten.
Imports System.IO
Imports System.Net
Imports System.Text

Imports Brividor.Solo1.Core
Imports System.Xml

''' <summary>
''' Every member is Shared. Request bodies are built from the globals gIstanza and gConfigurazione
''' as they stand at the moment the sender runs, plus the shared fields below.
''' </summary>
Class MUTAComunicazioneEnte
  '--------------------------------------------------------------------------------------------
  '       Costanti
  '--------------------------------------------------------------------------------------------
  Private Const SuffissoSuapZip As String = ".SUAP.ZIP"
  Private Const SuffissoSuapEnteXml As String = ".SUAP-ENTE.XML"
  '--------------------------------------------------------------------------------------------
  '       Proprietà delle classe
  '--------------------------------------------------------------------------------------------
  Private Shared mTipoCooperazione As String = ""
  ''' <summary>
  ''' Written, without escaping, into idIntegrazione, and only when mTipoCooperazione equals
  ''' gTipoCooperazioneIntegrazioneDocumentale; otherwise it is not sent.
  ''' </summary>
  Private Shared mCodiceSospensione As String = ""
  ''' <summary>
  ''' Written, without escaping, into the statoPratica element of the chiusura request; left at ""
  ''' it yields an empty element.
  ''' </summary>
  Private Shared mStatoPratica As String = ""
  ''' <summary>
  ''' Read only by GetResponseRegistrazione, which sends the file named by its NomeFileOriginale as
  ''' the single ZIP part of the message.
  ''' </summary>
  Private Shared mUploadZip As ModDeclare.TipoAllegato = Nothing
  ''' <summary>
  ''' Shared by the integrazione and chiusura paths. The builders list each entry in the SOAP
  ''' Allegati block and the senders write one MIME part per entry, both walking the list in index
  ''' order so entries and parts line up. GetChiusuraXml loops over it without a Nothing check, so a
  ''' chiusura needs the list set, even if empty.
  ''' </summary>
  Private Shared mAllegati As List(Of ModDeclare.TipoAllegato) = Nothing
  '--------------------------------------------------------------------------------------------
  '       SetProperty
  '--------------------------------------------------------------------------------------------
  Friend Shared WriteOnly Property TipoCooperazione() As String
    Set(value As String)
      ' The setters only store the value. Nothing in this class clears these fields after a
      ' request, so a later request reuses them unless they are set again.
      mTipoCooperazione = value
    End Set
  End Property
  Friend Shared WriteOnly Property CodiceSospensione() As String
    Set(value As String)
      mCodiceSospensione = value
    End Set
  End Property
  Friend Shared WriteOnly Property StatoPratica() As String
    Set(value As String)
      mStatoPratica = value
    End Set
  End Property
  Friend Shared WriteOnly Property UploadZip() As ModDeclare.TipoAllegato
    Set(value As ModDeclare.TipoAllegato)
      mUploadZip = value
    End Set
  End Property
  ''' <summary>
  ''' Unlike the other setters this one is Public. The list reference itself is stored, so entries
  ''' the caller adds or removes afterwards are seen by the next request that reads mAllegati.
  ''' </summary>
  Public Shared WriteOnly Property Allegati() As List(Of ModDeclare.TipoAllegato)
    Set(value As List(Of ModDeclare.TipoAllegato))
      mAllegati = value
    End Set
  End Property
  '--------------------------------------------------------------------------------------------
  '       GetResponse
  '--------------------------------------------------------------------------------------------
  Friend Shared Function GetResponse() As String
    ' Stays "" when GetToken fails or when gTipoRichiesta matches none of the three cases, so an
    ' empty string means no request was sent.
    Dim XmlResponse As String = ""

    '------------------------------------------------------------------------------------
    '   ottiene il token di autorizzazione
    '------------------------------------------------------------------------------------
    If MUTAService.GetToken() = True Then
      '----------------------------------------------------------------------
      '   invocazione webservices
      '----------------------------------------------------------------------
      Select Case ModDeclare.gTipoRichiesta
        Case ModDeclare.TipoRichiesta.Registrazione
          ' Only registrazione passes True, so its request carries the SUAP-ENTE part. The
          ' integrazione and chiusura calls pass False, so both their SUAP-ENTE part and its
          ' Allegati entry are left out.
          XmlResponse = GetResponseRegistrazione(True)
        Case ModDeclare.TipoRichiesta.Integrazione
          XmlResponse = GetResponseIntegrazione(False)
        Case ModDeclare.TipoRichiesta.Chiusura
          XmlResponse = GetResponseChiusura(False)
      End Select
    End If

    Return XmlResponse
  End Function
  '--------------------------------------------------------------------------------------------
  '       GetResponseData
  '--------------------------------------------------------------------------------------------
  Friend Shared Function GetResponseData(ByVal ResponseFromServer As String) As ModDeclare.TipoRisposta
    ' Reads the outcome from the reply. Body is looked up by name, so a Header element may come
    ' before it; below Body only the first child is examined at each level, so any node ahead of
    ' the expected one leaves every field at its default. An empty or unparsable reply ends the
    ' same way when XML_GetDocument returns Nothing.
    Dim EsitoResponse As New ModDeclare.TipoRisposta

    ' Parsing happens in XML_GetDocument; the code below only checks for Nothing.
    Dim doc As XmlDocument = XML_GetDocument(ResponseFromServer)
    If doc IsNot Nothing Then
      Dim envelope As XmlElement = doc.DocumentElement
      ' Names are compared after ToLower, so "Envelope" and "envelope" both pass. The ChildNodes
      ' check keeps the Body lookup from running on an empty root.
      If XML_GetNodeName(envelope).ToLower() = "envelope" AndAlso envelope.ChildNodes.Count <> 0 Then
        Dim body As XmlElement = XML_GetNode(envelope, "body")
        If body IsNot Nothing AndAlso body.ChildNodes.Count <> 0 Then
          ' CType to XmlElement throws InvalidCastException when the first child of Body is a
          ' text, comment or other non-element node, instead of falling through to the defaults.
          Dim rispostaComunicazioneEnte As XmlElement = CType(body.ChildNodes(0), XmlElement)
          If XML_GetNodeName(rispostaComunicazioneEnte).ToLower() = "rispostacomunicazioneente" AndAlso rispostaComunicazioneEnte.ChildNodes.Count <> 0 Then
            Dim risposta As XmlElement = CType(rispostaComunicazioneEnte.ChildNodes(0), XmlElement)
            Select Case XML_GetNodeName(risposta).ToLower
              '------------------------------------------------------------------------------------------------
              '   risposta
              '------------------------------------------------------------------------------------------------
              Case "risposta"
                ' Typing the loop variable as XmlElement makes any non-element child, such as a
                ' comment, raise InvalidCastException. Unknown element names are ignored, and a
                ' later duplicate element overwrites the field set by an earlier one.
                For Each child As XmlElement In risposta.ChildNodes
                  Select Case XML_GetNodeName(child).ToLower
                    Case "esitocomunicazione"
                      EsitoResponse.Esito = child.InnerText
                    Case "dettaglioesitocomunicazione"
                      ' An empty detail, or one whose text is just its own element name in any
                      ' letter case, leaves EsitoDescrizione unset. For example, a detail reading
                      ' "DettaglioEsitoComunicazione" is skipped.
                      If child.InnerText = "" _
                      OrElse child.InnerText.ToLower = "dettaglioesitocomunicazione" Then
                        '-- continue :  -------------------
                      Else
                        EsitoResponse.EsitoDescrizione = child.InnerText
                      End If
                    ' Only rispostaAUA under informazioniAusiliarie is read. The three ids come
                    ' from its children and stay at their defaults when absent.
                    Case "informazioniausiliarie"
                      For Each node As XmlElement In child.ChildNodes
                        Select Case XML_GetNodeName(node).ToLower
                          '------------------------------------------------------------------------------------------------
                          '   rispostaaua
                          '------------------------------------------------------------------------------------------------
                          Case "rispostaaua"
                            For Each item As XmlElement In node.ChildNodes
                              Select Case XML_GetNodeName(item).ToLower
                                Case "idpratica"
                                  EsitoResponse.IdPratica = item.InnerText
                                Case "idintegrazione"
                                  EsitoResponse.IdIntegrazione = item.InnerText
                                Case "idrispostaintegrazione"
                                  EsitoResponse.IdRispostaIntegrazione = item.InnerText
                              End Select
                            Next
                        End Select
                      Next
                  End Select
                Next
                '------------------------------------------------------------------------------------------------
                '   eccezione
                '------------------------------------------------------------------------------------------------
              Case "eccezione"
                ' A fault reply reuses Esito and EsitoDescrizione for tipo and descrizione, so
                ' callers read both kinds of outcome from the same fields; EsitoNota is filled
                ' only on this path.
                For Each child As XmlElement In risposta.ChildNodes
                  Select Case XML_GetNodeName(child).ToLower
                    Case "tipo"
                      EsitoResponse.Esito = child.InnerText
                    Case "descrizione"
                      EsitoResponse.EsitoDescrizione = child.InnerText
                    Case "nota"
                      EsitoResponse.EsitoNota = child.InnerText
                  End Select
                Next
            End Select
          End If
        End If
      End If
    End If

    ' Returned even when nothing matched, in which case every field keeps the default of a new
    ' TipoRisposta.
    Return EsitoResponse
  End Function
  '--------------------------------------------------------------------------------------------
  '       GetResponseRegistrazione
  '--------------------------------------------------------------------------------------------
  Friend Shared Function GetResponseRegistrazione(Optional AddSuapEnte As Boolean = True) As String
    ' Holds the reply text; it stays "" when a multipart reply contains neither recognised
    ' envelope.
    Dim XmlResponse As String = ""

    '------------------------------------------ 
    '   crea il web request
    '------------------------------------------ 
    System.Net.ServicePointManager.Expect100Continue = False
    '------------------------------------------ 
    '   scrive header e footer della richiesta
    '------------------------------------------ 
    Dim _ContentId As String = "RichiestaComunicazioneEnte"
    ' The boundary is derived from the fixed content ID, so it is the same on every request. Its
    ' delimiter must not occur inside any part: the files go as base64 text, which has no "-".
    Dim _ContentBoundary As String = GetStringBase64(_ContentId)
    '------------------------------------------ 
    '   file name
    '------------------------------------------ 
    Dim _NameZip As String = gIstanza.CodicePratica & SuffissoSuapZip
    ' Names the SUAP-ENTE part. The ZIP name above must equal the cid: reference that
    ' GetRegistrazioneXml builds from the same constant.
    Dim _NameXml As String = gIstanza.CodicePratica & SuffissoSuapEnteXml
    '------------------------------------------ 
    '   crea il web request
    '------------------------------------------ 
    Dim request As WebRequest = MUTAService.GetWebRequest(gConfigurazione.ServiceEndPoint, "/t/servizi.rl/mutahub/ComunicazioneEnteWSService")
    '------------------------------------------ 
    '   imposta le proprietà del web request
    '------------------------------------------ 
    request.Method = "POST"
    ' Timeout is in milliseconds: 1000000 ms is about 16.7 minutes, and it applies to both
    ' GetRequestStream and GetResponse.
    request.Timeout = 1000000
    ' Uses the token type and value that GetToken stored in MUTAService, so this sender must run
    ' after a successful GetToken, as GetResponse arranges.
    request.Headers.Add("Authorization", MUTAService.AuthorizationTokenType + " " + MUTAService.AuthorizationToken)
    ' The header value is the base64 of a small JSON object: for a codice fiscale X it encodes
    ' {"codiceFiscale":"X"}. The value is concatenated into the JSON text as it stands.
    request.Headers.Add("Interop-param", GetStringBase64("{""codiceFiscale"":""" & gConfigurazione.CodiceFiscale & """}"))
    ' The start parameter names the Content-ID of the root part, which is the SOAP part written
    ' first below; type says that root is text/xml. Changing _ContentId changes both start and the
    ' boundary.
    request.ContentType = "multipart/related; type=""text/xml""; start=""<" & _ContentId & ">""; boundary=""" & _ContentBoundary & """"
    '------------------------------------------ 
    '   imposta il proxy
    '------------------------------------------ 
    Dim _HttpRequest As HttpWebRequest = CType(request, HttpWebRequest)
    ' The cast expects GetWebRequest to return an HTTP request; any other WebRequest type throws
    ' InvalidCastException here.
    Proxy.SetProxy(_HttpRequest)
    '------------------------------------------ 
    '   aggiunge allegati alla request
    '------------------------------------------ 
    Dim StrRequest As String = "", FileData As Byte() = Nothing
    ' All headers and the proxy are set before this point, because a request's headers can no
    ' longer change once its request stream has been obtained.
    Using _RequestStream As Stream = request.GetRequestStream()
      '------------------------------------------ 
      '   aggiunge xml richiesta
      '------------------------------------------ 
      StrRequest = "--" & _ContentBoundary & vbCrLf
      StrRequest += "Content-Type: text/xml; charset=UTF-8" & vbCrLf
      StrRequest += "Content-Transfer-Encoding: 8bit" & vbCrLf
      StrRequest += "Content-ID: <" & _ContentId & ">" & vbCrLf & vbCrLf
      ' GetRegistrazioneXml also writes the request body to a debug file as a side effect.
      StrRequest += GetRegistrazioneXml(AddSuapEnte) & vbCrLf
      ' UTF-8 here matches the charset declared in the part's Content-Type header.
      FileData = Text.Encoding.UTF8.GetBytes(StrRequest)
      _RequestStream.Write(FileData, 0, FileData.Length)
      '------------------------------------------ 
      '   aggiunge xml suap-ente
      '------------------------------------------ 
      If AddSuapEnte Then
        StrRequest = "--" & _ContentBoundary & vbCrLf
        StrRequest += "Content-Type: text/xml; charset=UTF-8" & vbCrLf
        StrRequest += "Content-Transfer-Encoding: 8bit" & vbCrLf
        StrRequest += "Content-ID: <" & _NameXml & ">" & vbCrLf
        StrRequest += "Content-Disposition: attachment; name=""" & _NameXml & """; filename=""" & _NameXml & """" & vbCrLf & vbCrLf
        StrRequest += GetSuapEnteXml() & vbCrLf
        FileData = Text.Encoding.UTF8.GetBytes(StrRequest)
        _RequestStream.Write(FileData, 0, FileData.Length)
      End If
      '------------------------------------------ 
      '   aggiunge allegato
      '------------------------------------------ 
      StrRequest = "--" & _ContentBoundary & vbCrLf
      StrRequest += "Content-Type: application/octet-stream" & vbCrLf
      StrRequest += "Content-Transfer-Encoding: base64" & vbCrLf
      ' The Content-ID carries the bare file name, which matches the cid:name reference in the
      ' SOAP body's AllegatoPratica.
      StrRequest += "Content-ID: <" & _NameZip & ">" & vbCrLf
      StrRequest += "Content-Disposition: attachment; name=""" & _NameZip & """; filename=""" & _NameZip & """" & vbCrLf & vbCrLf
      '------------------------------------------ 
      '   scrive file allegato
      '------------------------------------------ 
      FileData = Text.Encoding.UTF8.GetBytes(StrRequest)
      _RequestStream.Write(FileData, 0, FileData.Length)
      '------------------------------------------ 
      '   file data 
      '------------------------------------------ 
      FileData = Text.Encoding.ASCII.GetBytes(GetFileBase64(mUploadZip.NomeFileOriginale))
      _RequestStream.Write(FileData, 0, FileData.Length)
      '------------------------------------------ 
      '   aggiunge la fine del file allegato
      '------------------------------------------ 
      StrRequest = vbCrLf
      FileData = Text.Encoding.UTF8.GetBytes(StrRequest)
      _RequestStream.Write(FileData, 0, FileData.Length)
      '------------------------------------------ 
      '   'footer
      '------------------------------------------ 
      StrRequest = "--" & _ContentBoundary & "--"
      FileData = Text.Encoding.UTF8.GetBytes(StrRequest)
      _RequestStream.Write(FileData, 0, FileData.Length)
      '------------------------------------------ 
      '   chiude lo stream
      '------------------------------------------
      _RequestStream.Close()
    End Using
    Try
      ' A non-success HTTP status makes GetResponse throw a WebException, which the Catch below
      ' handles.
      Dim Response As WebResponse = request.GetResponse()
      ' A multipart reply wraps the envelope among other parts, so the raw bytes are searched for
      ' the envelope instead of being read whole as text.
      If Response.ContentType.ToLower().Contains("multipart") Then
        '------------------------------------------ 
        '   legge la response dallo stream
        '------------------------------------------

        Dim buffer As Byte()
        buffer = MUTAService.GetResponseBuffer(Response)

        ' The soap: prefix is tried first, and soapenv: only when it is absent. A reply using any
        ' other prefix leaves XmlResponse empty without raising an error.
        If GetIndexOf(buffer, "<soap:Envelope") > 0 Then
          Dim iStart As Integer = GetIndexOf(buffer, "<soap:Envelope")
          Dim iEnd As Integer = GetIndexOf(buffer, "</soap:Envelope>")
          If iStart > 0 AndAlso iEnd > iStart Then
            ' Taking GetIndexOf as the byte offset where the searched text starts, the slice runs
            ' from the opening tag through the end of the closing tag. With iStart 200 and iEnd
            ' 900 it takes 900 - 200 + 16 = 716 bytes. The lowercase literal is used only for its
            ' length, which equals that of the real closing tag.
            XmlResponse = System.Text.Encoding.UTF8.GetString(buffer, iStart, iEnd - iStart + "</soap:envelope>".Length)
          End If
        ElseIf GetIndexOf(buffer, "<soapenv:Envelope") > 0 Then
          Dim iStart As Integer = GetIndexOf(buffer, "<soapenv:Envelope")
          Dim iEnd As Integer = GetIndexOf(buffer, "</soapenv:Envelope>")
          If iStart > 0 AndAlso iEnd > iStart Then
            ' Same slice, using the 19-character soapenv closing tag, so iEnd 900 and iStart 200
            ' give 719 bytes.
            XmlResponse = System.Text.Encoding.UTF8.GetString(buffer, iStart, iEnd - iStart + "</soapenv:envelope>".Length)
          End If
        End If
      Else
        ' Any other content type is read whole as text by the StreamReader.
        Using _ResponseStream As Stream = Response.GetResponseStream()
          Using _StreamReader As New StreamReader(_ResponseStream)
            XmlResponse = _StreamReader.ReadToEnd()
          End Using
        End Using
      End If
      Response.Close()
    Catch ex As WebException
      ' An error reply that has a body, such as a SOAP fault sent with a failure status, is
      ' returned like a normal reply so GetResponseData can read its eccezione. Only a failure
      ' with no body text is rethrown.
      If ex.Response IsNot Nothing Then
        Using ResponseStream As Stream = ex.Response.GetResponseStream()
          Using StreamReader As New StreamReader(ResponseStream)
            XmlResponse = StreamReader.ReadToEnd()
          End Using
        End Using
      End If
      If XmlResponse = "" Then Throw ex
    End Try
    '------------------------------------------ 
    '   salva la response per debug
    '------------------------------------------
    MUTAService.DebugWriteFile(gIstanza.CodicePratica & "_registrazione_response.xml", XmlResponse)
    ' The text returned here is the input GetResponseData expects. Before returning, it is saved
    ' to a debug file named after the pratica.
    Return XmlResponse
  End Function
  '--------------------------------------------------------------------------------------------
  '       GetResponseIntegrazione
  '--------------------------------------------------------------------------------------------
  Friend Shared Function GetResponseIntegrazione(Optional AddSuapEnte As Boolean = False) As String
    ' Request framing, headers, timeout and reply handling match GetResponseRegistrazione. This
    ' sender differs in three ways: its body builder, writing one part per mAllegati entry instead
    ' of the ZIP, and its debug file name.
    Dim XmlResponse As String = ""
    '------------------------------------------ 
    '   crea il web request
    '------------------------------------------ 
    System.Net.ServicePointManager.Expect100Continue = False
    '------------------------------------------ 
    '   scrive header e footer della richiesta
    '------------------------------------------ 
    Dim _ContentId As String = "RichiestaComunicazioneEnte"
    Dim _ContentBoundary As String = GetStringBase64(_ContentId)
    '------------------------------------------ 
    '   file name
    '------------------------------------------ 
    Dim _NameXml As String = gIstanza.CodicePratica & SuffissoSuapEnteXml
    '------------------------------------------ 
    '   crea il web request
    '------------------------------------------ 
    Dim request As WebRequest = MUTAService.GetWebRequest(gConfigurazione.ServiceEndPoint, "/t/servizi.rl/mutahub/ComunicazioneEnteWSService")
    '------------------------------------------ 
    '   imposta le proprietà del web request
    '------------------------------------------ 
    request.Method = "POST"
    request.Timeout = 1000000
    request.Headers.Add("Authorization", MUTAService.AuthorizationTokenType + " " + MUTAService.AuthorizationToken)
    request.Headers.Add("Interop-param", GetStringBase64("{""codiceFiscale"":""" & gConfigurazione.CodiceFiscale & """}"))
    request.ContentType = "multipart/related; type=""text/xml""; start=""<" & _ContentId & ">""; boundary=""" & _ContentBoundary & """"
    '------------------------------------------ 
    '   imposta il proxy
    '------------------------------------------ 
    Dim _HttpRequest As HttpWebRequest = CType(request, HttpWebRequest)
    Proxy.SetProxy(_HttpRequest)
    '------------------------------------------ 
    '   aggiunge allegati alla request
    '------------------------------------------ 
    Dim StrRequest As String = "", FileData As Byte() = Nothing
    Using _RequestStream As Stream = request.GetRequestStream()
      '------------------------------------------ 
      '   aggiunge xml richiesta
      '------------------------------------------ 
      StrRequest = "--" & _ContentBoundary & vbCrLf
      StrRequest += "Content-Type: text/xml; charset=UTF-8" & vbCrLf
      StrRequest += "Content-Transfer-Encoding: 8bit" & vbCrLf
      StrRequest += "Content-ID: <" & _ContentId & ">" & vbCrLf & vbCrLf
      ' The same AddSuapEnte value goes to the builder and to the part-writing check below, so the
      ' Allegati entry and the SUAP-ENTE part are present or absent together.
      StrRequest += GetIntegrazioneXml(AddSuapEnte) & vbCrLf

      FileData = Text.Encoding.UTF8.GetBytes(StrRequest)
      _RequestStream.Write(FileData, 0, FileData.Length)

      '------------------------------------------ 
      '   aggiunge allegati
      '------------------------------------------ 
      If mAllegati IsNot Nothing AndAlso mAllegati.Count > 0 Then
        For I As Integer = 0 To mAllegati.Count - 1
          StrRequest = "--" & _ContentBoundary & vbCrLf
          StrRequest += "Content-Type: application/octet-stream" & vbCrLf
          StrRequest += "Content-Transfer-Encoding: base64" & vbCrLf
          ' The headers use NomeFileAllegato, the name the SOAP body refers to with cid:, while
          ' the bytes come from the file at NomeFileOriginale. Two entries with the same
          ' NomeFileAllegato would give two parts with the same Content-ID.
          StrRequest += "Content-ID: <" & mAllegati(I).NomeFileAllegato & ">" & vbCrLf
          StrRequest += "Content-Disposition: attachment; name=""" & mAllegati(I).NomeFileAllegato & """; filename=""" & mAllegati(I).NomeFileAllegato & """" & vbCrLf & vbCrLf
          '------------------------------------------ 
          '   scrive file allegato
          '------------------------------------------ 
          FileData = Text.Encoding.UTF8.GetBytes(StrRequest)
          _RequestStream.Write(FileData, 0, FileData.Length)
          '------------------------------------------ 
          '   file data 
          '------------------------------------------ 
          FileData = Text.Encoding.ASCII.GetBytes(GetFileBase64(mAllegati(I).NomeFileOriginale))
          _RequestStream.Write(FileData, 0, FileData.Length)
          '------------------------------------------ 
          '   aggiunge la fine del file allegato
          '------------------------------------------ 
          StrRequest = vbCrLf
          FileData = Text.Encoding.UTF8.GetBytes(StrRequest)
          _RequestStream.Write(FileData, 0, FileData.Length)
        Next
      End If
      '------------------------------------------ 
      '   aggiunge xml suap-ente
      '------------------------------------------ 
      If AddSuapEnte Then
        StrRequest = "--" & _ContentBoundary & vbCrLf
        StrRequest += "Content-Type: text/xml; charset=UTF-8" & vbCrLf
        StrRequest += "Content-Transfer-Encoding: 8bit" & vbCrLf
        StrRequest += "Content-ID: <" & _NameXml & ">" & vbCrLf
        StrRequest += "Content-Disposition: attachment; name=""" & _NameXml & """; filename=""" & _NameXml & """" & vbCrLf & vbCrLf
        StrRequest += GetSuapEnteXml() & vbCrLf
        FileData = Text.Encoding.UTF8.GetBytes(StrRequest)
        _RequestStream.Write(FileData, 0, FileData.Length)
      End If
      '------------------------------------------ 
      '   scrive la fine della request
      '------------------------------------------ 
      StrRequest = "--" & _ContentBoundary & "--"
      FileData = Text.Encoding.UTF8.GetBytes(StrRequest)
      _RequestStream.Write(FileData, 0, FileData.Length)
      '------------------------------------------ 
      '   chiude lo stream
      '------------------------------------------
      _RequestStream.Close()
    End Using
    Try
      Dim Response As WebResponse = request.GetResponse()
      If Response.ContentType.ToLower().Contains("multipart") Then
        '------------------------------------------ 
        '   legge la response dallo stream
        '------------------------------------------

        Dim buffer As Byte()
        buffer = MUTAService.GetResponseBuffer(Response)

        If GetIndexOf(buffer, "<soap:Envelope") > 0 Then
          Dim iStart As Integer = GetIndexOf(buffer, "<soap:Envelope")
          Dim iEnd As Integer = GetIndexOf(buffer, "</soap:Envelope>")
          If iStart > 0 AndAlso iEnd > iStart Then
            XmlResponse = System.Text.Encoding.UTF8.GetString(buffer, iStart, iEnd - iStart + "</soap:envelope>".Length)
          End If
        ElseIf GetIndexOf(buffer, "<soapenv:Envelope") > 0 Then
          Dim iStart As Integer = GetIndexOf(buffer, "<soapenv:Envelope")
          Dim iEnd As Integer = GetIndexOf(buffer, "</soapenv:Envelope>")
          If iStart > 0 AndAlso iEnd > iStart Then
            XmlResponse = System.Text.Encoding.UTF8.GetString(buffer, iStart, iEnd - iStart + "</soapenv:envelope>".Length)
          End If
        End If
      Else
        Using _ResponseStream As Stream = Response.GetResponseStream()
          Using _StreamReader As New StreamReader(_ResponseStream)
            XmlResponse = _StreamReader.ReadToEnd()
          End Using
        End Using
      End If
      Response.Close()
    Catch ex As WebException
      If ex.Response IsNot Nothing Then
        Using ResponseStream As Stream = ex.Response.GetResponseStream()
          Using StreamReader As New StreamReader(ResponseStream)
            XmlResponse = StreamReader.ReadToEnd()
          End Using
        End Using
      End If
      ' As in the registrazione sender, the WebException is rethrown only when its reply had no
      ' readable body.
      If XmlResponse = "" Then Throw ex
    End Try
    '------------------------------------------ 
    '   salva la response per debug
    '------------------------------------------
    MUTAService.DebugWriteFile(gIstanza.CodicePratica & "_integrazione_response.xml", XmlResponse)
    ' Saved to an integrazione-specific debug file before being returned.
    Return XmlResponse
  End Function
  '--------------------------------------------------------------------------------------------
  '       GetResponseChiusura
  '--------------------------------------------------------------------------------------------
  Friend Shared Function GetResponseChiusura(Optional AddSuapEnte As Boolean = False) As String
    ' Same framing and reply handling as the integrazione sender. Only the body builder, which
    ' adds the final state of the pratica, and the debug file name differ.
    Dim XmlResponse As String = ""
    '------------------------------------------ 
    '   crea il web request
    '------------------------------------------ 
    System.Net.ServicePointManager.Expect100Continue = False
    '------------------------------------------ 
    '   scrive header e footer della richiesta
    '------------------------------------------ 
    Dim _ContentId As String = "RichiestaComunicazioneEnte"
    Dim _ContentBoundary As String = GetStringBase64(_ContentId)
    '------------------------------------------ 
    '   file name
    '------------------------------------------ 
    Dim _NameXml As String = gIstanza.CodicePratica & SuffissoSuapEnteXml
    '------------------------------------------ 
    '   crea il web request
    '------------------------------------------ 
    Dim request As WebRequest = MUTAService.GetWebRequest(gConfigurazione.ServiceEndPoint, "/t/servizi.rl/mutahub/ComunicazioneEnteWSService")
    '------------------------------------------ 
    '   imposta le proprietà del web request
    '------------------------------------------ 
    request.Method = "POST"
    request.Timeout = 1000000
    request.Headers.Add("Authorization", MUTAService.AuthorizationTokenType + " " + MUTAService.AuthorizationToken)
    request.Headers.Add("Interop-param", GetStringBase64("{""codiceFiscale"":""" & gConfigurazione.CodiceFiscale & """}"))
    request.ContentType = "multipart/related; type=""text/xml""; start=""<" & _ContentId & ">""; boundary=""" & _ContentBoundary & """"
    '------------------------------------------ 
    '   imposta il proxy
    '------------------------------------------ 
    Dim _HttpRequest As HttpWebRequest = CType(request, HttpWebRequest)
    Proxy.SetProxy(_HttpRequest)
    '------------------------------------------ 
    '   aggiunge allegati alla request
    '------------------------------------------ 
    Dim StrRequest As String = "", FileData As Byte() = Nothing
    Using _RequestStream As Stream = request.GetRequestStream()
      '------------------------------------------ 
      '   aggiunge xml richiesta
      '------------------------------------------ 
      StrRequest = "--" & _ContentBoundary & vbCrLf
      StrRequest += "Content-Type: text/xml; charset=UTF-8" & vbCrLf
      StrRequest += "Content-Transfer-Encoding: 8bit" & vbCrLf
      StrRequest += "Content-ID: <" & _ContentId & ">" & vbCrLf & vbCrLf
      ' GetChiusuraXml runs before the attachment check below and walks mAllegati itself. A
      ' Nothing list therefore fails here, before the SOAP part is written to the stream.
      StrRequest += GetChiusuraXml(AddSuapEnte) & vbCrLf

      FileData = Text.Encoding.UTF8.GetBytes(StrRequest)
      _RequestStream.Write(FileData, 0, FileData.Length)

      '------------------------------------------ 
      '   aggiunge allegati
      '------------------------------------------ 
      If mAllegati IsNot Nothing AndAlso mAllegati.Count > 0 Then
        For I As Integer = 0 To mAllegati.Count - 1
          StrRequest = "--" & _ContentBoundary & vbCrLf
          StrRequest += "Content-Type: application/octet-stream" & vbCrLf
          StrRequest += "Content-Transfer-Encoding: base64" & vbCrLf
          StrRequest += "Content-ID: <" & mAllegati(I).NomeFileAllegato & ">" & vbCrLf
          StrRequest += "Content-Disposition: attachment; name=""" & mAllegati(I).NomeFileAllegato & """; filename=""" & mAllegati(I).NomeFileAllegato & """" & vbCrLf & vbCrLf
          '------------------------------------------ 
          '   scrive file allegato
          '------------------------------------------ 
          FileData = Text.Encoding.UTF8.GetBytes(StrRequest)
          _RequestStream.Write(FileData, 0, FileData.Length)
          '------------------------------------------ 
          '   file data 
          '------------------------------------------ 
          FileData = Text.Encoding.ASCII.GetBytes(GetFileBase64(mAllegati(I).NomeFileOriginale))
          _RequestStream.Write(FileData, 0, FileData.Length)
          '------------------------------------------ 
          '   aggiunge la fine del file allegato
          '------------------------------------------ 
          StrRequest = vbCrLf
          FileData = Text.Encoding.UTF8.GetBytes(StrRequest)
          _RequestStream.Write(FileData, 0, FileData.Length)
        Next
      End If
      '------------------------------------------ 
      '   aggiunge xml suap-ente
      '------------------------------------------ 
      If AddSuapEnte Then
        StrRequest = "--" & _ContentBoundary & vbCrLf
        StrRequest += "Content-Type: text/xml; charset=UTF-8" & vbCrLf
        StrRequest += "Content-Transfer-Encoding: 8bit" & vbCrLf
        StrRequest += "Content-ID: <" & _NameXml & ">" & vbCrLf
        StrRequest += "Content-Disposition: attachment; name=""" & _NameXml & """; filename=""" & _NameXml & """" & vbCrLf & vbCrLf
        StrRequest += GetSuapEnteXml() & vbCrLf
        FileData = Text.Encoding.UTF8.GetBytes(StrRequest)
        _RequestStream.Write(FileData, 0, FileData.Length)
      End If
      '------------------------------------------ 
      '   scrive la fine della request
      '------------------------------------------ 
      StrRequest = "--" & _ContentBoundary & "--"
      FileData = Text.Encoding.UTF8.GetBytes(StrRequest)
      _RequestStream.Write(FileData, 0, FileData.Length)
      '------------------------------------------ 
      '   chiude lo stream
      '------------------------------------------
      _RequestStream.Close()
    End Using
    Try
      Dim Response As WebResponse = request.GetResponse()
      If Response.ContentType.ToLower().Contains("multipart") Then
        '------------------------------------------ 
        '   legge la response dallo stream
        '------------------------------------------

        Dim buffer As Byte()
        buffer = MUTAService.GetResponseBuffer(Response)

        If GetIndexOf(buffer, "<soap:Envelope") > 0 Then
          Dim iStart As Integer = GetIndexOf(buffer, "<soap:Envelope")
          Dim iEnd As Integer = GetIndexOf(buffer, "</soap:Envelope>")
          If iStart > 0 AndAlso iEnd > iStart Then
            XmlResponse = System.Text.Encoding.UTF8.GetString(buffer, iStart, iEnd - iStart + "</soap:envelope>".Length)
          End If
        ElseIf GetIndexOf(buffer, "<soapenv:Envelope") > 0 Then
          Dim iStart As Integer = GetIndexOf(buffer, "<soapenv:Envelope")
          Dim iEnd As Integer = GetIndexOf(buffer, "</soapenv:Envelope>")
          If iStart > 0 AndAlso iEnd > iStart Then
            XmlResponse = System.Text.Encoding.UTF8.GetString(buffer, iStart, iEnd - iStart + "</soapenv:envelope>".Length)
          End If
        End If
      Else
        Using _ResponseStream As Stream = Response.GetResponseStream()
          Using _StreamReader As New StreamReader(_ResponseStream)
            XmlResponse = _StreamReader.ReadToEnd()
          End Using
        End Using
      End If
      Response.Close()
    Catch ex As WebException
      If ex.Response IsNot Nothing Then
        Using ResponseStream As Stream = ex.Response.GetResponseStream()
          Using StreamReader As New StreamReader(ResponseStream)
            XmlResponse = StreamReader.ReadToEnd()
          End Using
        End Using
      End If
      If XmlResponse = "" Then Throw ex
    End Try
    '------------------------------------------ 
    '   salva la response per debug
    '------------------------------------------
    MUTAService.DebugWriteFile(gIstanza.CodicePratica & "_chiusura_response.xml", XmlResponse)
    ' Saved to a chiusura-specific debug file before being returned.
    Return XmlResponse
  End Function
  '--------------------------------------------------------------------------------------------
  '       GetRegistrazioneXml
  '--------------------------------------------------------------------------------------------
  Private Shared Function GetRegistrazioneXml(ByVal AddSuapEnte As Boolean) As String
    ' The envelope is built by string concatenation, so values are escaped only where
    ' XML_EncodeText is called.
    Dim data As String = ""
    ' The ZIP name must equal the Content-ID that GetResponseRegistrazione gives the ZIP part,
    ' which it derives from the same constant.
    Dim _NameZip As String = gIstanza.CodicePratica & SuffissoSuapZip
    Dim _NameXml As String = gIstanza.CodicePratica & SuffissoSuapEnteXml

    data = data & "<soapenv:Envelope xmlns:soapenv=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:ns=""http://interop.servizirl.it/schema/comunicaente/1.0"" xmlns:ns1=""http://interop.servizirl.it/schema/pratica/1.0"">"
    data = data & "<soapenv:Header/>"
    data = data & "<soapenv:Body>"
    ' The body element declares its own n1, pratica and xsi prefixes, and every later element uses
    ' those.
    data = data & "<n1:RichiestaComunicazioneEnte xsi:schemaLocation=""http://interop.servizirl.it/schema/comunicaente/1.0 schema-comunicaente-types.xsd"" xmlns:n1=""http://interop.servizirl.it/schema/comunicaente/1.0"" xmlns:pratica=""http://interop.servizirl.it/schema/pratica/1.0"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"">"
    data = data & "   <n1:ComunicazioneEnte>"
    ' Sender values from gConfigurazione go in as they stand; only the recipient names below pass
    ' through XML_EncodeText.
    data += "      <n1:EnteMittente codice-amministrazione=""" & gConfigurazione.EnteMittente.CodiceAmministrazione & """ codice-aoo=""" & gConfigurazione.EnteMittente.CodiceAOO & """ pec=""" & gConfigurazione.EnteMittente.EmailPEC & """>" _
         & gConfigurazione.EnteMittente.Denominazione & "</n1:EnteMittente>"
    ' Writes one EnteDestinatario per entry in gIstanza.EntiDestinatari, in list order; an empty
    ' list writes none.
    For Each ente As ModDeclare.TipoSoggetto In gIstanza.EntiDestinatari
      data += "      <n1:EnteDestinatario codice-amministrazione=""" & ente.CodiceAmministrazione & """ codice-aoo=""" & ente.CodiceAOO & """>" _
            & XML_EncodeText(ente.RagioneSociale, False) & "</n1:EnteDestinatario>"
    Next
    data = data & "      <n1:TipoComunicazione>ENTE-ENTE</n1:TipoComunicazione>"
    data = data & "      <n1:TestoComunicazione>COMUNICAZIONE PRATICA " & gIstanza.CodicePratica & "</n1:TestoComunicazione>"
    ' Registrazione always declares the fixed "condivisione" cooperation type, whereas
    ' integrazione takes it from mTipoCooperazione.
    data = data & "      <n1:TipoCooperazione tipo-cooperazione=""condivisione"">COMUNICAZIONE PRATICA</n1:TipoCooperazione>"
    ' ProtocolloComunicazione and pratica:Protocollo carry the same four values;
    ' GetNumeroRegistrazione is called separately for each.
    data += "      <n1:ProtocolloComunicazione codice-amministrazione=""" & gConfigurazione.EnteMittente.CodiceAmministrazione _
           & """ codice-aoo=""" & gConfigurazione.EnteMittente.CodiceAOO _
           & """ data-registrazione=""" & GetDateAsISO8601(gIstanza.DataProtocollo) _
           & """ numero-registrazione=""" & MUTAService.GetNumeroRegistrazione(gIstanza.Protocollo) & """/>"
    data = data & "      <pratica:RiferimentoPratica>"
    data += "         <pratica:CodicePratica>" & gIstanza.CodicePratica & "</pratica:CodicePratica>"
    ' "apertura" marks this first request; the integrazione and chiusura builders send "altro" in
    ' the same attribute.
    data += "         <pratica:OggettoPratica tipo-procedimento=""AUA20"" tipo-intervento=""apertura"">" & XML_EncodeText(gIstanza.Oggetto, False) & "</pratica:OggettoPratica>"
    data += "         <pratica:EnteCompetente codice-amministrazione=""" & gConfigurazione.EnteMittente.CodiceAmministrazione _
                & """ codice-aoo=""" & gConfigurazione.EnteMittente.CodiceAOO _
                & """ pec=""" & gConfigurazione.EnteMittente.EmailPEC & """>" _
                & gConfigurazione.EnteMittente.Denominazione & "</pratica:EnteCompetente>"
    data += "         <pratica:Protocollo codice-amministrazione=""" & gConfigurazione.EnteMittente.CodiceAmministrazione _
           & """ codice-aoo=""" & gConfigurazione.EnteMittente.CodiceAOO _
           & """ data-registrazione=""" & GetDateAsISO8601(gIstanza.DataProtocollo) _
           & """ numero-registrazione=""" & MUTAService.GetNumeroRegistrazione(gIstanza.Protocollo) & """/>"
    data = data & "      </pratica:RiferimentoPratica>"
    data = data & "      <n1:Allegati>"
    ' Writes exactly one attachment entry, the whole-pratica ZIP. Its nome-file and cid: must
    ' match the Content-ID of the ZIP part.
    data += "         <pratica:AllegatoPratica xsi:type=""pratica:allegatoPraticaZipType"" mime=""application/zip"" firma-digitale=""false"" nome-file=""" & _NameZip & """ formato=""PRATICA_COMPLETA"" tipo=""ALTRO"">"
    data += vbTab & "           <pratica:embedded-file-ref>cid:" & _NameZip & "</pratica:embedded-file-ref>"
    data += "         </pratica:AllegatoPratica>"
    data = data & "      </n1:Allegati>"

    data += "      <n1:InformazioniAusiliarie>"
    ' RichiestaAUA and its children carry no prefix, and no default namespace is declared, so they
    ' are in no namespace.
    data += "         <RichiestaAUA>"
    data += "            <registro>"
    ' PRIMA_REGISTRAZIONE here pairs with the AGGIORNAMENTO_FINALE written by GetChiusuraXml.
    data += "               <registrazione>PRIMA_REGISTRAZIONE</registrazione>"
    data += "            </registro>"
    data += "         </RichiestaAUA>"
    data += "      </n1:InformazioniAusiliarie>"

    data += "   </n1:ComunicazioneEnte>"
    data += "</n1:RichiestaComunicazioneEnte>"
    data += "</soapenv:Body>"
    data += "</soapenv:Envelope>"

    ' The request is saved before being returned, so the debug file holds exactly the text that
    ' goes into the SOAP part.
    MUTAService.DebugWriteFile(gIstanza.CodicePratica & "_registrazione_request.xml", data)
    Return data
  End Function
  '--------------------------------------------------------------------------------------------
  '       GetIntegrazioneXml
  '--------------------------------------------------------------------------------------------
  Private Shared Function GetIntegrazioneXml(ByVal AddSuapEnte As Boolean) As String
    Dim data As String = ""
    Dim _NameXml As String = gIstanza.CodicePratica & SuffissoSuapEnteXml

    data += "<soapenv:Envelope xmlns:soapenv=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:ns=""http://interop.servizirl.it/schema/comunicaente/1.0"" xmlns:ns1=""http://interop.servizirl.it/schema/pratica/1.0"">"
    data += "<soapenv:Header/>"
    data += "<soapenv:Body>"
    data += "<n1:RichiestaComunicazioneEnte xsi:schemaLocation=""http://interop.servizirl.it/schema/comunicaente/1.0 schema-comunicaente-types.xsd"" xmlns:n1=""http://interop.servizirl.it/schema/comunicaente/1.0"" xmlns:pratica=""http://interop.servizirl.it/schema/pratica/1.0"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"">"
    data += "   <n1:ComunicazioneEnte>"
    data += "      <n1:EnteMittente codice-amministrazione=""" & gConfigurazione.EnteMittente.CodiceAmministrazione & """ codice-aoo=""" & gConfigurazione.EnteMittente.CodiceAOO & """ pec=""" & gConfigurazione.EnteMittente.EmailPEC & """>" _
      & gConfigurazione.EnteMittente.Denominazione & "</n1:EnteMittente>"
    For Each ente As ModDeclare.TipoSoggetto In gIstanza.EntiDestinatari
      data += "      <n1:EnteDestinatario codice-amministrazione=""" & ente.CodiceAmministrazione & """ codice-aoo=""" & ente.CodiceAOO & """>" _
            & XML_EncodeText(ente.RagioneSociale, False) & "</n1:EnteDestinatario>"
    Next
    data += "      <n1:TipoComunicazione>ENTE-ENTE</n1:TipoComunicazione>"
    data += "      <n1:TestoComunicazione>COMUNICAZIONE PRATICA " & gIstanza.CodicePratica & "</n1:TestoComunicazione>"
    ' Both the attribute and the text come from mTipoCooperazione: a value "abc" gives
    ' tipo-cooperazione="abc" and text "ABC". Left at "", both are empty.
    data += "      <n1:TipoCooperazione tipo-cooperazione=""" & mTipoCooperazione & """>" & mTipoCooperazione.ToUpper & "</n1:TipoCooperazione>"
    data += "      <n1:ProtocolloComunicazione codice-amministrazione=""" & gConfigurazione.EnteMittente.CodiceAmministrazione _
            & """ codice-aoo=""" & gConfigurazione.EnteMittente.CodiceAOO _
            & """ data-registrazione=""" & GetDateAsISO8601(gIstanza.DataProtocollo) _
            & """ numero-registrazione=""" & MUTAService.GetNumeroRegistrazione(gIstanza.Protocollo) & """/>"
    data += "      <pratica:RiferimentoPratica>"
    data += "         <pratica:CodicePratica>" & gIstanza.CodicePratica & "</pratica:CodicePratica>"
    data += "         <pratica:OggettoPratica tipo-procedimento=""AUA20"" tipo-intervento=""altro"">" & XML_EncodeText(gIstanza.Oggetto, False) & "</pratica:OggettoPratica>"
    data += "         <pratica:EnteCompetente codice-amministrazione=""" & gConfigurazione.EnteMittente.CodiceAmministrazione _
                & """ codice-aoo=""" & gConfigurazione.EnteMittente.CodiceAOO _
                & """ pec=""" & gConfigurazione.EnteMittente.EmailPEC & """>" _
                & gConfigurazione.EnteMittente.Denominazione & "</pratica:EnteCompetente>"
    data += "         <pratica:Protocollo codice-amministrazione=""" & gConfigurazione.EnteMittente.CodiceAmministrazione _
          & """ codice-aoo=""" & gConfigurazione.EnteMittente.CodiceAOO _
          & """ data-registrazione=""" & GetDateAsISO8601(gIstanza.DataProtocollo) _
          & """ numero-registrazione=""" & MUTAService.GetNumeroRegistrazione(gIstanza.Protocollo) & """/>"
    data += "      </pratica:RiferimentoPratica>"
    data += "      <n1:Allegati>"
    '-----------------------------------------
    '   allegati UPLOAD
    '-----------------------------------------
    If mAllegati IsNot Nothing AndAlso mAllegati.Count > 0 Then
      For i As Integer = 0 To mAllegati.Count - 1
        ' The lowercased extension of NomeFileAllegato picks the mime type and the firma-digitale
        ' flag, so "A.PDF" and "a.pdf" map alike.
        Select Case CoreFunctions.GetFileExt(mAllegati(i).NomeFileAllegato).ToLower()
          ' Only p7m files are flagged as digitally signed.
          Case "p7m"
            data += "         <pratica:AllegatoPratica xsi:type=""pratica:allegatoGenericoType"" mime=""application/pkcs7-mime"" firma-digitale=""true"" nome-file=""" & mAllegati(i).NomeFileAllegato & """ formato=""ALTRO"" tipo=""ALTRO"">"
          Case "pdf"
            data += "         <pratica:AllegatoPratica xsi:type=""pratica:allegatoGenericoType"" mime=""application/pdf"" firma-digitale=""false"" nome-file=""" & mAllegati(i).NomeFileAllegato & """ formato=""ALTRO"" tipo=""ALTRO"">"
          Case "xml"
            data += "         <pratica:AllegatoPratica xsi:type=""pratica:allegatoGenericoType"" mime=""application/xml"" firma-digitale=""false"" nome-file=""" & mAllegati(i).NomeFileAllegato & """ formato=""ALTRO"" tipo=""ALTRO"">"
          ' Any other extension, or none, is sent as application/octet-stream.
          Case Else
            data += "         <pratica:AllegatoPratica xsi:type=""pratica:allegatoGenericoType"" mime=""application/octet-stream"" firma-digitale=""false"" nome-file=""" & mAllegati(i).NomeFileAllegato & """ formato=""ALTRO"" tipo=""ALTRO"">"
        End Select
        ' The cid: value must equal the Content-ID the sender gives this entry's part, which it
        ' takes from the same NomeFileAllegato.
        data += "            <pratica:embedded-file-ref>cid:" & mAllegati(i).NomeFileAllegato & "</pratica:embedded-file-ref>"
        data += "         </pratica:AllegatoPratica>"
      Next
    End If
    If AddSuapEnte Then
      ' DOCUMENTO_XML marks the SUAP-ENTE document, as against the uploaded files, which are sent
      ' as ALTRO.
      data += "         <pratica:AllegatoPratica xsi:type=""pratica:allegatoGenericoType"" mime=""application/xml"" firma-digitale=""false"" nome-file=""" & _NameXml & """ formato=""DOCUMENTO_XML"" tipo=""ALTRO"">"
      data += vbTab & "           <pratica:embedded-file-ref>cid:" & _NameXml & "</pratica:embedded-file-ref>"
      data += "         </pratica:AllegatoPratica>"
    End If
    data += "      </n1:Allegati>"
    '-----------------------------------------
    '   inserisce informazioni ausiliarie 
    '-----------------------------------------
    If mTipoCooperazione = gTipoCooperazioneRichiestaIntegrazione Then
      data += "      <n1:InformazioniAusiliarie/>"
    ElseIf mTipoCooperazione = gTipoCooperazioneIntegrazioneDocumentale Then
      ' mCodiceSospensione is concatenated without XML_EncodeText.
      data += "      <n1:InformazioniAusiliarie><RichiestaAUA><idIntegrazione>" & mCodiceSospensione & "</idIntegrazione></RichiestaAUA></n1:InformazioniAusiliarie>"
    ElseIf mTipoCooperazione = gTipoCooperazioneAltro Then
      data += "      <n1:InformazioniAusiliarie/>"
    End If

    data += "   </n1:ComunicazioneEnte>"
    data += "</n1:RichiestaComunicazioneEnte>"
    data += "</soapenv:Body>"
    data += "</soapenv:Envelope>"

    ' Saved to a debug file, so it records exactly what is sent as the SOAP part.
    MUTAService.DebugWriteFile(gIstanza.CodicePratica & "_integrazione_request.xml", data)
    Return data
  End Function
  '--------------------------------------------------------------------------------------------
  '       GetChiusuraXml
  '--------------------------------------------------------------------------------------------
  Private Shared Function GetChiusuraXml(ByVal AddSuapEnte As Boolean) As String
    Dim data As String = ""
    Dim _NameXml As String = gIstanza.CodicePratica & SuffissoSuapEnteXml

    data += "<soapenv:Envelope xmlns:soapenv=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:ns=""http://interop.servizirl.it/schema/comunicaente/1.0"" xmlns:ns1=""http://interop.servizirl.it/schema/pratica/1.0"">"
    data += "<soapenv:Header/>"
    data += "<soapenv:Body>"
    data += "<n1:RichiestaComunicazioneEnte xsi:schemaLocation=""http://interop.servizirl.it/schema/comunicaente/1.0 schema-comunicaente-types.xsd"" xmlns:n1=""http://interop.servizirl.it/schema/comunicaente/1.0"" xmlns:pratica=""http://interop.servizirl.it/schema/pratica/1.0"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"">"
    data += "   <n1:ComunicazioneEnte>"
    data += "      <n1:EnteMittente codice-amministrazione=""" & gConfigurazione.EnteMittente.CodiceAmministrazione & """ codice-aoo=""" & gConfigurazione.EnteMittente.CodiceAOO & """ pec=""" & gConfigurazione.EnteMittente.EmailPEC & """>" _
      & gConfigurazione.EnteMittente.Denominazione & "</n1:EnteMittente>"
    For Each ente As ModDeclare.TipoSoggetto In gIstanza.EntiDestinatari
      data += "      <n1:EnteDestinatario codice-amministrazione=""" & ente.CodiceAmministrazione & """ codice-aoo=""" & ente.CodiceAOO & """>" _
            & XML_EncodeText(ente.RagioneSociale, False) & "</n1:EnteDestinatario>"
    Next
    data += "      <n1:TipoComunicazione>ENTE-ENTE</n1:TipoComunicazione>"
    data += "      <n1:TestoComunicazione>COMUNICAZIONE PRATICA " & gIstanza.CodicePratica & "</n1:TestoComunicazione>"
    ' Chiusura always uses the fixed rilascio-provvedimento cooperation type; mTipoCooperazione is
    ' not read here.
    data += "      <n1:TipoCooperazione tipo-cooperazione=""rilascio-provvedimento"">RILASCIO-PROVVEDIMENTO</n1:TipoCooperazione>"
    data += "      <n1:ProtocolloComunicazione codice-amministrazione=""" & gConfigurazione.EnteMittente.CodiceAmministrazione _
            & """ codice-aoo=""" & gConfigurazione.EnteMittente.CodiceAOO _
            & """ data-registrazione=""" & GetDateAsISO8601(gIstanza.DataProtocollo) _
            & """ numero-registrazione=""" & MUTAService.GetNumeroRegistrazione(gIstanza.Protocollo) & """/>"
    data += "      <pratica:RiferimentoPratica>"
    data += "         <pratica:CodicePratica>" & gIstanza.CodicePratica & "</pratica:CodicePratica>"
    data += "         <pratica:OggettoPratica tipo-procedimento=""AUA20"" tipo-intervento=""altro"">" & XML_EncodeText(gIstanza.Oggetto, False) & "</pratica:OggettoPratica>"
    data += "         <pratica:EnteCompetente codice-amministrazione=""" & gConfigurazione.EnteMittente.CodiceAmministrazione _
                & """ codice-aoo=""" & gConfigurazione.EnteMittente.CodiceAOO _
                & """ pec=""" & gConfigurazione.EnteMittente.EmailPEC & """>" _
                & gConfigurazione.EnteMittente.Denominazione & "</pratica:EnteCompetente>"
    data += "         <pratica:Protocollo codice-amministrazione=""" & gConfigurazione.EnteMittente.CodiceAmministrazione _
          & """ codice-aoo=""" & gConfigurazione.EnteMittente.CodiceAOO _
          & """ data-registrazione=""" & GetDateAsISO8601(gIstanza.DataProtocollo) _
          & """ numero-registrazione=""" & MUTAService.GetNumeroRegistrazione(gIstanza.Protocollo) & """/>"
    data += "      </pratica:RiferimentoPratica>"
    data += "      <n1:Allegati>"
    '-----------------------------------------
    '   allegati UPLOAD
    '-----------------------------------------
    For i As Integer = 0 To mAllegati.Count - 1
      ' Uses the same extension mapping as GetIntegrazioneXml, but this loop has no Nothing check,
      ' so mAllegati must be set. An empty list writes an empty Allegati block.
      Select Case CoreFunctions.GetFileExt(mAllegati(i).NomeFileAllegato).ToLower()
        Case "p7m"
          data += "         <pratica:AllegatoPratica xsi:type=""pratica:allegatoGenericoType"" mime=""application/pkcs7-mime"" firma-digitale=""true"" nome-file=""" & mAllegati(i).NomeFileAllegato & """ formato=""ALTRO"" tipo=""ALTRO"">"
        Case "pdf"
          data += "         <pratica:AllegatoPratica xsi:type=""pratica:allegatoGenericoType"" mime=""application/pdf"" firma-digitale=""false"" nome-file=""" & mAllegati(i).NomeFileAllegato & """ formato=""ALTRO"" tipo=""ALTRO"">"
        Case "xml"
          data += "         <pratica:AllegatoPratica xsi:type=""pratica:allegatoGenericoType"" mime=""application/xml"" firma-digitale=""false"" nome-file=""" & mAllegati(i).NomeFileAllegato & """ formato=""ALTRO"" tipo=""ALTRO"">"
        Case Else
          data += "         <pratica:AllegatoPratica xsi:type=""pratica:allegatoGenericoType"" mime=""application/octet-stream"" firma-digitale=""false"" nome-file=""" & mAllegati(i).NomeFileAllegato & """ formato=""ALTRO"" tipo=""ALTRO"">"
      End Select
      data += "            <pratica:embedded-file-ref>cid:" & mAllegati(i).NomeFileAllegato & "</pratica:embedded-file-ref>"
      data += "         </pratica:AllegatoPratica>"
    Next
    If AddSuapEnte Then
      data += "         <pratica:AllegatoPratica xsi:type=""pratica:allegatoGenericoType"" mime=""application/xml"" firma-digitale=""false"" nome-file=""" & _NameXml & """ formato=""DOCUMENTO_XML"" tipo=""ALTRO"">"
      data += vbTab & "           <pratica:embedded-file-ref>cid:" & _NameXml & "</pratica:embedded-file-ref>"
      data += "         </pratica:AllegatoPratica>"
    End If
    data += "      </n1:Allegati>"
    data += "      <n1:InformazioniAusiliarie>"
    data += "         <RichiestaAUA>"
    ' AGGIORNAMENTO_FINALE, together with the state taken from mStatoPratica, is the auxiliary
    ' data this closing request sends.
    data += "            <registrazione>AGGIORNAMENTO_FINALE</registrazione>"
    data += "            <statoPratica>" + mStatoPratica + "</statoPratica>"
    data += "         </RichiestaAUA>"
    data += "      </n1:InformazioniAusiliarie>"
    data += "   </n1:ComunicazioneEnte>"
    data += "</n1:RichiestaComunicazioneEnte>"
    data += "</soapenv:Body>"
    data += "</soapenv:Envelope>"

    ' Saved under a chiusura-specific debug name before being returned.
    MUTAService.DebugWriteFile(gIstanza.CodicePratica & "_chiusura_request.xml", data)
    Return data
  End Function
  '--------------------------------------------------------------------------------------------
  '       GetSuapEnteXml
  '--------------------------------------------------------------------------------------------
  Private Shared Function GetSuapEnteXml() As String
    ' Builds the SUAP-ENTE attachment. Recipient and company names, address and representative's
    ' name go through XML_EncodeText; codes and sender data are inserted as they stand.
    Dim data As String = ""
    ' Only the root element carries the se prefix. The inner elements are unprefixed and, with no
    ' default namespace declared, sit in no namespace.
    data = data & "<se:cooperazione-suap-ente xmlns:se=""http://www.impresainungiorno.gov.it/schema/suap/ente"" xmlns:pi=""http://www.impresainungiorno.gov.it/schema/base"" xmlns:ps=""http://www.impresainungiorno.gov.it/schema/suap/pratica"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xsi:schemaLocation=""http://www.impresainungiorno.gov.it/schema/suap/ente"">"
    ' A fixed schema info line, written the same way on every call.
    data = data & "   <info-schema data=""2012-05-24+02:00"" versione=""1.0.0""/>"
    data = data & "   <intestazione>"
    ' Carries IdentificativoSUAP, which the SOAP body never sends.
    data = data & "      <suap-competente codice-amministrazione=""" + gConfigurazione.EnteMittente.CodiceAmministrazione + """ codice-aoo=""" + gConfigurazione.EnteMittente.CodiceAOO + """ identificativo-suap=""" + gConfigurazione.EnteMittente.IdentificativoSUAP + """>" + gConfigurazione.EnteMittente.Denominazione + "</suap-competente>"

    For Each _ente As ModDeclare.TipoSoggetto In gIstanza.EntiDestinatari
      ' Unlike the recipients in the SOAP body, each ente-destinatario here also carries its PEC
      ' address.
      data = data & "      <ente-destinatario codice-amministrazione=""" + _ente.CodiceAmministrazione + """ pec=""" + _ente.EmailPEC + """ codice-aoo=""" + _ente.CodiceAOO + """>" + XML_EncodeText(_ente.RagioneSociale, False) + "</ente-destinatario>"
    Next

    data = data & "      <codice-pratica>" + gIstanza.CodicePratica + "</codice-pratica>"
    data = data & "      <impresa>"
    ' The legal form is always the fixed placeholder code XX.
    data = data & "         <forma-giuridica codice=""XX"">NON PRECISATA</forma-giuridica>"
    data = data & "         <ragione-sociale>" + XML_EncodeText(gIstanza.Richiedente.RagioneSociale, False) + "</ragione-sociale>"
    data = data & "         <indirizzo>"
    data = data & "            <stato codice=""" + gIstanza.Richiedente.Indirizzo.SiglaStato + """>" + XML_EncodeText(gIstanza.Richiedente.Indirizzo.Stato, False) + "</stato>"
    data = data & "            <provincia sigla=""" + gIstanza.Richiedente.Indirizzo.SiglaProvincia + """>" + XML_EncodeText(gIstanza.Richiedente.Indirizzo.Provincia, False) + "</provincia>"
    data = data & "            <comune codice-catastale=""" + gIstanza.Richiedente.Indirizzo.CodiceComune + """>" + XML_EncodeText(gIstanza.Richiedente.Indirizzo.Comune, False) + "</comune>"
    data = data & "            <denominazione-stradale>" + XML_EncodeText(gIstanza.Richiedente.Indirizzo.Indirizzo, False) + "</denominazione-stradale>"
    data = data & "            <numero-civico>" + XML_EncodeText(gIstanza.Richiedente.Indirizzo.Civico, False) + "</numero-civico>"
    data = data & "         </indirizzo>"
    data = data & "         <legale-rappresentante>"
    data = data & "            <cognome>" + XML_EncodeText(gIstanza.LegaleRappresentante.Cognome, False) + "</cognome>"
    data = data & "            <nome>" + XML_EncodeText(gIstanza.LegaleRappresentante.Nome, False) + "</nome>"
    data = data & "            <codice-fiscale>" + gIstanza.LegaleRappresentante.CodiceFiscale + "</codice-fiscale>"

    ' Rappresentanza is compared lowercased, so "Coerede" yields COE; any unlisted value,
    ' including "", falls to OPC. A Nothing value makes ToLower throw NullReferenceException.
    Select Case gIstanza.Rappresentanza.ToLower()
      Case "titolare"
        data = data & "            <carica codice=""TI"">TITOLARE</carica>"
      Case "legale rappresentante"
        data = data & "            <carica codice=""LER"">LEGALE RAPPRESENTANTE</carica>"
      ' Both the plain wording and the delegate wording map to CUF.
      Case "curatore fallimentare", "curatore fallimentare delegato"
        data = data & "            <carica codice=""CUF"">CURATORE FALLIMENTARE DELEGATO</carica>"
      ' Both wordings for an heir map to COE.
      Case "erede o avente causa", "coerede"
        data = data & "            <carica codice=""COE"">COEREDE</carica>"
      Case Else
        data = data & "            <carica codice=""OPC"">PERSONA OPERANTE PER CONTO DELLA SOCIETA'</carica>"
    End Select

    data = data & "         </legale-rappresentante>"
    data = data & "      </impresa>"
    data = data & "      <oggetto-pratica>" + XML_EncodeText(gIstanza.Oggetto, False) + "</oggetto-pratica>"
    ' protocollo-pratica-suap and protocollo below carry the same values as the protocol elements
    ' in the SOAP body.
    data = data & "      <protocollo-pratica-suap codice-amministrazione=""" + gConfigurazione.EnteMittente.CodiceAmministrazione + """ codice-aoo=""" + gConfigurazione.EnteMittente.CodiceAOO + """ data-registrazione=""" + GetDateAsISO8601(gIstanza.DataProtocollo) + """ numero-registrazione=""" + MUTAService.GetNumeroRegistrazione(gIstanza.Protocollo) + """/>"
    data = data & "      <oggetto-comunicazione>COMUNICAZIONE PRATICA " & gIstanza.CodicePratica & "</oggetto-comunicazione>"
    data = data & "      <protocollo codice-amministrazione=""" + gConfigurazione.EnteMittente.CodiceAmministrazione + """ codice-aoo=""" + gConfigurazione.EnteMittente.CodiceAOO + """ data-registrazione=""" + GetDateAsISO8601(gIstanza.DataProtocollo) + """ numero-registrazione=""" + MUTAService.GetNumeroRegistrazione(gIstanza.Protocollo) + """/>"
    data = data & "   </intestazione>"
    data = data & "</se:cooperazione-suap-ente>"

    ' Saved to a debug file on every build, which happens only when a sender is called with
    ' AddSuapEnte True.
    MUTAService.DebugWriteFile(gIstanza.CodicePratica & "_suap-ente_request.xml", data)
    Return data
  End Function


End Class
