' Shared declarations for the plugin: its name, the loaded configuration, constant string keys and
' tags, a request-type enum with its current value, and value-type structures for an instance, a
' response, an attachment, a subject, an address and an agency. There are no methods; the state
' lives in module-level globals that other code reads and assigns. TipoIstanza nests TipoSoggetto,
' which nests TipoIndirizzo, so copying an instance copies those nested fields too. The list of
' recipient subjects is the exception, because it is a reference.
Imports Brividor.Solo1

Friend Module ModDeclare

    Public gPluginName As String = "IntegrazioneAUA"

    ''' <summary>
    ''' This is evaluated once, when the module's shared fields are first initialised, so every
    ''' reader shares the same configuration object.
    ''' </summary>
    Public gConfigurazione As Configurazione = Configurazione.Load()

    Public Const gTipoCooperazioneRichiestaIntegrazione As String = "richiesta-integrazione"
    Public Const gTipoCooperazioneIntegrazioneDocumentale As String = "integrazione-documentale"
    Public Const gTipoCooperazioneAltro As String = "altro"

    Public Const gParametroCodicePratica As String = "codice_pratica"
    Public Const gParametroCodiceMUTA As String = "codice_muta"
    Public Const gParametroCodiceIntegrazione As String = "codice_integrazione"
    Public Const gParametroInteroperabilita As String = "interoperabilita"

    Public Const gTagCodiceAOO As String = "Codice AOO"
    Public Const gTagCodiceAmministrazione As String = "Codice amministrazione"
    Public Const gTagEmailPEC As String = "Email PEC"

    ''' <summary>
    ''' The numeric values are explicit. NonDefinita is 0, which is also what an unassigned
    ''' TipoRichiesta holds.
    ''' </summary>
    Public Enum TipoRichiesta
        NonDefinita = 0
        Registrazione = 1
        Integrazione = 2
        Chiusura = 3
    End Enum

    Public gTipoRichiesta As TipoRichiesta = TipoRichiesta.NonDefinita

    ''' <summary>
    ''' Because this is a structure, assigning it copies every field by value, except
    ''' EntiDestinatari, whose list object is shared between copies.
    ''' </summary>
    Public Structure TipoIstanza

        Public IdProcedimento As Integer
        Public IdIstanza As Integer

        Public CodiceIstanza As String
        Public Oggetto As String
        Public Protocollo As String
        Public DataProtocollo As String
        Public DataInizio As String
        Public DataFine As String
        Public StatoIstanza As String
        Public EsitoIstanza As String

        Public CodiceComune As String
        Public Comune As String
        Public SiglaProvincia As String
        Public Provincia As String

        Public OidCodicePratica As Integer
        Public CodicePratica As String
        Public OidCodiceMUTA As Integer
        Public CodiceMUTA As String
        Public OidCodiceIntegrazione As Integer
        Public CodiceIntegrazione As String
        Public OidInteroperabilita As Integer
        Public Interoperabilita As String

        Public TitoloReale As String
        Public Richiedente As TipoSoggetto
        Public Rappresentanza As String

        Public LegaleRappresentante As TipoSoggetto

        ''' <summary>
        ''' This is Nothing in a default instance until a list is assigned, so code must create the
        ''' list before adding to it.
        ''' </summary>
        Public EntiDestinatari As List(Of TipoSoggetto)

        Public AreaIstanza As String

    End Structure

    ''' <summary>
    ''' Assigning Nothing gives the default structure: integers are 0, while strings, the nested
    ''' subjects' strings and the list are Nothing.
    ''' </summary>
    Public gIstanza As TipoIstanza = Nothing
    Public gEntiDestinatariIstanza As Boolean = False
    Public gEntiDestinatariRegione As Boolean = True

    Public Structure TipoRisposta

        Public IdPratica As String
        Public IdIntegrazione As String
        Public IdRispostaIntegrazione As String

        Public TipoProcedimento As String
        Public Esito As String
        Public EsitoDescrizione As String
        Public EsitoNota As String

    End Structure

    Public Structure TipoAllegato

        Public NomeFileOriginale As String
        Public NomeFileAllegato As String
        Public Descrizione As String

    End Structure

    Public Structure TipoSoggetto

        Public OidSoggetto As Integer

        Public PersonaFisica As Integer
        Public Cognome As String
        Public Nome As String
        Public RagioneSociale As String
        Public CodiceFiscale As String
        Public PartitaIva As String
        Public EmailPEC As String
        Public CodiceAOO As String
        Public CodiceAmministrazione As String

        ''' <summary>
        ''' The address is embedded by value, so each copy of a subject carries its own independent
        ''' address fields.
        ''' </summary>
        Public Indirizzo As TipoIndirizzo

    End Structure

    Public Structure TipoIndirizzo

        Public ArchiviaConNome As String

        Public Toponimo As String
        Public Indirizzo As String
        Public Civico As String
        Public Cap As String

        Public CodiceComune As String
        Public Comune As String
        Public SiglaProvincia As String
        Public Provincia As String

        Public CodiceStato As String
        Public SiglaStato As String
        Public Stato As String

    End Structure

    ''' <summary>
    ''' All fields are strings, so an unassigned value has every field set to Nothing rather than to
    ''' an empty string.
    ''' </summary>
    Public Structure TipoEnte

        Public CodiceComune As String
        Public CodiceAOO As String
        Public CodiceAmministrazione As String
        Public IdentificativoSUAP As String
        Public Denominazione As String
        Public EmailPEC As String

    End Structure

    Public gDebugMode As Boolean = True
    Public gDebugCopyZip As Boolean = False


End Module
