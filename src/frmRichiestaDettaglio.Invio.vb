' Attaches files, validates the request data and sends a communication for the current instance to
' the MUTA service through MUTAComunicazioneEnte. cmdOK_Click drives the flow. It checks the data
' according to the global gTipoRichiesta, fills the shared MUTAComunicazioneEnte object, calls
' GetResponse, parses the reply with GetResponseData and records every outcome with
' SalvaDatiIstanza. The attachment grids are edited by the Add/Del handlers. The global gIstanza
' is read throughout, and the protocol check may rewrite it. A successful send switches the form
' to a read-only state whose close button returns OK.
Imports System.IO
Imports System.Xml
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports Janus.Windows.GridEX

Imports Brividor.Solo1.Core
Imports Brividor.Solo1.PlugIn
Imports ICSharpCode.SharpZipLib.Zip
Imports Newtonsoft.Json

Partial Public Class frmRichiestaDettaglio
    Inherits System.Windows.Forms.Form

#Region " Dichiarazioni "

#End Region

#Region " Procedure e funzioni form "

    ''' <summary>
    ''' Lets the user pick one or more PDF or P7M files, starting from the instance area folder.
    ''' Each file becomes a registration grid row of full path, the name from GetFileName and an
    ''' empty third cell. Duplicates are detected by comparing full paths in column 0, so a file
    ''' already listed is skipped, but a same-named file from another folder is still added.
    ''' </summary>
    Private Sub cmdAllegatiRegistrazioneAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAllegatiRegistrazioneAdd.Click
        Try
            With OpenFileDialog1
                .Title = "Seleziona il file da allegare"
                .CheckFileExists = True
                .CheckPathExists = True
                .Multiselect = True
                .ShowReadOnly = False
                If gTipoRichiesta = TipoRichiesta.Chiusura Then
                    .Filter = "Documenti supportati (*.pdf,*.p7m)|*.pdf;*.p7m"
                Else
                    .Filter = "Documenti supportati (*.pdf,*.p7m)|*.pdf;*.p7m"
                End If
                .InitialDirectory = gIstanza.AreaIstanza
                .FileName = ""
            End With

            If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                For i As Integer = 0 To OpenFileDialog1.FileNames.Count - 1
                    Dim presente As Boolean = False
                    For j As Integer = 0 To GridAllegatiRegistrazione.RowCount - 1
                        ' A match only sets the flag; the loop still scans the remaining rows,
                        ' which does not change the result.
                        If GridAllegatiRegistrazione.GetRow(j).Cells(0).Value = OpenFileDialog1.FileNames(i) Then
                            presente = True
                        End If
                    Next
                    If Not presente Then
                        GridAllegatiRegistrazione.AddItem(New Object() {OpenFileDialog1.FileNames(i), GetFileName(OpenFileDialog1.FileNames(i), False), ""})
                    End If
                Next
                ' Moves to the last row whether or not anything was added, so a new file ends up
                ' as the current row.
                GridAllegatiRegistrazione.MoveLast()
            End If
        Catch ex As Exception
            MostraErrore(ex, New StackTrace(True), "", MsgBoxStyle.Exclamation, "")
        End Try
    End Sub

    Private Sub cmdAllegatiRegistrazioneDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAllegatiRegistrazioneDel.Click
        ' Any error during deletion is silently ignored; only the current row is removed, and
        ' nothing happens when there is none.
        On Error Resume Next
        If Not GridAllegatiRegistrazione.CurrentRow Is Nothing Then
            GridAllegatiRegistrazione.CurrentRow.Delete()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the integration delete button enabled only while the grid has a current row, so
    ''' cmdAllegatiIntegrazioneDel always has something to remove.
    ''' </summary>
    Private Sub GridAllegatiIntegrazione_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridAllegatiIntegrazione.SelectionChanged
        On Error Resume Next
        If GridAllegatiIntegrazione.CurrentRow Is Nothing Then
            cmdAllegatiIntegrazioneDel.Enabled = False
        Else
            cmdAllegatiIntegrazioneDel.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Same selection logic as the registration handler, applied to the integration grid: full-path
    ''' duplicate check, three-cell row, then a move to the last row.
    ''' </summary>
    Private Sub cmdAllegatiIntegrazioneAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAllegatiIntegrazioneAdd.Click
        Try
            With OpenFileDialog1
                .Title = "Seleziona il file da allegare"
                .CheckFileExists = True
                .CheckPathExists = True
                .Multiselect = True
                .ShowReadOnly = False
                If gTipoRichiesta = TipoRichiesta.Chiusura Then
                    .Filter = "Documenti supportati (*.pdf,*.p7m)|*.pdf;*.p7m"
                Else
                    .Filter = "Documenti supportati (*.pdf,*.p7m)|*.pdf;*.p7m"
                End If
                .InitialDirectory = gIstanza.AreaIstanza
                .FileName = ""
            End With

            If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                For i As Integer = 0 To OpenFileDialog1.FileNames.Count - 1
                    Dim presente As Boolean = False
                    For j As Integer = 0 To GridAllegatiIntegrazione.RowCount - 1
                        If GridAllegatiIntegrazione.GetRow(j).Cells(0).Value = OpenFileDialog1.FileNames(i) Then
                            presente = True
                        End If
                    Next
                    If Not presente Then
                        GridAllegatiIntegrazione.AddItem(New Object() {OpenFileDialog1.FileNames(i), GetFileName(OpenFileDialog1.FileNames(i), False), ""})
                    End If
                Next
                GridAllegatiIntegrazione.MoveLast()
            End If
        Catch ex As Exception
            MostraErrore(ex, New StackTrace(True), "", MsgBoxStyle.Exclamation, "")
        End Try
    End Sub

    Private Sub cmdAllegatiIntegrazioneDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAllegatiIntegrazioneDel.Click
        On Error Resume Next
        If Not GridAllegatiIntegrazione.CurrentRow Is Nothing Then
            GridAllegatiIntegrazione.CurrentRow.Delete()
        End If
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        On Error Resume Next
        OpenHelp()
    End Sub

    Private Sub cmdAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
        On Error Resume Next
        ' The caption becomes "Chiudi" only after a successful send, so closing then returns OK;
        ' before that, closing reports Cancel.
        If cmdAnnulla.Text = "Chiudi" Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The steps run in a fixed order: validate for the request type, lock the buttons, show the
    ''' wait window, fill MUTAComunicazioneEnte, send, then interpret the reply. Every Exit Sub
    ''' inside the Try still runs the Finally block.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim wndAttesa As frmAttesa = Nothing

        Try
            Dim response As String
            Dim risposta As TipoRisposta
            ' A registration is checked on its ZIP file when AllegaPraticaCompleta is set,
            ' otherwise by VerificaDatiRegistrazione2. A failed check leaves before anything is
            ' sent or disabled.
            Select Case gTipoRichiesta
                Case TipoRichiesta.Registrazione
                    If gConfigurazione.AllegaPraticaCompleta Then
                        If Not VerificaDatiRegistrazione1() Then
                            Exit Sub
                        End If
                    Else
                        If Not VerificaDatiRegistrazione2() Then
                            Exit Sub
                        End If
                    End If
                Case TipoRichiesta.Integrazione
                    If Not VerificaDatiIntegrazione() Then
                        Exit Sub
                    End If
                Case TipoRichiesta.Chiusura
                    If Not VerificaDatiChiusura() Then
                        Exit Sub
                    End If
            End Select
            ' Disabling both buttons blocks a second submission while the call runs. Finally
            ' re-enables them on every path, but after success cmdOK is already hidden.
            cmdOK.Enabled = False
            cmdAnnulla.Enabled = False

            wndAttesa = New frmAttesa
            wndAttesa.Show()
            wndAttesa.Titolo = "Invio richiesta comunicazione ente a MUTA in corso..."

            'elaborazione della richiesta di Integrazione
            Select Case gTipoRichiesta
                Case TipoRichiesta.Registrazione
                    If gConfigurazione.AllegaPraticaCompleta Then
                        ' With the complete-file option, the user's ZIP is sent, taking
                        ' NomeFileOriginale from the text box Tag and NomeFileAllegato from its
                        ' Text. Otherwise a ZIP is built by WriteUploadZipRegistrazione and named
                        ' after its own file.
                        MUTAComunicazioneEnte.UploadZip = New TipoAllegato With {.NomeFileOriginale = txtZIPFile.Tag, .NomeFileAllegato = txtZIPFile.Text}
                    Else
                        Dim zipFile As String = WriteUploadZipRegistrazione()
                        MUTAComunicazioneEnte.UploadZip = New TipoAllegato With {.NomeFileOriginale = zipFile, .NomeFileAllegato = GetFileName(zipFile, False)}
                    End If
                Case TipoRichiesta.Integrazione, TipoRichiesta.Chiusura
                    ' Integration and closure upload no ZIP; they pass the form's mAllegati list
                    ' instead.
                    MUTAComunicazioneEnte.Allegati = mAllegati
            End Select
            ' The same combo supplies TipoCooperazione for an integration and StatoPratica for a
            ' closure. Integration also sends the code returned by GetUltimoCodiceIntegrazione.
            If gTipoRichiesta = TipoRichiesta.Integrazione Then
                MUTAComunicazioneEnte.TipoCooperazione = ComboSelectedItemValue(cboTipoCooperazione)
                MUTAComunicazioneEnte.CodiceSospensione = GetUltimoCodiceIntegrazione()
            ElseIf gTipoRichiesta = TipoRichiesta.Chiusura Then
                MUTAComunicazioneEnte.StatoPratica = ComboSelectedItemValue(cboTipoCooperazione)
            End If

            'invio della request SOAP
            response = MUTAComunicazioneEnte.GetResponse()
            ' An empty response ends the method with no message and nothing saved here.
            If response = "" Then
                Exit Sub
            End If
            ' The check is case-insensitive because of ToLower. An HTML page is stored as a
            ' generic error with the raw page as its description.
            If response.ToLower.Contains("<html>") Then
                'trattasi di errore generico, ad esempio errore 500, e non del WS negoziato
                SalvaDatiIstanza(New TipoRisposta With {
                                 .Esito = "Errore generico",
                                 .EsitoDescrizione = response
                                 })
                MUTAService.MostraErrore(response, "GetResponse", MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            'restituisce la stringa signed come ricevuta 
            risposta = MUTAComunicazioneEnte.GetResponseData(response)
            ' Only the exact esito "COMUNICAZIONE_RICEVUTA" counts as success. The full parsed
            ' reply is saved, and every input, grid and attachment button is disabled so the sent
            ' data cannot be edited afterwards.
            If risposta.Esito = "COMUNICAZIONE_RICEVUTA" Then
                SalvaDatiIstanza(risposta)
                MessageBox.Show("Comunicazione effettuata con successo.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                cmdHelp.Visible = False
                cmdOK.Visible = False
                cmdAnnulla.Text = "Chiudi"
                cmdAnnulla.Enabled = True
                cmdAnnulla.Focus()

                txtZIPFile.Enabled = False
                cmdZIPFile.Enabled = False
                txtTracciatoXml.Enabled = False
                cmdTracciatoXml.Enabled = False
                txtDistintaProcedimento.Enabled = False
                cmdDistintaProcedimento.Enabled = False
                txtRiepilogoSUE.Enabled = False
                cmdRiepilogoSUE.Enabled = False
                GridAllegatiRegistrazione.Enabled = False
                cmdAllegatiRegistrazioneAdd.Enabled = False
                cmdAllegatiRegistrazioneDel.Enabled = False

                cboTipoCooperazione.Enabled = False

                GridAllegatiIntegrazione.Enabled = False
                cmdAllegatiIntegrazioneAdd.Enabled = False
                cmdAllegatiIntegrazioneDel.Enabled = False
            Else
                ' A non-empty esito means the service answered with a refusal. Only esito and
                ' description are stored, but the message also shows the note when present. An
                ' empty esito means the reply could not be read, so the raw response is stored and
                ' shown.
                If risposta.Esito <> "" Then
                    SalvaDatiIstanza(New TipoRisposta With {
                                    .Esito = risposta.Esito,
                                    .EsitoDescrizione = risposta.EsitoDescrizione
                                 })
                    Dim msg As String = "Si è verificato un problema nella chiamata al servizio web di MUTA:" + vbCrLf
                    If risposta.Esito <> "" Then msg += "Esito: " + risposta.Esito + vbCrLf
                    If risposta.EsitoDescrizione <> "" Then msg += "Descrizione: " + risposta.EsitoDescrizione + vbCrLf
                    If risposta.EsitoNota <> "" Then msg += "Nota: " + risposta.EsitoNota
                    MessageBox.Show(msg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    'caso di schema XML non valido per errore di protocollo
                    SalvaDatiIstanza(New TipoRisposta With {
                                    .Esito = "Errore generico",
                                    .EsitoDescrizione = response
                                 })
                    MessageBox.Show("Si è verificato un problema nella chiamata al servizio web di MUTA:" + vbCrLf + response, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
        Catch ex As Exception
            ' Exit Sub here still passes through Finally, which closes the wait window.
            MostraErrore(ex, New StackTrace(True), "", MsgBoxStyle.Exclamation, "")
            Exit Sub
        Finally
            ' Runs on success, failure and early exit alike, so the wait window never stays open
            ' and both buttons become usable again.
            If Not wndAttesa Is Nothing Then
                wndAttesa.Close()
                wndAttesa = Nothing
            End If
            cmdOK.Enabled = True
            cmdAnnulla.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Collects every problem before reporting, instead of stopping at the first one. The "If msg
    ''' &lt;&gt; "" Then msg += vbNewLine" prefix puts a line break only between entries. Returns
    ''' True only when nothing was found; otherwise it shows all problems in one box and returns
    ''' False, and an exception also yields False.
    ''' </summary>
    Private Function VerificaDatiIstanza() As Boolean
        Dim result As Boolean = False
        Try
            Dim msg As String = ""

            If gIstanza.OidCodicePratica = 0 Then
                If msg <> "" Then msg += vbNewLine
                msg += " - Non è definito il parametro 'codice_pratica' dell'istanza"
            End If
            If gIstanza.OidCodiceMUTA = 0 Then
                If msg <> "" Then msg += vbNewLine
                msg += " - Non è definito il parametro 'codice_muta' dell'istanza"
            End If
            If gIstanza.OidCodiceIntegrazione = 0 Then
                If msg <> "" Then msg += vbNewLine
                msg += " - Non è definito il parametro 'codice_integrazione' dell'istanza"
            End If

            If gIstanza.CodiceComune = "" Then
                If msg <> "" Then msg += vbNewLine
                msg += " - Comune della pratica è un dato obbligatorio"
            Else
                ' The SUAP identifier comes from the configured sending entity and is checked only
                ' when the instance has a comune.
                If gConfigurazione.EnteMittente.IdentificativoSUAP = "" Then
                    If msg <> "" Then msg += vbNewLine
                    msg += " - Il comune della pratica non ha definito l'identificativo SUAP"
                End If
            End If
            If gIstanza.Oggetto = "" Then
                If msg <> "" Then msg += vbNewLine
                msg += " - Oggetto della pratica è un dato obbligatorio"
            End If
            If gIstanza.Protocollo = "" Then
                If msg <> "" Then msg += vbNewLine
                msg += " - Numero protocollo della pratica è un dato obbligatorio"
            End If
            If gIstanza.DataProtocollo = "" Then
                If msg <> "" Then msg += vbNewLine
                msg += " - Data protocollo della pratica è un dato obbligatorio"
            End If

            If gIstanza.Richiedente.OidSoggetto = 0 Then
                If msg <> "" Then msg += vbNewLine
                msg += " - Il primo intestatario della pratica non è definito"
            Else
                ' The rules compare PersonaFisica with 0: the first holder must have a non-zero
                ' value, the legal representative must have zero, and each recipient entity must
                ' be non-zero. Tax code or VAT number is required only for a holder that passes
                ' this test.
                If gIstanza.Richiedente.PersonaFisica = 0 Then
                    If msg <> "" Then msg += vbNewLine
                    msg += " - Il primo intestatario della pratica non può essere una persona fisica"
                Else
                    If gIstanza.Richiedente.CodiceFiscale = "" AndAlso gIstanza.Richiedente.PartitaIva = "" Then
                        If msg <> "" Then msg += vbNewLine
                        msg += " - Il Codice Fiscale o la Partita IVA del primo intestatario devono essere definiti"
                    End If
                End If
            End If

            If gIstanza.LegaleRappresentante.OidSoggetto = 0 Then
                If msg <> "" Then msg += vbNewLine
                msg += " - Il legale rappresentante del primo intestatario della pratica non è definito"
            Else
                If gIstanza.LegaleRappresentante.PersonaFisica <> 0 Then
                    If msg <> "" Then msg += vbNewLine
                    msg += " - Il legale rappresentante del primo intestatario della pratica deve essere una persona fisica"
                End If
            End If

            If gIstanza.EntiDestinatari.Count = 0 Then
                If msg <> "" Then msg += vbNewLine
                msg += " - Nessun ente destinatario definito"
            Else
                ' Each recipient is checked on its own, so several faulty recipients repeat the
                ' same lines without saying which entity is meant.
                For i As Integer = 0 To gIstanza.EntiDestinatari.Count - 1
                    If gIstanza.EntiDestinatari(i).PersonaFisica = 0 Then
                        If msg <> "" Then msg += vbNewLine
                        msg += " - L'ente destinatario non può essere una persona fisica"
                    Else
                        If gIstanza.EntiDestinatari(i).RagioneSociale = "" Then
                            If msg <> "" Then msg += vbNewLine
                            msg += " - Denominazione dell'ente destinatario è un dato obbligatorio"
                        End If
                        If gIstanza.EntiDestinatari(i).CodiceAOO = "" Then
                            If msg <> "" Then msg += vbNewLine
                            msg += " - Codice AOO dell'ente destinatario è un dato obbligatorio"
                        End If
                        If gIstanza.EntiDestinatari(i).CodiceAmministrazione = "" Then
                            If msg <> "" Then msg += vbNewLine
                            msg += " - Codice amministrazione dell'ente destinatario è un dato obbligatorio"
                        End If
                        If gIstanza.EntiDestinatari(i).EmailPEC = "" Then
                            If msg <> "" Then msg += vbNewLine
                            msg += " - Email PEC dell'ente destinatario è un dato obbligatorio"
                        End If
                    End If
                Next
            End If

            If msg <> "" Then
                msg = "I seguenti dati sono mancanti o errati:" + vbCrLf + msg
                MsgBox(msg, MsgBoxStyle.Exclamation, Me.Text)
                Exit Function
            Else
                'SR-01 Il servizio MUTA tronca la pratica se il numero di protocollo ha più di 7 cifre
                If gIstanza.Protocollo.Length > 7 Then
                    ' Keeps only the last 7 characters. For example, "1230004567" (10 characters)
                    ' becomes Substring(3) = "0004567". This runs only after all other checks
                    ' pass.
                    Dim protocollo As String = gIstanza.Protocollo.Substring(gIstanza.Protocollo.Length - 7)
                    MessageBox.Show("Il numero di protocollo '" + gIstanza.Protocollo + "' non può essere usato in MUTA in quanto più lungo di 7 caratteri." + vbCrLf + "Il numero di protocollo usato in MUTA sarà '" + protocollo + "'", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Both the instance and the text box are updated, so the sent value matches
                    ' what the user sees.
                    gIstanza.Protocollo = protocollo
                    txtNumeroProtocollo.Text = protocollo
                End If

                result = True
            End If
        Catch ex As Exception
            MostraErrore(ex, New StackTrace(True), "", MsgBoxStyle.Exclamation, "")
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Accepts the ZIP only when its name without extension splits on "-" into exactly three parts.
    ''' The first part must be 11 or 16 characters, the second 8 numeric characters and the third 4
    ''' numeric characters. For example, "12345678901-11111111-2222" passes, while a name with an
    ''' extra hyphen gives four parts and is rejected.
    ''' </summary>
    Private Function VerificaDatiRegistrazione1() As Boolean
        'verifica dell'esistenza e validità del file ZIP
        Dim result As Boolean = False
        Dim codice_pratica As String
        Try
            Dim msg As String = ""

            If txtZIPFile.Text = "" Then
                If msg <> "" Then msg += vbNewLine
                msg += " - Il file con l'archivio pratica completa non è definito"
            Else
                Dim zipParts() As String = GetFileName(txtZIPFile.Text, True).Split("-")
                Dim zipOK As Boolean = True
                If zipParts.Count <> 3 Then
                    zipOK = False
                Else
                    If zipParts(0).Length <> 11 AndAlso zipParts(0).Length <> 16 Then
                        zipOK = False
                    End If
                    If zipParts(1).Length <> 8 OrElse Not IsNumeric(zipParts(1)) Then
                        zipOK = False
                    End If
                    If zipParts(2).Length <> 4 OrElse Not IsNumeric(zipParts(2)) Then
                        zipOK = False
                    End If
                End If
                If Not zipOK Then
                    If msg <> "" Then msg += vbNewLine
                    msg += " - Il nome del file con l'archivio pratica completa non è nel formato ""CF-GGMMAAAA-HHMM"""
                End If
            End If

            ' When the file is missing or badly named, the method shows the list and returns False
            ' before touching gIstanza.
            If msg <> "" Then
                msg = "I seguenti dati sono mancanti o errati:" + vbCrLf + msg
                MessageBox.Show(msg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Function
            End If

            ' CodicePratica becomes the file name cut at its first dot;
            ' "12345678901-11111111-2222.zip" gives "12345678901-11111111-2222". A name without a
            ' dot makes IndexOf return -1, so Substring throws, the Catch shows the error and the
            ' method returns False.
            codice_pratica = GetFileName(txtZIPFile.Text, False)
            gIstanza.CodicePratica = codice_pratica.Substring(0, codice_pratica.IndexOf("."))

            result = True
        Catch ex As Exception
            MostraErrore(ex, New StackTrace(True), "", MsgBoxStyle.Exclamation, "")
        End Try
        Return result
    End Function

#End Region

End Class
