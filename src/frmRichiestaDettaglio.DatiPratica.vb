' Validates and prepares the attachment lists for registration, integration and closure
' submissions, checks an XML layout file, fills the form from the current case, and stores
' identifiers returned by a remote response. Each Verifica method rebuilds the shared mAllegati
' list from a grid and returns True only when no validation message was collected. Registration
' also fills the module-level mTracciatoXml, mDistintaProcedimento, mRiepilogoSUE and
' mRiepilogoPraticaSuap entries and writes the summary XML. SalvaDatiIstanza runs after a response
' arrives: it updates gIstanza and the text boxes and writes each changed value through
' SalvaDatiParametro in one transaction. ImpostaTipoComunicazione and ImpostaStatoPratica refill
' the same combo box that the checks and the save step later read.
Imports System.IO
Imports System.Xml
Imports Brividor.Solo1.Core

Partial Public Class frmRichiestaDettaglio
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Regenerates the practice code on every call from the upper-cased tax code (or the VAT number
    ''' when the tax code is empty), the current date and the time to the minute, as in
    ''' "ABC-ddMMyyyy-HHmm". Two calls within the same minute give the same code.
    ''' </summary>
    Private Function VerificaDatiRegistrazione2() As Boolean
        Dim vExitStatus As Boolean = False
        Dim vErrors As String
        Dim vClienteFolder As String
        Dim vFileName As String

        Try
            GridAllegatiRegistrazione.UpdateData()

            ' The four entries and the list are reset on every call, so nothing from an earlier
            ' attempt survives, even when validation fails below.
            mTracciatoXml = Nothing
            mDistintaProcedimento = Nothing
            mRiepilogoPraticaSuap = Nothing
            mRiepilogoSUE = Nothing
            mAllegati = New List(Of TipoAllegato)
            If gIstanza.Richiedente.CodiceFiscale <> "" Then
                gIstanza.CodicePratica = gIstanza.Richiedente.CodiceFiscale.ToUpper & "-" & Format(Date.Now, "ddMMyyyy") & "-" & Format(Date.Now, "HHmm")
            Else
                gIstanza.CodicePratica = gIstanza.Richiedente.PartitaIva.ToUpper & "-" & Format(Date.Now, "ddMMyyyy") & "-" & Format(Date.Now, "HHmm")
            End If
            ' Messages for missing files are collected one per line and shown together further
            ' down, rather than stopping at the first problem.
            vErrors = ""
            If txtTracciatoXml.Text = "" Then
                If vErrors <> "" Then
                    vErrors &= vbNewLine
                End If
                vErrors &= " - Il file con il tracciato xml della paratica non è definito"
            Else
                mTracciatoXml.Descrizione = "Tracciato xml"
                mTracciatoXml.NomeFileOriginale = txtTracciatoXml.Tag
                ' The XML layout is always named "<code>.001.MDA.XML". The procedure list below
                ' uses the same ".001.MDA" part and keeps its own extension upper-cased, so
                ' "distinta.pdf" becomes "<code>.001.MDA.PDF". Grid attachments therefore start
                ' numbering at 002.
                mTracciatoXml.NomeFileAllegato = String.Format("{0}.001.MDA.XML", gIstanza.CodicePratica)
            End If
            If txtDistintaProcedimento.Text = "" Then
                If vErrors <> "" Then
                    vErrors &= vbNewLine
                End If
                vErrors &= " - Il file con la distinta procedimento della pratica non è definito"
            Else
                mDistintaProcedimento.Descrizione = "Distinta procedimento"
                mDistintaProcedimento.NomeFileOriginale = txtDistintaProcedimento.Tag
                mDistintaProcedimento.NomeFileAllegato = String.Format("{0}.001.MDA.{1}", gIstanza.CodicePratica, GetFileExtension(mDistintaProcedimento.NomeFileOriginale).ToUpper)
            End If
            ' The SUE summary is optional, so an empty box adds no error.
            If txtRiepilogoSUE.Text <> "" Then
                mRiepilogoSUE.Descrizione = "Riepilogo SUE"
                mRiepilogoSUE.NomeFileOriginale = txtRiepilogoSUE.Tag
                mRiepilogoSUE.NomeFileAllegato = String.Format("{0}.{1}", gIstanza.CodicePratica, GetFileExtension(mRiepilogoSUE.NomeFileOriginale).ToUpper)
            End If
            If GridAllegatiRegistrazione.RowCount > 0 Then
                For i As Integer = 0 To GridAllegatiRegistrazione.RowCount - 1
                    Dim vFileNameAllegato As String = GridAllegatiRegistrazione.GetRow(i).Cells(0).Value
                    Dim vDescrizioneAllegato As String = GridAllegatiRegistrazione.GetRow(i).Cells(2).Value
                    Dim vAllegato As TipoAllegato
                    vAllegato = New TipoAllegato
                    ' An empty grid description falls back to the name that GetFileName derives
                    ' from the path.
                    vAllegato.Descrizione = IIf(vDescrizioneAllegato = "", CoreFunctions.GetFileName(vFileNameAllegato, False), vDescrizioneAllegato)
                    vAllegato.NomeFileOriginale = vFileNameAllegato
                    ' Rows are numbered from 002 with three digits: row 0 gives ".002" and row 9
                    ' gives ".011". For example, "foto.jpg" in row 0 becomes "<code>.002.JPG".
                    vAllegato.NomeFileAllegato = String.Format("{0}.{1:000}.{2}", gIstanza.CodicePratica, i + 2, GetFileExtension(vAllegato.NomeFileOriginale).ToUpper)
                    mAllegati.Add(vAllegato)
                Next
            End If
            ' The attachment list is already built when errors are reported, but the caller still
            ' receives False.
            If vErrors <> "" Then
                MessageBox.Show("I seguenti dati sono mancanti o errati:" & vbNewLine & vErrors, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Function
            End If
            ' The summary goes into an "Invio MUTA" subfolder of the instance area, which is
            ' created on demand.
            vClienteFolder = My.Computer.FileSystem.CombinePath(gIstanza.AreaIstanza, "Invio MUTA")
            If Not My.Computer.FileSystem.DirectoryExists(vClienteFolder) Then
                My.Computer.FileSystem.CreateDirectory(vClienteFolder)
            End If
            vFileName = IO.Path.Combine(vClienteFolder, String.Format("{0}.SUAP.XML", gIstanza.CodicePratica))
            ' A summary left over from an earlier run with the same code is deleted before it is
            ' written again.
            If CoreFunctions.FileExists(vFileName) Then
                CoreFunctions.FileDelete(vFileName)
            End If
            mRiepilogoPraticaSuap.Descrizione = "Riepilogo pratica suap"
            mRiepilogoPraticaSuap.NomeFileOriginale = vFileName
            mRiepilogoPraticaSuap.NomeFileAllegato = String.Format("{0}.SUAP.XML", gIstanza.CodicePratica)
            ' Called last, once the practice code and every entry above have been set.
            WriteRiepilogoPraticaSuap()
            vExitStatus = True

        Catch ex As Exception
            ' Any exception is shown to the user and the function returns False.
            CoreFunctions.MostraErrore(ex, New StackTrace(True), "", MsgBoxStyle.Exclamation, "")
        End Try

        Return vExitStatus
    End Function

    ''' <summary>
    ''' Checks an integration submission. Attachment names come from GetNomeAllegato instead of
    ''' sequence numbers. Attachments are required only when the "altro" type is selected in the
    ''' combo box.
    ''' </summary>
    Private Function VerificaDatiIntegrazione() As Boolean
        Dim vExitStatus As Boolean = False
        Dim vErrors As String
        Dim vMessage As String

        Try
            GridAllegatiIntegrazione.UpdateData()
            mAllegati = New List(Of TipoAllegato)
            vErrors = ""
            ' An empty practice code does not block the check: answering Yes continues, and any
            ' other answer returns False.
            If gIstanza.CodicePratica = "" Then
                vMessage = "- Il codice della pratica non è definito"
                If MessageBox.Show(vMessage, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
                    Exit Function
                End If
            End If
            ' Only for the "altro" type is an empty grid an error; the other types may be sent
            ' without attachments.
            If CStr(CoreFunctions.ComboSelectedItemValue(cboTipoCooperazione)) = gTipoCooperazioneAltro Then
                If GridAllegatiIntegrazione.RowCount = 0 Then
                    If vErrors <> "" Then
                        vErrors &= vbNewLine
                    End If
                    vErrors &= " - Nessun allegato definito"
                End If
            End If
            If GridAllegatiIntegrazione.RowCount > 0 Then
                For i As Integer = 0 To GridAllegatiIntegrazione.RowCount - 1
                    Dim vFileNameAllegato As String = GridAllegatiIntegrazione.GetRow(i).Cells(0).Value
                    Dim vDescrizioneAllegato As String = GridAllegatiIntegrazione.GetRow(i).Cells(2).Value
                    Dim vAllegato As TipoAllegato
                    vAllegato = New TipoAllegato
                    vAllegato.Descrizione = IIf(vDescrizioneAllegato = "", CoreFunctions.GetFileName(vFileNameAllegato, False), vDescrizioneAllegato)
                    vAllegato.NomeFileOriginale = vFileNameAllegato
                    vAllegato.NomeFileAllegato = GetNomeAllegato(vFileNameAllegato)
                    mAllegati.Add(vAllegato)
                Next
            End If
            If vErrors <> "" Then
                MessageBox.Show("I seguenti dati sono mancanti o errati:" & vbNewLine & vErrors, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Function
            End If
            vExitStatus = True

        Catch ex As Exception
            CoreFunctions.MostraErrore(ex, New StackTrace(True), "", MsgBoxStyle.Exclamation, "")
        End Try

        Return vExitStatus
    End Function

    ''' <summary>
    ''' Checks a closure submission. It reads the same grid as the integration check, but at least
    ''' one row is always required, and at least one row must have a p7m extension.
    ''' </summary>
    Private Function VerificaDatiChiusura() As Boolean
        Dim vExitStatus As Boolean = False
        Dim vErrors As String
        Dim vMessage As String

        Try
            GridAllegatiIntegrazione.UpdateData()
            mAllegati = New List(Of TipoAllegato)
            vErrors = ""
            If gIstanza.CodicePratica = "" Then
                vMessage = "- Il codice della pratica non è definito"
                If MessageBox.Show(vMessage, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
                    Exit Function
                End If
            End If
            If GridAllegatiIntegrazione.RowCount = 0 Then
                If vErrors <> "" Then
                    vErrors &= vbNewLine
                End If
                vErrors &= " - Nessun allegato definito"
            Else
                Dim oFileP7m As Boolean = False
                For i As Integer = 0 To GridAllegatiIntegrazione.RowCount - 1
                    ' The extension is compared in lower case, so "P7M" and "p7m" both count.
                    If CoreFunctions.GetFileExt(GridAllegatiIntegrazione.GetRow(i).Cells(0).Value).ToLower = "p7m" Then
                        oFileP7m = True
                    End If
                Next
                If Not oFileP7m Then
                    If vErrors <> "" Then
                        vErrors &= vbNewLine
                    End If
                    vErrors &= " - Deve essere allegato almeno un file 'P7M'"
                End If
            End If
            If GridAllegatiIntegrazione.RowCount > 0 Then
                For i As Integer = 0 To GridAllegatiIntegrazione.RowCount - 1
                    Dim vFileNameAllegato As String = GridAllegatiIntegrazione.GetRow(i).Cells(0).Value
                    Dim vDescrizioneAllegato As String = GridAllegatiIntegrazione.GetRow(i).Cells(2).Value
                    Dim vAllegato As TipoAllegato
                    vAllegato = New TipoAllegato
                    vAllegato.Descrizione = IIf(vDescrizioneAllegato = "", CoreFunctions.GetFileName(vFileNameAllegato, False), vDescrizioneAllegato)
                    vAllegato.NomeFileOriginale = vFileNameAllegato
                    vAllegato.NomeFileAllegato = GetNomeAllegato(vFileNameAllegato)
                    mAllegati.Add(vAllegato)
                Next
            End If
            If vErrors <> "" Then
                MessageBox.Show("I seguenti dati sono mancanti o errati:" & vbNewLine & vErrors, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Function
            End If
            vExitStatus = True

        Catch ex As Exception
            CoreFunctions.MostraErrore(ex, New StackTrace(True), "", MsgBoxStyle.Exclamation, "")
        End Try

        Return vExitStatus
    End Function

    ''' <summary>
    ''' Returns True only when the file loads as XML and its root element name, compared in lower
    ''' case, is "praticaaua". Any load or parse exception is swallowed and counts as invalid. The
    ''' warning is shown only when MostraErrore is True.
    ''' </summary>
    Private Function VerificaTracciatoXml(ByVal FileName As String, ByVal MostraErrore As Boolean) As Boolean
        Dim vExitStatus As Boolean = False
        Dim vXmlDoc As XmlDocument

        Try
            vXmlDoc = New XmlDocument
            ' With no resolver, Load does not fetch external resources such as DTDs that the file
            ' refers to.
            vXmlDoc.XmlResolver = Nothing
            vXmlDoc.Load(FileName)
            If vXmlDoc.DocumentElement.Name.ToLower = "praticaaua" Then
                vExitStatus = True
            End If

        Catch ex As Exception

        End Try

        If Not vExitStatus Then
            If MostraErrore Then
                MessageBox.Show(String.Format("Il file {0} non contiene un tracciato xml valido.", CoreFunctions.GetFileName(FileName, False)), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If

        Return vExitStatus
    End Function

    ''' <summary>
    ''' Copies the current case from gIstanza into the text boxes. Rows are appended to the
    ''' recipient grid without clearing it, so a second call duplicates them.
    ''' </summary>
    Private Sub CaricaDatiPratica()
        txtCodiceIstanza.Text = gIstanza.CodiceIstanza
        txtOggetto.Text = gIstanza.Oggetto
        txtNumeroProtocollo.Text = gIstanza.Protocollo
        txtDataProtocollo.Text = DateToShortDateString(gIstanza.DataProtocollo)
        txtCodicePratica.Text = gIstanza.CodicePratica
        txtCodiceMUTA.Text = gIstanza.CodiceMUTA
        txtCodiceIntegrazione.Text = gIstanza.CodiceIntegrazione

        ' Company fields are filled only for a stored applicant (OidSoggetto > 0) whose
        ' PersonaFisica is nonzero.
        If gIstanza.Richiedente.OidSoggetto > 0 Then
            If gIstanza.Richiedente.PersonaFisica <> 0 Then
                txtImpresaDenominazione.Text = gIstanza.Richiedente.RagioneSociale
                txtImpresaCodiceFiscale.Text = gIstanza.Richiedente.CodiceFiscale
                txtImpresaPartitaIVA.Text = gIstanza.Richiedente.PartitaIva
                txtImpresaIndirizzo.Text = gIstanza.Richiedente.Indirizzo.ArchiviaConNome
            End If
        End If

        ' Representative fields are filled only for a stored subject whose PersonaFisica is zero.
        If gIstanza.LegaleRappresentante.OidSoggetto > 0 Then
            If gIstanza.LegaleRappresentante.PersonaFisica = 0 Then
                txtLegaleCognome.Text = gIstanza.LegaleRappresentante.Cognome
                txtLegaleNome.Text = gIstanza.LegaleRappresentante.Nome
                txtLegaleCodiceFiscale.Text = gIstanza.LegaleRappresentante.CodiceFiscale
            End If
        End If

        For i As Integer = 0 To gIstanza.EntiDestinatari.Count - 1
            Dim vEnte As TipoSoggetto = gIstanza.EntiDestinatari.Item(i)
            GridEntiDestinatari.AddItem(New Object() {vEnte.RagioneSociale, vEnte.CodiceAOO, vEnte.CodiceAmministrazione, vEnte.EmailPEC})
        Next i
    End Sub

    ''' <summary>
    ''' Applies a remote response to the case. Every parameter write shares one connection and one
    ''' transaction, so they are committed or rolled back together.
    ''' </summary>
    Private Function SalvaDatiIstanza(ByVal oResponseData As TipoRisposta) As Boolean
        Dim vExitStatus As Boolean
        Dim oConnection As CoreConnection = Nothing

        vExitStatus = False
        Try
            oConnection = New CoreConnection(Configurazione.ConnectionString, Configurazione.TipoDatabase)
            ' If the connection does not open, Exit Try jumps to Finally and the function returns
            ' False without showing a message.
            If Not oConnection.OpenConnection(True, False) Then
                Exit Try
            End If
            oConnection.BeginTransaction()
            ' Identifiers are updated only for "COMUNICAZIONE_RICEVUTA". Any other non-empty
            ' outcome is still logged further down.
            If oResponseData.Esito = "COMUNICAZIONE_RICEVUTA" Then
                ' VerificaDatiRegistrazione2 may have regenerated the code since the form was
                ' loaded. The parameter is written only when the box and gIstanza differ.
                If txtCodicePratica.Text <> gIstanza.CodicePratica Then
                    txtCodicePratica.Text = gIstanza.CodicePratica
                    SalvaDatiParametro(oConnection, gIstanza.OidCodicePratica, gIstanza.CodicePratica)
                End If

                If oResponseData.IdPratica <> "" Then
                    If oResponseData.IdPratica <> gIstanza.CodiceMUTA Then
                        gIstanza.CodiceMUTA = oResponseData.IdPratica
                        txtCodiceMUTA.Text = gIstanza.CodiceMUTA
                        SalvaDatiParametro(oConnection, gIstanza.OidCodiceMUTA, gIstanza.CodiceMUTA)
                    End If
                End If

                Dim vTipoComunicazione As String = CoreFunctions.ComboSelectedItemValue(cboTipoCooperazione)
                ' An integration id is kept only for the "richiesta integrazione" and "altro"
                ' types. It is appended to a comma-separated list: "INT1" followed by "INT2" gives
                ' "INT1, INT2".
                If oResponseData.IdIntegrazione <> "" Then
                    If vTipoComunicazione = gTipoCooperazioneRichiestaIntegrazione OrElse vTipoComunicazione = gTipoCooperazioneAltro Then
                        If vTipoComunicazione = gTipoCooperazioneAltro Then
                            ' For "altro", every "INT" in the id becomes "DOC", so "INT5" is
                            ' stored as "DOC5". GetUltimoCodiceIntegrazione then skips it.
                            oResponseData.IdIntegrazione = oResponseData.IdIntegrazione.Replace("INT", "DOC")
                        End If
                        If gIstanza.CodiceIntegrazione <> "" Then
                            gIstanza.CodiceIntegrazione = gIstanza.CodiceIntegrazione & ", "
                        End If
                        gIstanza.CodiceIntegrazione = gIstanza.CodiceIntegrazione & oResponseData.IdIntegrazione
                        txtCodiceIntegrazione.Text = gIstanza.CodiceIntegrazione
                        SalvaDatiParametro(oConnection, gIstanza.OidCodiceIntegrazione, gIstanza.CodiceIntegrazione)
                    End If
                End If
                ' A response id is kept only for the "integrazione documentale" and "altro" types.
                ' It is appended to the same list as the integration ids.
                If oResponseData.IdRispostaIntegrazione <> "" Then
                    If vTipoComunicazione = gTipoCooperazioneIntegrazioneDocumentale OrElse vTipoComunicazione = gTipoCooperazioneAltro Then
                        If vTipoComunicazione = gTipoCooperazioneAltro Then
                            ' For "altro", "RINT3" becomes "DOC3".
                            oResponseData.IdRispostaIntegrazione = oResponseData.IdRispostaIntegrazione.Replace("RINT", "DOC")
                        End If
                        If gIstanza.CodiceIntegrazione <> "" Then
                            gIstanza.CodiceIntegrazione = gIstanza.CodiceIntegrazione & ", "
                        End If
                        gIstanza.CodiceIntegrazione = gIstanza.CodiceIntegrazione & oResponseData.IdRispostaIntegrazione
                        txtCodiceIntegrazione.Text = gIstanza.CodiceIntegrazione
                        SalvaDatiParametro(oConnection, gIstanza.OidCodiceIntegrazione, gIstanza.CodiceIntegrazione)
                    End If
                End If
            End If
            ' Each log entry holds the current time, the request type, the outcome and its
            ' description, separated by "|". Entries are joined with "~", and nothing is logged
            ' when OidInteroperabilita is not positive.
            If oResponseData.Esito <> "" Then
                If gIstanza.OidInteroperabilita > 0 Then
                    'Salva lo stato nel parametro Interoperabilita dell'istanza
                    If gIstanza.Interoperabilita <> "" Then
                        gIstanza.Interoperabilita &= "~"
                    End If
                    gIstanza.Interoperabilita &= String.Format("{0}|{1}|{2}|{3}", Now.ToString, GetTipoRichiesta, oResponseData.Esito, oResponseData.EsitoDescrizione)
                    SalvaDatiParametro(oConnection, gIstanza.OidInteroperabilita, gIstanza.Interoperabilita)
                End If
            End If

            ' The commit happens only after all writes. Changes already made to gIstanza and to
            ' the text boxes stay in memory even when the catch block rolls the transaction back.
            oConnection.CommitTransaction()
            vExitStatus = True

        Catch ex As Exception
            CoreFunctions.MostraErrore(ex, New StackTrace(True), "", MsgBoxStyle.Exclamation, "")
            If oConnection IsNot Nothing Then
                If oConnection.Transaction Then
                    oConnection.RollbackTransaction()
                End If
            End If
        Finally
            If oConnection IsNot Nothing Then
                ' The connection is closed on every path, including a failed open and an
                ' exception.
                oConnection.CloseConnection()
                oConnection = Nothing
            End If
        End Try
        Return vExitStatus
    End Function

    ''' <summary>
    ''' Updates the stored value of one instance parameter on the caller's connection, inside any
    ''' transaction the caller has opened. When no row matches OidParametro, nothing is written and
    ''' no error is raised. A reference date is converted and stored only when one is passed.
    ''' </summary>
    Private Sub SalvaDatiParametro(ByVal oConnection As CoreConnection, ByVal OidParametro As Integer, ByVal ValoreParametro As String, Optional ByVal DataRiferimento As String = "")
        Dim vDataSet As DataSet = Nothing
        Dim vDataRow As DataRow = Nothing
        Dim vSql As String

        vSql = "SELECT * FROM ist_parametro WHERE oidist_parametro=" & OidParametro
        vDataSet = oConnection.FillDataSet(vSql)
        If vDataSet.Tables(0).Rows.Count > 0 Then
            vDataRow = vDataSet.Tables(0).Rows(0)
            vDataRow.BeginEdit()
            vDataRow("valoreparametro") = ValoreParametro
            If DataRiferimento <> "" Then
                vDataRow("datariferimento") = CoreFunctions.DateStringToLong(DataRiferimento)
            End If
            vDataRow.EndEdit()
            oConnection.UpdateDataSet(vDataSet)
        End If
        vDataRow = Nothing
        vDataSet = Nothing
        ' Called even when no row was found.
        oConnection.CloseDataSet()
    End Sub

    ''' <summary>
    ''' Walks the comma-separated list from the end and returns the last entry that starts with
    ''' "INT" or "RINT", ignoring case and trimmed, with its original casing. For example, "INT1,
    ''' RINT1, DOC2" gives "RINT1". It returns an empty string when no entry matches.
    ''' </summary>
    Private Function GetUltimoCodiceIntegrazione() As String
        Dim vUltimoCodice As String = ""

        If gIstanza.CodiceIntegrazione <> "" Then
            Dim vCodici As String() = gIstanza.CodiceIntegrazione.Split(","c)
            For i As Integer = vCodici.Count - 1 To 0 Step -1
                If vCodici(i).Trim.ToUpper.StartsWith("INT") Or vCodici(i).Trim.ToUpper.StartsWith("RINT") Then
                    vUltimoCodice = vCodici(i).Trim
                    Exit For
                End If
            Next
        End If

        Return vUltimoCodice
    End Function

    Private Sub ImpostaTipoComunicazione()
        Dim vUltimoCodiceIntegrazione As String = GetUltimoCodiceIntegrazione()

        labTipoCooperazione.Text = "Tipo comunicazione:"
        cboTipoCooperazione.Items.Clear()
        ' With no earlier code, or when the last one is a response, the next step offered is a new
        ' request. When the last code is a pending request, the form offers to send the
        ' integrations received. "Altro" is always the second item, and the first item is
        ' preselected.
        If vUltimoCodiceIntegrazione = "" OrElse vUltimoCodiceIntegrazione.StartsWith("RINT") Then
            cboTipoCooperazione.Items.Add(New ValueDescriptionPair(gTipoCooperazioneRichiestaIntegrazione, "Invio della richiesta di integrazioni con sospensione dei termini"))
        Else
            cboTipoCooperazione.Items.Add(New ValueDescriptionPair(gTipoCooperazioneIntegrazioneDocumentale, "Invio delle integrazioni ricevute con riattivazione dei termini"))
        End If
        cboTipoCooperazione.Items.Add(New ValueDescriptionPair(gTipoCooperazioneAltro, "Invio di documenti del procedimento, pareri"))
        cboTipoCooperazione.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Reuses the same combo box for the closure flow, with two fixed final states whose values
    ''' equal their descriptions. The first state is preselected.
    ''' </summary>
    Private Sub ImpostaStatoPratica()
        labTipoCooperazione.Text = "Stato finale pratica:"
        cboTipoCooperazione.Items.Clear()
        cboTipoCooperazione.Items.Add(New ValueDescriptionPair("AUTORIZZATA", "AUTORIZZATA"))
        cboTipoCooperazione.Items.Add(New ValueDescriptionPair("RIFIUTATA", "RIFIUTATA"))
        cboTipoCooperazione.SelectedIndex = 0
    End Sub

End Class
