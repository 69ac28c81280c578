' Loads one application record (istanza) and its related data from the database into the shared
' gIstanza global. CaricaDatiIstanza opens a CoreConnection and reads the main row. It then
' normalises the protocol number and fills in the parameters, the applicant, the legal
' representative and the recipient bodies by calling GetIndirizzo, GetTagSoggetto and the
' Belfiore-code lookups. Each helper that takes a connection uses the caller's open one, closes
' only its own reader and leaves the connection open. The folder helpers find document areas under
' the configured documents folder by checking each path level on disk.
Imports Brividor.Solo1.Core
Imports System.Data
Imports Brividor.Solo1.PlugIn


Module ModSolo1

    ''' <summary>
    ''' Fills gIstanza for IdIstanza and returns True only when the connection opened and every step
    ''' finished without an exception. Callers read the loaded data from gIstanza, not from the
    ''' return value.
    ''' </summary>
    Public Function CaricaDatiIstanza(IdIstanza As Integer) As Boolean
        Dim sSql As String = ""
        Dim iProtocollo As Integer = 0
        Dim oConnection As CoreConnection = Nothing
        Dim oReader As DataTableReader = Nothing

        ' The default result is False, so an exception caught below or a connection that fails to
        ' open both return False.
        CaricaDatiIstanza = False

        Try

            'leggo i dati dell'istanza
            gIstanza = Nothing

            ' The recipients list is created before any query so that later Add calls and the
            ' Count loop always have a list to work on, even when no recipients are found.
            gIstanza.EntiDestinatari = New List(Of TipoSoggetto)()
            oConnection = New CoreConnection(Configurazione.ConnectionString, Configurazione.TipoDatabase)
            If oConnection.OpenConnection(True, False) Then

                sSql = "select * from istanza where oidistanza=" & IdIstanza
                oReader = oConnection.FillDataTable(sSql).CreateDataReader

                ' If no row matches, the istanza fields stay at their defaults and the later
                ' lookups still run with those empty values.
                If oReader.HasRows Then
                    oReader.Read()

                    gIstanza.IdProcedimento = oReader("oidprocedimento").ToString
                    gIstanza.IdIstanza = oReader("oidistanza").ToString

                    gIstanza.CodiceIstanza = oReader("codiceistanza").ToString
                    gIstanza.Oggetto = oReader("oggetto").ToString
                    gIstanza.Protocollo = oReader("protocollo").ToString
                    gIstanza.DataProtocollo = oReader("dataprotocollo").ToString
                    gIstanza.DataInizio = oReader("datainizio").ToString
                    gIstanza.DataFine = oReader("datafine").ToString
                    gIstanza.StatoIstanza = oReader("statoistanza").ToString
                    gIstanza.EsitoIstanza = oReader("esito").ToString
                    gIstanza.CodiceComune = oReader("idbelfiore").ToString
                End If
                oReader.Close()

                'leggo l'anno ed il numero di protocollo

                If gIstanza.Protocollo <> "" AndAlso Integer.TryParse(gIstanza.Protocollo, iProtocollo) = False Then
                    ' With exactly one slash the second part is kept; for example "7/345" becomes
                    ' "345".
                    If gIstanza.Protocollo.Contains("/") AndAlso gIstanza.Protocollo.Split("/").Count = 2 Then
                        Dim sTokens() As String = gIstanza.Protocollo.Split("/")
                        If Integer.TryParse(sTokens(1), iProtocollo) Then
                            gIstanza.Protocollo = sTokens(1)
                        End If
                    ElseIf gIstanza.Protocollo.Contains(" ") AndAlso gIstanza.Protocollo.Contains("/") Then
                        Dim sTokens() As String = gIstanza.Protocollo.Split(" ")
                        Dim sTokens2() As String = sTokens(sTokens.Count - 1).Split("/")
                        If sTokens2.Count = 2 Then
                            If Integer.TryParse(sTokens2(0), iProtocollo) Then
                                gIstanza.Protocollo = sTokens2(0)
                            End If
                        End If

                    End If

                End If

                'leggo le cartelle associate all'istanza
                gIstanza.AreaIstanza = GetDocumentFolderIstanza(gIstanza.IdProcedimento, gIstanza.IdIstanza)

                'leggo le informazioni sul comune
                GetComuneDaBelfiore(oConnection, gIstanza.CodiceComune, gIstanza.Comune, gIstanza.SiglaProvincia, gIstanza.Provincia)

                ' Joins each value stored for the istanza with its parameter definition, so that
                ' rows can be matched through the bookmark (segnalibro) name.
                sSql = "SELECT ist_parametro.oidist_parametro, ist_parametro.valoreparametro, ist_parametro.datariferimento, ist_parametro.annotazioni, proc_parametro.nomeparametro, proc_parametro.segnalibro FROM proc_parametro INNER JOIN ist_parametro ON proc_parametro.oidproc_parametro = ist_parametro.oidproc_parametro WHERE ist_parametro.oidistanza=" & gIstanza.IdIstanza
                oReader = oConnection.FillDataTable(sSql).CreateDataReader
                While oReader.Read
                    ' Matching ignores case on both sides. Rows whose bookmark matches no
                    ' configured parameter are skipped, and when a bookmark repeats, the last row
                    ' read wins.
                    Select Case oReader("segnalibro").ToString.ToLower
                        Case gParametroCodicePratica.ToLower
                            gIstanza.OidCodicePratica = oReader("oidist_parametro")
                            gIstanza.CodicePratica = oReader("valoreparametro").ToString
                        Case gParametroCodiceMUTA.ToLower
                            gIstanza.OidCodiceMUTA = oReader("oidist_parametro")
                            gIstanza.CodiceMUTA = oReader("valoreparametro").ToString
                        Case gParametroCodiceIntegrazione.ToLower
                            gIstanza.OidCodiceIntegrazione = oReader("oidist_parametro")
                            gIstanza.CodiceIntegrazione = oReader("valoreparametro").ToString
                        Case gParametroInteroperabilita.ToLower
                            gIstanza.OidInteroperabilita = oReader("oidist_parametro")
                            gIstanza.Interoperabilita = oReader("valoreparametro").ToString
                    End Select
                End While
                oReader.Close()


                'personaggi istanza
                sSql = "select * from ist_aventetitolo where oidistanza=" & gIstanza.IdIstanza & " order by ordinalerichiedente"
                oReader = oConnection.FillDataTable(sSql).CreateDataReader
                If oReader.HasRows Then
                    oReader.Read()
                    gIstanza.TitoloReale = oReader("titoloreale").ToString
                    ' A null subject id becomes 0, and the "> 0" checks further down use 0 to skip
                    ' the soggetto lookup.
                    gIstanza.Richiedente.OidSoggetto = Convert.ToInt32(GetNotNullNumber(oReader("oidsoggetto"), 0))
                    gIstanza.Rappresentanza = oReader("rappresentanza").ToString
                    gIstanza.LegaleRappresentante.OidSoggetto = Convert.ToInt32(GetNotNullNumber(oReader("oidsoggettorappresentato"), 0))
                End If
                oReader.Close()

                ' Recipient bodies come from the istanza's referents only when this flag is set;
                ' otherwise the fixed entry further down may be used instead.
                If gEntiDestinatariIstanza Then
                    'soggetti destinatari
                    sSql = "select * from ist_referente where oidistanza=" & gIstanza.IdIstanza & " order by ordinalereferente"
                    oReader = oConnection.FillDataTable(sSql).CreateDataReader
                    If oReader.HasRows Then
                        While oReader.Read
                            ' Only referents whose role is "ente destinatario", in any letter
                            ' case, are added. At this stage only the subject id is set; the other
                            ' fields are filled in the loop further down.
                            If oReader("funzionereferente").ToString.ToLower = "ente destinatario" Then
                                Dim Soggetto As New TipoSoggetto
                                Soggetto.OidSoggetto = Convert.ToInt32(GetNotNullNumber(oReader("oidsoggetto"), 0))
                                gIstanza.EntiDestinatari.Add(Soggetto)
                            End If
                        End While
                    End If
                    oReader.Close()
                End If


                'cerco il richiedente
                If gIstanza.Richiedente.OidSoggetto > 0 Then
                    sSql = "select * from soggetto where oidsoggetto=" & gIstanza.Richiedente.OidSoggetto
                    oReader = oConnection.FillDataTable(sSql).CreateDataReader
                    If oReader.HasRows Then
                        oReader.Read()
                        gIstanza.Richiedente.PersonaFisica = Convert.ToInt32(GetNotNullNumber(oReader("personafisica"), 0))
                        gIstanza.Richiedente.RagioneSociale = oReader("ragionesociale").ToString
                        gIstanza.Richiedente.CodiceFiscale = oReader("codicefiscale").ToString
                        gIstanza.Richiedente.PartitaIva = oReader("partitaiva").ToString

                    End If
                    oReader.Close()

                    'indirizzo del richiedente
                    GetIndirizzo(oConnection, gIstanza.Richiedente, "Sede legale")

                End If

                'cerco il legale rappresentante
                If gIstanza.LegaleRappresentante.OidSoggetto > 0 Then
                    sSql = "select * from soggetto where oidsoggetto=" & gIstanza.LegaleRappresentante.OidSoggetto
                    oReader = oConnection.FillDataTable(sSql).CreateDataReader
                    If oReader.HasRows Then
                        oReader.Read()
                        gIstanza.LegaleRappresentante.PersonaFisica = oReader("personafisica").ToString
                        gIstanza.LegaleRappresentante.Cognome = oReader("cognome").ToString
                        gIstanza.LegaleRappresentante.Nome = oReader("nome").ToString
                        gIstanza.LegaleRappresentante.CodiceFiscale = oReader("codicefiscale").ToString
                        gIstanza.LegaleRappresentante.PartitaIva = oReader("partitaiva").ToString
                    End If
                    oReader.Close()


                    ' For the legal representative only the PEC address attribute is read; no
                    ' street address is loaded.
                    gIstanza.LegaleRappresentante.EmailPEC = GetTagSoggetto(oConnection, gIstanza.LegaleRappresentante.OidSoggetto, gTagEmailPEC)

                End If


                'cerco gli enti destinatari
                For iIndice As Integer = 0 To gIstanza.EntiDestinatari.Count - 1
                    ' Each element is read into a local variable, filled in, and then assigned
                    ' back to the same index at the end of the iteration, so the list holds the
                    ' updated fields.
                    Dim Soggetto As TipoSoggetto = gIstanza.EntiDestinatari(iIndice)
                    sSql = "select * from soggetto where oidsoggetto=" & Soggetto.OidSoggetto
                    oReader = oConnection.FillDataTable(sSql).CreateDataReader
                    If oReader.HasRows Then
                        oReader.Read()
                        Soggetto.PersonaFisica = oReader("personafisica").ToString
                        Soggetto.RagioneSociale = oReader("ragionesociale").ToString
                        Soggetto.CodiceFiscale = oReader("codicefiscale").ToString
                        Soggetto.PartitaIva = oReader("partitaiva").ToString
                    End If
                    oReader.Close()

                    ' Each of these three calls runs its own query on sog_attributo. A missing
                    ' attribute leaves the field as an empty string.
                    Soggetto.EmailPEC = GetTagSoggetto(oConnection, Soggetto.OidSoggetto, gTagEmailPEC)
                    Soggetto.CodiceAOO = GetTagSoggetto(oConnection, Soggetto.OidSoggetto, gTagCodiceAOO)
                    Soggetto.CodiceAmministrazione = GetTagSoggetto(oConnection, Soggetto.OidSoggetto, gTagCodiceAmministrazione)

                    gIstanza.EntiDestinatari(iIndice) = Soggetto
                Next

                ' A fixed recipient is added only when recipients are not taken from the istanza
                ' and the regional flag is on. The two flags select mutually exclusive sources.
                If Not gEntiDestinatariIstanza AndAlso gEntiDestinatariRegione Then
                    Dim Soggetto As TipoSoggetto = New TipoSoggetto
                    Soggetto.PersonaFisica = 1
                    Soggetto.RagioneSociale = "Regione Lombardia"
                    Soggetto.CodiceFiscale = "80050050154"
                    Soggetto.PartitaIva = "12874720159"
                    Soggetto.EmailPEC = "ambiente@pec.regione.lombardia.it"
                    Soggetto.CodiceAOO = "Ambiente"
                    Soggetto.CodiceAmministrazione = "r_lombar"
                    gIstanza.EntiDestinatari.Add(Soggetto)
                End If

                ' Only reached when the connection opened: otherwise the result stays False.
                CaricaDatiIstanza = True
            End If
        Catch ex As Exception
            ' The error is reported through MostraErrore and not re-thrown, so the caller sees
            ' only a False result.
            MostraErrore(ex, New StackTrace(True), "", MsgBoxStyle.Exclamation, "")
        Finally
            ' The Finally block runs on success and on error, so the reader and the connection
            ' opened by this method are always released here.
            If Not oReader Is Nothing Then
                oReader.Close()
            End If
            oReader = Nothing
            If Not oConnection Is Nothing Then
                oConnection.CloseConnection()
                oConnection = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Looks for the first address of the subject whose tipoindirizzo matches TipoIndirizzo,
    ''' ignoring case, and copies it into oSoggetto.Indirizzo. Returns True only when a match is
    ''' found. The connection must already be open.
    ''' </summary>
    Public Function GetIndirizzo(oConnection As CoreConnection, ByRef oSoggetto As TipoSoggetto, TipoIndirizzo As String) As Boolean
        Dim sSql As String = ""
        Dim oReader As DataTableReader = Nothing

        GetIndirizzo = False
        sSql = "select * from sog_indirizzo where oidsoggetto=" & oSoggetto.OidSoggetto
        oReader = oConnection.FillDataTable(sSql).CreateDataReader
        If oReader.HasRows Then
            While oReader.Read
                If oReader("tipoindirizzo").ToString.ToLower = TipoIndirizzo.ToLower Then
                    With oSoggetto.Indirizzo
                        .ArchiviaConNome = oReader("archiviaconnome").ToString
                        .Indirizzo = oReader("indirizzo").ToString
                        .Civico = oReader("civico").ToString
                        .Cap = oReader("cap").ToString
                        .CodiceComune = oReader("idbelfiorecomune").ToString
                        .CodiceStato = oReader("idbelfiorestato").ToString
                    End With
                    GetIndirizzo = True
                    Exit While
                End If
            End While
        End If

        ' These three steps run even when no address matched, so they work on whatever
        ' oSoggetto.Indirizzo already holds. GetToponimo must run first because it rewrites
        ' Indirizzo before the town and country lookups.
        GetToponimo(oSoggetto.Indirizzo)
        GetComuneDaBelfiore(oConnection, oSoggetto.Indirizzo.CodiceComune, oSoggetto.Indirizzo.Comune, oSoggetto.Indirizzo.SiglaProvincia, oSoggetto.Indirizzo.Provincia)
        GetStatoDaBelfiore(oConnection, oSoggetto.Indirizzo.CodiceStato, oSoggetto.Indirizzo.SiglaStato, oSoggetto.Indirizzo.Stato)

        If Not oReader Is Nothing Then
            oReader.Close()
        End If
        oReader = Nothing

    End Function

    ''' <summary>
    ''' Returns the value of the first attribute of the subject whose tag matches TagSoggetto,
    ''' ignoring case. Returns an empty string when the subject has no such attribute.
    ''' </summary>
    Public Function GetTagSoggetto(oConnection As CoreConnection, OidSoggetto As Integer, TagSoggetto As String) As String
        Dim sSql As String = ""
        Dim oReader As DataTableReader = Nothing

        GetTagSoggetto = ""
        sSql = "select * from sog_attributo where oidsoggetto=" & OidSoggetto
        oReader = oConnection.FillDataTable(sSql).CreateDataReader
        If oReader.HasRows Then
            While oReader.Read
                If oReader("tagsoggetto").ToString.ToLower = TagSoggetto.ToLower Then
                    GetTagSoggetto = oReader("valoreattributo").ToString
                    Exit While
                End If
            End While
        End If

        If Not oReader Is Nothing Then
            oReader.Close()
        End If
        oReader = Nothing
    End Function

    ''' <summary>
    ''' Resolves a Belfiore town code into the town name and the province fields. The outputs are
    ''' cleared first, so an empty code or an unknown code returns three empty strings.
    ''' </summary>
    Public Sub GetComuneDaBelfiore(oConnection As CoreConnection, sBelfiore As String, ByRef sComune As String, ByRef sSiglaProvincia As String, ByRef sProvincia As String)
        Dim sSql As String = ""
        Dim oReader As DataTableReader = Nothing

        sComune = ""
        sSiglaProvincia = ""
        sProvincia = ""
        If sBelfiore <> "" Then
            ' Doubling single quotes keeps a code that contains an apostrophe inside the SQL
            ' string literal.
            sSql = "select * from dz_belfiore where idbelfiore='" & sBelfiore.Replace("'", "''") & "'"
            oReader = oConnection.FillDataTable(sSql).CreateDataReader
            If oReader.HasRows Then
                oReader.Read()

                sComune = oReader("denominazione").ToString
                sSiglaProvincia = GetNotNullString(oReader("provincia").ToString, "")
                sProvincia = GetNotNullString(oReader("provincia").ToString, "")

            End If

            If Not oReader Is Nothing Then
                oReader.Close()
            End If
            oReader = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Resolves a Belfiore country code. An empty code or an unknown code leaves the defaults "I"
    ''' and "Italia". A found code clears the short code and takes the name from denominazione.
    ''' </summary>
    Public Sub GetStatoDaBelfiore(oConnection As CoreConnection, sBelfiore As String, ByRef sSiglaStato As String, ByRef sStato As String)
        Dim sSql As String = ""
        Dim oReader As DataTableReader = Nothing

        sSiglaStato = "I"
        sStato = "Italia"
        If sBelfiore <> "" Then
            sSql = "select * from dz_belfiore where idbelfiore='" & sBelfiore.Replace("'", "''") & "'"
            oReader = oConnection.FillDataTable(sSql).CreateDataReader
            If oReader.HasRows Then
                oReader.Read()

                sSiglaStato = ""
                sStato = oReader("denominazione").ToString
            End If

            If Not oReader Is Nothing Then
                oReader.Close()
            End If
            oReader = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Calcola il toponimo 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GetToponimo(ByRef oIndirizzo As TipoIndirizzo)
        ' Looks for a known street type at the start of the address. The comparison is upper-case
        ' and needs a trailing space, so "VIALE X" is not taken as "VIA". For example, "Via Roma
        ' 1" sets Toponimo to "VIA" and Indirizzo to "Roma 1", keeping the original case of the
        ' rest. When nothing matches, both fields are left unchanged.
        If oIndirizzo.Indirizzo <> "" Then
            Dim sToponimi() As String = {"AUTOSTRADA", "CASA", "CASCINA", "CASE", "CASINO", "CAVA", "CIRCONVALLAZIONE", "CONSORZIALE", "CONTRADA", "CORSO", "CORTE", "FRAZIONE", "GALLERIA", "LARGO", "LOCALITA", "PARCO", "PASSAGGIO", "PIAZZA", "PIAZZALE", "PIAZZETTA", "PONTE", "ROTONDA", "S.P.", "S.S.", "SAGRATO", "SALITA", "SCALETTA", "SCALINATA", "STRADA", "TANGENZIALE", "TRAVERSA", "VIA", "VIALE", "VICINALE", "VICOLO", "VILLA", "VILLAGGIO", "VILLINO", "VIOTTOLO"}

            For iIndice As Integer = 0 To sToponimi.Count - 1
                If oIndirizzo.Indirizzo.ToUpper.StartsWith(sToponimi(iIndice) & " ") Then
                    oIndirizzo.Toponimo = sToponimi(iIndice)
                    oIndirizzo.Indirizzo = oIndirizzo.Indirizzo.Substring(sToponimi(iIndice).Length).Trim
                    Exit For
                End If

            Next

        End If

    End Sub

    ''' <summary>
    '''  torna l'area di un procedimento
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDocumentFolderProcedimento(IdProcedimento As Integer) As String
        ' Returns an empty string unless every level of DocumentsFolder\Procedimenti\P<id> exists.
        ' The id is padded to eight digits, so 42 becomes "P00000042".
        GetDocumentFolderProcedimento = ""
        If IdProcedimento > 0 Then
            Dim sFolder As String = CheckBackSlash(Configurazione.DocumentsFolder)
            If My.Computer.FileSystem.DirectoryExists(sFolder) Then
                sFolder = sFolder & "\Procedimenti"
                If My.Computer.FileSystem.DirectoryExists(sFolder) Then
                    sFolder = sFolder & "\P" & Format(IdProcedimento, "00000000")
                    If My.Computer.FileSystem.DirectoryExists(sFolder) Then
                        GetDocumentFolderProcedimento = sFolder
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    '''  torna l'area di una istanza
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDocumentFolderIstanza(IdProcedimento As Integer, IdIstanza As Integer) As String
        ' Builds DocumentsFolder\Istanze\P<procedimento>\I<istanza> and checks each level on disk,
        ' returning an empty string as soon as one level is missing. Only IdIstanza is required to
        ' be positive; an IdProcedimento of 0 gives "P00000000".
        GetDocumentFolderIstanza = ""
        If IdIstanza > 0 Then
            Dim sFolder As String = CheckBackSlash(Configurazione.DocumentsFolder)
            If My.Computer.FileSystem.DirectoryExists(sFolder) Then
                sFolder = sFolder & "\Istanze"
                If My.Computer.FileSystem.DirectoryExists(sFolder) Then
                    sFolder = sFolder & "\P" & Format(IdProcedimento, "00000000")
                    If My.Computer.FileSystem.DirectoryExists(sFolder) Then
                        sFolder = sFolder & "\I" & Format(IdIstanza, "00000000")
                        If My.Computer.FileSystem.DirectoryExists(sFolder) Then
                            GetDocumentFolderIstanza = sFolder
                        End If
                    End If
                End If
            End If
        End If
    End Function


End Module
