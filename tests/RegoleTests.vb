Imports System.IO
Imports Brividor.IntegrazioneAUA
Imports Npgsql
Imports Xunit

''' <summary>The rules the jobs rest on.</summary>
Public Class RegoleTests

    ''' <summary>
    ''' {0} takes an optional SOAP Header and {1} the content of the response element inside Body.
    ''' </summary>
    Private Const Busta As String = "<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/"">{0}<soap:Body><ns2:RispostaComunicazioneEnte xmlns:ns2=""urn:x"">{1}</ns2:RispostaComunicazioneEnte></soap:Body></soap:Envelope>"

    <Fact>
    Public Sub LaRispostaDelServizioSiLeggeDallEsitoODallEccezione()
        ' A received communication is read from risposta: the outcome and the three ids under
        ' rispostaAUA; dettaglioEsitoComunicazione does not fill EsitoDescrizione, which stays
        ' Nothing.
        Dim accolta = MUTAComunicazioneEnte.GetResponseData(String.Format(Busta, "",
            "<risposta><esitoComunicazione>COMUNICAZIONE_RICEVUTA</esitoComunicazione><dettaglioEsitoComunicazione>dettaglioEsitoComunicazione</dettaglioEsitoComunicazione>" &
            "<informazioniAusiliarie><rispostaAUA><idPratica>MUTA-1</idPratica><idIntegrazione>INT2</idIntegrazione><idRispostaIntegrazione>RINT3</idRispostaIntegrazione></rispostaAUA></informazioniAusiliarie></risposta>"))
        Assert.Equal({"COMUNICAZIONE_RICEVUTA", Nothing, "MUTA-1", "INT2", "RINT3"}, {accolta.Esito, accolta.EsitoDescrizione, accolta.IdPratica, accolta.IdIntegrazione, accolta.IdRispostaIntegrazione})

        ' A refusal is read from eccezione: tipo becomes the outcome, descrizione and nota fill
        ' description and note, and no practice id is set.
        Dim rifiutata = MUTAComunicazioneEnte.GetResponseData(String.Format(Busta, "", "<eccezione><tipo>PRATICA_CHIUSA</tipo><descrizione>Chiusa</descrizione><nota>N1</nota></eccezione>"))
        Assert.Equal({"PRATICA_CHIUSA", "Chiusa", "N1", Nothing}, {rifiutata.Esito, rifiutata.EsitoDescrizione, rifiutata.EsitoNota, rifiutata.IdPratica})

        ' The Body is found by name, after a Header too; the envelope cut from a multipart reply may end the buffer.
        Dim conHeader = MUTAComunicazioneEnte.GetResponseData(String.Format(Busta, "<soap:Header/>", "<eccezione><tipo>X</tipo></eccezione>"))
        Assert.Equal("X", conHeader.Esito)
        ' GetIndexOf looks for the ASCII text in the byte buffer; "--" takes indexes 0 and 1, so
        ' the closing tag is found at 2 even though it runs to the buffer's end.
        Assert.Equal(2, GetIndexOf(Text.Encoding.ASCII.GetBytes("--</soap:Envelope>"), "</soap:Envelope>"))
    End Sub

    <Fact>
    Public Sub LIstanzaSiCaricaConRichiedenteRappresentanteEdEnteRegionale()
        Prepara()
        Using conn As New NpgsqlConnection(ConnectionString)
            conn.Open()
            ' Rewrites practice 2's protocol to a text with number/year among other words, to
            ' check which number is taken.
            Using cmd As New NpgsqlCommand("UPDATE istanza SET protocollo = @p WHERE oidistanza = 2", conn)
                cmd.Parameters.AddWithValue("p", "Prot. del 13/11 n. 1240/2026")
                cmd.ExecuteNonQuery()
            End Using
        End Using

        ' CaricaDatiIstanza reads the database type, the connection and the documents folder from
        ' the shared Configurazione, so these are set before calling it.
        Configurazione.TipoDatabase = "PostgreSQL"
        Configurazione.ConnectionString = ConnectionString
        Configurazione.DocumentsFolder = Path.Combine(Cartella, "documenti")
        Dim copione As New Copione()
        Assert.True(copione.Esegui(Function() ModSolo1.CaricaDatiIstanza(1)))
        Assert.Empty(copione.Messaggi)
        Assert.Equal("F205", gIstanza.CodiceComune)
        Assert.Equal("Milano", gIstanza.Comune)
        ' Paths are compared with slashes normalized and the test root folder cut off, so only the
        ' part below the root must match.
        Assert.Equal(AreaIstanza1.Replace("/", "\").Substring(Cartella.Length), gIstanza.AreaIstanza.Replace("/", "\").Substring(Cartella.Length))
        With gIstanza.Richiedente
            Assert.Equal({"Metalli Lombardi S.r.l.", "VIA", "Roma", "10", "MI", "I", "Italia"}, { .RagioneSociale, .Indirizzo.Toponimo, .Indirizzo.Indirizzo, .Indirizzo.Civico, .Indirizzo.SiglaProvincia, .Indirizzo.SiglaStato, .Indirizzo.Stato})
        End With
        Assert.Equal({"Rossi", "mario.rossi@pec.example.it"}, {gIstanza.LegaleRappresentante.Cognome, gIstanza.LegaleRappresentante.EmailPEC})
        ' Only the regional body is listed among the recipients.
        Assert.Equal({"Regione Lombardia"}, gIstanza.EntiDestinatari.Select(Function(e) e.RagioneSociale))

        ' year/number keeps the number; with more slashes the last word gives number/year.
        Dim protocolli As New List(Of String)
        copione.Esegui(Function()
                           For Each id As Integer In {4, 2}
                               If ModSolo1.CaricaDatiIstanza(id) Then protocolli.Add(gIstanza.Protocollo)
                           Next
                           Return True
                       End Function)
        ' Practice 4 gives 1190, and practice 2, changed above, gives 1240.
        Assert.Equal({"1190", "1240"}, protocolli)

        ' A database that can't be reached is shown and the practice is not taken as loaded.
        Configurazione.ConnectionString = "Host=127.0.0.1;Port=1;Username=postgres;Database=solo1"
        ' Port 1 on the local host refuses connections: the load returns False and exactly one
        ' message is shown.
        Assert.False(copione.Esegui(Function() ModSolo1.CaricaDatiIstanza(1)))
        Assert.Single(copione.Messaggi)
    End Sub

    <Fact>
    Public Sub UnProtocolloDiPiuDiSetteCifreSiAccorciaPrimaDellInvio()
        Dim plugin As PluginAUA = Prepara()
        Using conn As New NpgsqlConnection(ConnectionString)
            conn.Open()
            ' A nine-digit protocol is longer than the seven digits allowed, so a warning is shown
            ' and only the last seven are kept: 123456789 becomes 3456789.
            Using cmd As New NpgsqlCommand("UPDATE istanza SET protocollo = '123456789' WHERE oidistanza = 1", conn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Dim mostrato As String = ""
        Dim copione As New Copione()
        copione.Quando(Of frmRichiestaDettaglio)(
            Sub(f)
                mostrato = f.txtNumeroProtocollo.Text
                f.cmdOK.PerformClick()
            End Sub, Function(f) f.cmdOK.Enabled).
            Chiudi()

        Assert.True(copione.Esegui(Comando(plugin, "Registrazione..."), 1))

        Assert.StartsWith("Il numero di protocollo '123456789' non può essere usato in MUTA", copione.Messaggi(0))
        Assert.Equal("3456789", mostrato)
        ' Exactly one registration request must be logged under the Log folder, carrying the
        ' shortened number and the protocol date in year-month-day form.
        Dim richiesta As String = File.ReadAllText(Directory.GetFiles(Path.Combine(AreaIstanza1, "Invio MUTA", "Log"), "*_registrazione_request.xml").Single())
        Assert.Contains("numero-registrazione=""3456789""", richiesta)
        Assert.Contains("data-registrazione=""2026-11-15""", richiesta)
    End Sub

    <Fact>
    Public Sub INomiDegliAllegatiTengonoLaDoppiaEstensioneFirmata()
        ' Spaces become underscores and dots that aren't part of the extension are dropped (n.12
        ' becomes n12); a signed .pdf.p7m keeps both extensions; the long base name is cut to 30
        ' characters here; a name with no extension comes back unchanged.
        Assert.Equal("Relazione_tecnica_finale.pdf", GetNomeAllegato("/doc/Relazione tecnica finale.pdf"))
        Assert.Equal("Parere_ARPA_n12.pdf.p7m", GetNomeAllegato("/doc/Parere ARPA n.12.pdf.p7m"))
        Assert.Equal("2026_verbale_di_conferenza_dei.pdf", GetNomeAllegato("/doc/2026 verbale di conferenza dei servizi.pdf"))
        Assert.Equal("Planimetria", GetNomeAllegato("/doc/Planimetria"))
        ' The double extension is kept only for a signed PDF; another middle extension gives just
        ' "p7m", and a dot in a folder name is not taken into the extension.
        Assert.Equal("pdf.p7m", GetFileExtension("Istanza.pdf.p7m"))
        Assert.Equal("p7m", GetFileExtension("Documento.Mda.p7m"))
        Assert.Equal("p7m", GetFileExtension("C:\cartella.x\documento.p7m"))
        ' The bookmark loses the leading digit, accents and punctuation, with spaces turned into
        ' underscores.
        Assert.Equal("citta_perche", GetSegnalibro("1 città perché!"))
        ' Only the digits are kept and left-padded with zeros to seven: "123abc" gives 0000123.
        Assert.Equal("0000123", MUTAService.GetNumeroRegistrazione("123abc"))
    End Sub

    <Fact>
    Public Sub LaConfigurazioneSalvataSiRileggeEDaLEnteDelComune()
        Prepara(praticaCompleta:=True)
        Dim letta As Configurazione = Configurazione.Load()

        Assert.True(letta.CaricaConfigurazione())
        Assert.Equal({Muta.BaseAddress, ConsumerKey, ConsumerSecret, "RSUOWA95N62T718X"}, {letta.ServiceEndPoint, letta.ConsumerKey, letta.ConsumerSecret, letta.CodiceFiscale})
        ' True because Prepara was called with praticaCompleta.
        Assert.True(letta.AllegaPraticaCompleta)
        ' The municipality code is matched regardless of case, so "f205" finds F205; an unknown
        ' code leaves an empty office instead of failing.
        letta.SetEnteMittente("f205")
        Assert.Equal({"SUAP Comune di Milano", "SUAP_MI", "c_f205", "1234", "suap@pec.example.it"},
                     {letta.EnteMittente.Denominazione, letta.EnteMittente.CodiceAOO, letta.EnteMittente.CodiceAmministrazione, letta.EnteMittente.IdentificativoSUAP, letta.EnteMittente.EmailPEC})
        letta.SetEnteMittente("B157")
        Assert.True(String.IsNullOrEmpty(letta.EnteMittente.Denominazione))

        ' A comment written by hand among the settings is passed over.
        File.WriteAllText(Configurazione.FileConfigurazione, File.ReadAllText(Configurazione.FileConfigurazione).Replace("<Configurazione>", "<Configurazione><!-- URL del servizio -->"))
        Dim copione As New Copione()
        Assert.True(copione.Esegui(Function() letta.CaricaConfigurazione()))
        Assert.Equal(Muta.BaseAddress, letta.ServiceEndPoint)

        ' A truncated file doesn't parse: loading returns False and shows a single message.
        File.WriteAllText(Configurazione.FileConfigurazione, "<Configurazione>")
        Assert.False(copione.Esegui(Function() letta.CaricaConfigurazione()))
        Assert.Single(copione.Messaggi)
    End Sub

End Class
