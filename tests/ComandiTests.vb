Imports System.IO
Imports Brividor.IntegrazioneAUA
Imports Brividor.Solo1.PlugIn
Imports ICSharpCode.SharpZipLib.Zip
Imports Xunit

''' <summary>Each job of the plug-in, run as the host runs it.</summary>
Public Class ComandiTests

    ''' <summary>
    ''' The plug-in must expose exactly two menus in this order, one for tools with only Configura
    ''' and one for communications with the three jobs; the later asserts reach them by position, so
    ''' reordering the menus or their items breaks this test.
    ''' </summary>
    <Fact>
    Public Sub IlHostTrovaDueMenuConIComandiLegatiAlleAzioni()
        Dim plugin As PluginAUA = Prepara()
        Dim menus As List(Of PluginMenu) = plugin.Menus

        Assert.Equal(New enumTarget() {enumTarget.MainMenuTools, enumTarget.MainMenuIstanzeComunicazioni}, menus.Select(Function(m) m.Target).ToArray())
        Assert.Equal({"Configura"}, menus(0).Command.ChildCommands.Select(Function(c) c.Text))
        Assert.Equal({"Registrazione...", "Integrazione/Parere...", "Chiusura..."}, menus(1).Command.ChildCommands.Select(Function(c) c.Text))
        ' Every command across both menus is checked, not only the first of each: its action must
        ' point back to this same plug-in instance and it must carry an icon.
        For Each voce In menus.SelectMany(Function(m) m.Command.ChildCommands)
            Assert.Same(plugin, voce.Action.Plugin)
            Assert.NotNull(voce.Icon)
        Next
        ' Ties the third communications item, "Chiusura...", to the closing action type, so a swap
        ' of texts and actions is caught.
        Assert.IsType(Of PluginAUA.IstanzaComunicazioneEnteChiusura)(menus(1).Command.ChildCommands(2).Action)
    End Sub

    <Fact>
    Public Sub RegistrazioneCostruisceLArchivioLoInviaESalvaICodici()
        Dim plugin As PluginAUA = Prepara()
        Dim dettaglio As frmRichiestaDettaglio = Nothing
        Dim inviato As Boolean() = Nothing
        ' Two scripted steps on the detail form: the first waits for OK to be enabled, adds one
        ' attachment whose description holds an ampersand and sends; the second waits for the
        ' Cancel button to read "Chiudi", which marks the end of sending, records the form state
        ' and closes.
        Dim copione As New Copione()
        copione.Quando(Of frmRichiestaDettaglio)(
            Sub(f)
                dettaglio = f
                f.GridAllegatiRegistrazione.AddItem(New Object() {Path.Combine(AreaIstanza1, "Allegati", "Relazione tecnica.pdf"), "Relazione tecnica.pdf", "Relazione & calcoli"})
                f.cmdOK.PerformClick()
            End Sub, Function(f) f.cmdOK.Enabled).
            Quando(Of frmRichiestaDettaglio)(
            Sub(f)
                ' After a successful send the OK button is hidden and the attachment grid is
                ' locked, so the same form can't send twice; both are captured here and asserted
                ' as {False, False}.
                inviato = {f.cmdOK.Visible, f.GridAllegatiRegistrazione.Enabled}
                f.cmdAnnulla.PerformClick()
            End Sub, Function(f) f.cmdAnnulla.Text = "Chiudi")

        ' Esegui runs the command on practice 1 and reports whether it completed; the messages
        ' shown during the run are read back afterwards from copione.Messaggi.
        Assert.True(copione.Esegui(Comando(plugin, "Registrazione..."), 1))

        Assert.Equal({"Comunicazione effettuata con successo."}, copione.Messaggi)
        ' The wait form must be gone once the job ends.
        Assert.Empty(Application.OpenForms.OfType(Of frmAttesa)())
        Assert.Equal("15/11/2026", dettaglio.txtDataProtocollo.Text)
        ' Parametri(1) reads back the values stored for practice 1; the generated practice code is
        ' eleven digits, then eight digits, then four digits, joined by hyphens.
        Dim valori = Parametri(1)
        Assert.Matches("^01234567890-\d{8}-\d{4}$", valori("codice_pratica"))
        Assert.Equal("MUTA-0000001", valori("codice_muta"))
        ' The interoperability record is pipe-separated and ends with the step, the outcome code
        ' and the service's description.
        Assert.EndsWith("|Registrazione|COMUNICAZIONE_RICEVUTA|Pratica registrata", valori("interoperabilita"))
        Assert.Equal({False, False}, inviato)

        Dim codice As String = valori("codice_pratica")
        ' The archive is named after the practice code and must hold exactly five entries in this
        ' order: the MDA XML, its signed PDF, the attachment numbered 002, the SUAP summary XML
        ' and the signed practice PDF.
        Using zip As New ZipFile(Path.Combine(AreaIstanza1, "Invio MUTA", codice & ".ZIP"))
            Assert.Equal({codice & ".001.MDA.XML", codice & ".001.MDA.PDF.P7M", codice & ".002.PDF", codice & ".SUAP.XML", codice & ".PDF.P7M"},
                         zip.Cast(Of ZipEntry)().Select(Function(z) z.Name))
            Dim riepilogo As New Xml.XmlDocument()
            ' The summary is loaded straight from the zip; finding "Relazione & calcoli" as node
            ' text shows the ampersand was written escaped, since a raw one would make Load fail.
            riepilogo.Load(zip.GetInputStream(zip.GetEntry(codice & ".SUAP.XML")))
            Assert.Contains("Relazione & calcoli", riepilogo.SelectNodes("//descrizione").Cast(Of Xml.XmlNode)().Select(Function(n) n.InnerText))
        End Using
        ' The summary must exist only inside the archive; no loose copy may be left in the sending
        ' folder after zipping.
        Assert.False(File.Exists(Path.Combine(AreaIstanza1, "Invio MUTA", codice & ".SUAP.XML")))
    End Sub

    ''' <summary>Registers practice 1 through the Registrazione command and returns its practice code.</summary>
    Private Function Registra(plugin As PluginAUA) As String
        ' Scripts the plain path of sending and then closing the detail form, so the tests for
        ' Integrazione and Chiusura start from a practice already registered.
        Dim copione As New Copione()
        copione.Invia().
            Chiudi()
        Assert.True(copione.Esegui(Comando(plugin, "Registrazione..."), 1))
        Return Parametri(1)("codice_pratica")
    End Function

    <Fact>
    Public Sub RegistrazioneConArchivioCompletoNeControllaIlNomeELoInvia()
        Dim plugin As PluginAUA = Prepara(praticaCompleta:=True)
        Dim archivio As String = Path.Combine(AreaIstanza1, "01234567890-12112026-1015.zip")
        Dim copione As New Copione()
        ' The first attempt gives an archive whose name is not in the CF-GGMMAAAA-HHMM form;
        ' validation refuses it with one message and keeps the form open, so the second step,
        ' guarded on that message, supplies a valid name and sends.
        copione.Quando(Of frmRichiestaDettaglio)(
            Sub(f)
                f.txtZIPFile.Text = "pratica.zip"
                f.txtZIPFile.Tag = Path.Combine(AreaIstanza1, "pratica.zip")
                f.cmdOK.PerformClick()
            End Sub, Function(f) f.cmdOK.Enabled).
            Quando(Of frmRichiestaDettaglio)(
            Sub(f)
                f.txtZIPFile.Text = "01234567890-12112026-1015.zip"
                f.txtZIPFile.Tag = archivio
                f.cmdOK.PerformClick()
            End Sub, Function(f) copione.Messaggi.Count = 1).
            Chiudi()

        Assert.True(copione.Esegui(Comando(plugin, "Registrazione..."), 1))

        Assert.Equal("I seguenti dati sono mancanti o errati:" & vbCrLf & " - Il nome del file con l'archivio pratica completa non è nel formato ""CF-GGMMAAAA-HHMM""", copione.Messaggi(0))
        Assert.Equal("Comunicazione effettuata con successo.", copione.Messaggi(1))
        ' With a full archive the practice code is taken from the archive's file name without
        ' ".zip" rather than generated.
        Assert.Equal("01234567890-12112026-1015", Parametri(1)("codice_pratica"))
        Assert.Equal("MUTA-0000001", Parametri(1)("codice_muta"))
    End Sub

    <Fact>
    Public Sub IComandiSullIstanzaControllanoComuneEnteERegistrazione()
        Dim plugin As PluginAUA = Prepara()
        ' Each case breaks one precondition: no municipality on the practice, a municipality
        ' missing from the configuration, a practice already registered (the message quotes both
        ' stored codes), and integration or closing on a practice never registered.
        Dim casi = {
            ("Registrazione...", 2, "Non è definito il comune dell'istanza 'AUA-2026-002'"),
            ("Registrazione...", 5, "Il comune 'B157' dell'istanza 'AUA-2026-005' non è stato configurato"),
            ("Registrazione...", 4, "L'istanza 'AUA-2026-004' è già stata registrata:" & vbCrLf & "Codice pratica = 01234567890-02112026-0900" & vbCrLf & "Codice AUA = MUTA-0000099"),
            ("Integrazione/Parere...", 1, "L'istanza 'AUA-2026-001' non è stata registrata"),
            ("Chiusura...", 1, "L'istanza 'AUA-2026-001' non è stata registrata")}
        For Each caso In casi
            ' A fresh Copione for each case keeps messages from one case out of the next.
            Dim copione As New Copione()
            ' Each case must end unsuccessfully and show exactly its single expected message.
            Assert.False(copione.Esegui(Comando(plugin, caso.Item1), caso.Item2))
            Assert.Equal({caso.Item3}, copione.Messaggi)
        Next
    End Sub

    <Fact>
    Public Sub IlDettaglioDiUnIstanzaIncompletaElencaIDatiMancantiENonInvia()
        Dim plugin As PluginAUA = Prepara()
        Dim invioAbilitato As Boolean = True
        Dim copione As New Copione()
        ' The step waits until the error message has been shown, then reads whether sending is
        ' allowed and cancels.
        copione.Quando(Of frmRichiestaDettaglio)(
            Sub(f)
                invioAbilitato = f.cmdOK.Enabled
                f.cmdAnnulla.PerformClick()
            End Sub, Function(f) copione.Messaggi.Count > 0)

        ' Practice 3 lacks several required data, so the command does not complete.
        Assert.False(copione.Esegui(Comando(plugin, "Registrazione..."), 3))

        Assert.False(invioAbilitato)
        ' All failed checks are gathered into one message: a header ended by vbCrLf, then one line
        ' per item joined by vbNewLine, in exactly this order.
        Assert.Equal("I seguenti dati sono mancanti o errati:" & vbCrLf & String.Join(vbNewLine,
            " - Non è definito il parametro 'codice_integrazione' dell'istanza",
            " - Oggetto della pratica è un dato obbligatorio",
            " - Numero protocollo della pratica è un dato obbligatorio",
            " - Data protocollo della pratica è un dato obbligatorio",
            " - Il primo intestatario della pratica non è definito",
            " - Il legale rappresentante del primo intestatario della pratica non è definito"), Assert.Single(copione.Messaggi))
    End Sub

    <Fact>
    Public Sub IntegrazioneAlternaRichiestaERispostaEAltroChiedeUnAllegato()
        Dim plugin As PluginAUA = Prepara()
        Registra(plugin)
        Dim offerti As New List(Of String)
        Dim allegato As String = Path.Combine(AreaIstanza1, "Allegati", "Relazione tecnica.pdf")
        ' Three integrations in a row on the registered practice; on the third the user switches
        ' the type at index 1, and that path then demands an attachment before sending.
        For Each altro As Boolean In {False, False, True}
            Dim copione As New Copione()
            copione.Quando(Of frmRichiestaDettaglio)(
                Sub(f)
                    ' Records the type preselected when the form opens, before any change.
                    offerti.Add(CStr(Brividor.Solo1.Core.ComboSelectedItemValue(f.cboTipoCooperazione)))
                    If altro Then f.cboTipoCooperazione.SelectedIndex = 1
                    f.cmdOK.PerformClick()
                End Sub, Function(f) f.cmdOK.Enabled)
            If altro Then
                copione.Quando(Of frmRichiestaDettaglio)(
                    Sub(f)
                        ' Added only after the refusal for a missing attachment has been shown.
                        f.GridAllegatiIntegrazione.AddItem(New Object() {allegato, "Relazione tecnica.pdf", ""})
                        f.cmdOK.PerformClick()
                    End Sub, Function(f) copione.Messaggi.Count = 1)
            End If
            copione.Chiudi()
            Assert.True(copione.Esegui(Comando(plugin, "Integrazione/Parere..."), 1))
            ' Only the third pass shows the missing-attachment refusal; every pass must end with
            ' the success message.
            If altro Then Assert.Equal("I seguenti dati sono mancanti o errati:" & vbNewLine & " - Nessun allegato definito", copione.Messaggi(0))
            Assert.Equal("Comunicazione effettuata con successo.", copione.Messaggi.Last())
        Next

        ' The preselected type alternates with the previous exchange: request, then documentary
        ' integration, then request again.
        Assert.Equal({"richiesta-integrazione", "integrazione-documentale", "richiesta-integrazione"}, offerti)
        ' Each exchange appends its returned code to codice_integrazione, separated by ", ": an
        ' INT code, then a RINT code, then a DOC code for the third exchange.
        Assert.Matches("^INT\d{7}, RINT\d{7}, DOC\d{7}$", Parametri(1)("codice_integrazione"))
        ' interoperabilita keeps one record per exchange joined by "~": the registration plus
        ' three integrations gives 4.
        Assert.Equal(4, Parametri(1)("interoperabilita").Split("~"c).Length)
    End Sub

    <Fact>
    Public Sub ChiusuraChiedeUnAllegatoFirmatoEChiudeLaPratica()
        Dim plugin As PluginAUA = Prepara()
        Registra(plugin)
        Dim copione As New Copione()
        ' Closing is tried three times: with no attachment, with an unsigned PDF, then with a .p7m
        ' file; each step waits for the message count left by the previous refusal.
        copione.Invia().
            Quando(Of frmRichiestaDettaglio)(
            Sub(f)
                f.GridAllegatiIntegrazione.AddItem(New Object() {Path.Combine(AreaIstanza1, "Allegati", "Relazione tecnica.pdf"), "Relazione tecnica.pdf", ""})
                f.cmdOK.PerformClick()
            End Sub, Function(f) copione.Messaggi.Count = 1).
            Quando(Of frmRichiestaDettaglio)(
            Sub(f)
                f.GridAllegatiIntegrazione.AddItem(New Object() {Path.Combine(AreaIstanza1, "Allegati", "Provvedimento AUA.pdf.p7m"), "Provvedimento AUA.pdf.p7m", "Provvedimento"})
                f.cmdOK.PerformClick()
            End Sub, Function(f) copione.Messaggi.Count = 2).
            Chiudi()

        Assert.True(copione.Esegui(Comando(plugin, "Chiusura..."), 1))

        Assert.Equal({"I seguenti dati sono mancanti o errati:" & vbNewLine & " - Nessun allegato definito",
                      "I seguenti dati sono mancanti o errati:" & vbNewLine & " - Deve essere allegato almeno un file 'P7M'",
                      "Comunicazione effettuata con successo."}, copione.Messaggi)
        ' The closing record reports the practice as closed with the outcome AUTORIZZATA.
        Assert.EndsWith("|Chiusura|COMUNICAZIONE_RICEVUTA|Pratica chiusa: AUTORIZZATA", Parametri(1)("interoperabilita"))
    End Sub

    <Fact>
    Public Sub UnaRichiestaRifiutataMostraESalvaLEsitoELasciaRiprovare()
        Dim plugin As PluginAUA = Prepara()
        Dim riprovabile As Boolean = False
        Dim copione As New Copione()
        ' Practice 4 carries a practice code the service does not know, so it answers with
        ' PRATICA_SCONOSCIUTA.
        copione.Invia().
            Quando(Of frmRichiestaDettaglio)(
            Sub(f)
                ' After a refusal the form must still allow a retry: OK stays visible and Cancel
                ' still reads "Annulla" rather than "Chiudi".
                riprovabile = f.cmdOK.Visible AndAlso f.cmdAnnulla.Text = "Annulla"
                f.cmdAnnulla.PerformClick()
            End Sub, Function(f) copione.Messaggi.Count = 1)

        Assert.False(copione.Esegui(Comando(plugin, "Integrazione/Parere..."), 4))

        Assert.True(riprovabile)
        ' The refusal message puts outcome, description and note on separate lines; the note here
        ' is the practice code that was sent.
        Assert.Equal("Si è verificato un problema nella chiamata al servizio web di MUTA:" & vbCrLf & "Esito: PRATICA_SCONOSCIUTA" & vbCrLf &
                     "Descrizione: Pratica non registrata in MUTA" & vbCrLf & "Nota: 01234567890-02112026-0900", copione.Messaggi(0))
        ' A refused call is still recorded in interoperabilita, while codice_integrazione stays
        ' empty.
        Assert.EndsWith("|Integrazione|PRATICA_SCONOSCIUTA|Pratica non registrata in MUTA", Parametri(4)("interoperabilita"))
        Assert.Equal("", Parametri(4)("codice_integrazione"))
    End Sub

    <Fact>
    Public Sub ConfiguraMostraLeImpostazioniEConfermaLeSalva()
        Dim plugin As PluginAUA = Prepara()
        Dim visti As New List(Of String)
        Dim copione As New Copione()
        copione.Quando(Of frmConfig)(
            Sub(f)
                ' The form is filled from the saved configuration; the first office row shows its
                ' municipality by name, not by code.
                visti.AddRange({f.txtServiceEndPoint.Text, f.txtConsumerKey.Text, f.txtCodiceFiscale.Text, f.GridEnti.GetRow(0).Cells("codicecomune").Text})
                f.txtCodiceFiscale.Text = "BNCLRA80A41F205Y"
                ' A new office entered as the user does: the municipality picked by name in the new-row line, then the other cells.
                Dim riga As Integer = f.GridEnti.NewRowIndex
                For Each cella In {("codicecomune", "Varese"), ("denominazione", "SUAP Comune di Varese"), ("codiceaoo", "SUAP_VA"),
                                   ("codiceamministrazione", "c_l682"), ("identificativosuap", "77"), ("emailpec", "suap@pec.varese.example.it")}
                    ' Each cell is entered through its editing control as a user would; the
                    ' municipality cell is a combo of names, and the saved code comes from the
                    ' chosen name.
                    f.GridEnti.CurrentCell = f.GridEnti.Rows(riga).Cells(cella.Item1)
                    f.GridEnti.BeginEdit(True)
                    If cella.Item1 = "codicecomune" Then
                        DirectCast(f.GridEnti.EditingControl, ComboBox).SelectedItem = cella.Item2
                    Else
                        f.GridEnti.EditingControl.Text = cella.Item2
                    End If
                Next
                ' Pulsante looks the button up by name on the form.
                Pulsante(f, "cmdOk").PerformClick()
            End Sub)

        ' Completes because the dialog was confirmed with OK.
        Assert.True(copione.Esegui(Comando(plugin, "Configura"), 0))

        Assert.Equal({Muta.BaseAddress, ConsumerKey, "RSSMRA70A01F205X", "Milano"}, visti)
        Dim salvata As Configurazione = Configurazione.Load()
        Assert.True(salvata.CaricaConfigurazione())
        Assert.Equal("BNCLRA80A41F205Y", salvata.CodiceFiscale)
        ' The new office is saved as L682 after the existing F205.
        Assert.Equal({"F205", "L682"}, salvata.EntiDefiniti.Select(Function(e) e.CodiceComune))
    End Sub

    <Fact>
    Public Sub ConfermaRifiutaDatiMancantiEAnnullaLasciaLeImpostazioni()
        Dim plugin As PluginAUA = Prepara()
        Dim prima As String = File.ReadAllText(Configurazione.FileConfigurazione)
        Dim copione As New Copione()
        copione.Quando(Of frmConfig)(
            Sub(f)
                ' A URL of only a space counts as missing, so the first OK is refused with a
                ' message and the form stays open.
                f.txtServiceEndPoint.Text = " "
                Pulsante(f, "cmdOk").PerformClick()
            End Sub).
            Quando(Of frmConfig)(
            Sub(f)
                f.txtServiceEndPoint.Text = "http://127.0.0.1:1"
                ' The new office row leaves the AOO code empty, so the second OK is refused with a
                ' message naming the municipality.
                f.GridEnti.AddItem("L682", "SUAP Comune di Varese", "", "c_l682")
                Pulsante(f, "cmdOk").PerformClick()
            End Sub, Function(f) copione.Messaggi.Count = 1).
            Quando(Of frmConfig)(Sub(f) Pulsante(f, "cmdAnnulla").PerformClick(), Function(f) copione.Messaggi.Count = 2)

        ' The dialog ends with Cancel, so the command does not complete.
        Assert.False(copione.Esegui(Comando(plugin, "Configura"), 0))

        Assert.Equal({"Specificare l'URL del Servizio MUTA.", "I dati dell'ente del comune 'Varese' non sono definiti in modo corretto."}, copione.Messaggi)
        ' After Cancel the file is unchanged and the in-memory gConfigurazione still holds the
        ' original URL and its single office.
        Assert.Equal(prima, File.ReadAllText(Configurazione.FileConfigurazione))
        Assert.Equal({Muta.BaseAddress, "F205"}, {gConfigurazione.ServiceEndPoint, gConfigurazione.EntiDefiniti.Single().CodiceComune})
    End Sub

    <Fact>
    Public Sub VerificaParametriOttieneIlTokenOMostraLErroreDelServizio()
        Dim plugin As PluginAUA = Prepara()
        ' Through the host's proxy, given as a plain address and port.
        DirectCast(plugin.AppHost, Solo1Host.AppHost).Proxy = New ProxySettings With {.Mode = Proxy.TipoProxy.Manuale, .Address = "127.0.0.1", .Port = New Uri(Muta.BaseAddress).Port.ToString()}
        Dim copione As New Copione()
        copione.Quando(Of frmConfig)(Sub(f) Pulsante(f, "cmdServiceEndPoint").PerformClick()).
            Quando(Of frmConfig)(
            Sub(f)
                ' A wrong secret makes the token request fail, and the service's error text is
                ' shown as the second message.
                f.txtConsumerSecret.Text = "sbagliato"
                Pulsante(f, "cmdServiceEndPoint").PerformClick()
            End Sub, Function(f) copione.Messaggi.Count = 1).
            Quando(Of frmConfig)(Sub(f) Pulsante(f, "cmdAnnulla").PerformClick(), Function(f) copione.Messaggi.Count = 2)

        Assert.False(copione.Esegui(Comando(plugin, "Configura"), 0))

        Assert.Equal({"Verifica completata con successo.", "Autenticazione non riuscita: codice utente o password non validi"}, copione.Messaggi)
    End Sub

End Class
