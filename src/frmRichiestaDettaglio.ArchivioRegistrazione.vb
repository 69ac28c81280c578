' Builds the SUAP practice summary XML for the current request and packs it into a ZIP for upload,
' together with the activity model distinta, the XML tracciato, the optional SUE summary and the
' other attachments. Both methods read the same form fields (mDistintaProcedimento, mTracciatoXml,
' mRiepilogoPraticaSuap, mRiepilogoSUE, mAllegati) and the global gIstanza. Each attachment's
' NomeFileAllegato is used both as the nome-file listed in the XML and as the name of its ZIP
' entry, which keeps the summary and the archive in step. WriteRiepilogoPraticaSuap must run
' before WriteUploadZipRegistrazione: the ZIP includes the summary only if that file already
' exists on disk, and deletes it once the archive is closed.
Imports System.IO
Imports Newtonsoft.Json
Imports System.Xml
Imports Brividor.Solo1.Core
Imports System.Xml.XPath
Imports Janus.Windows.GridEX

Partial Public Class frmRichiestaDettaglio
    Inherits Form



#Region "Private Methods"

    ''' <summary>
    ''' Builds the whole document by string concatenation in a fixed element order: schema info,
    ''' then intestazione (recipients, applicant, subject, declarant), then struttura (one modulo
    ''' listing the distinta, the summary itself, the optional SUE summary and the other
    ''' attachments).
    ''' </summary>
    Private Sub WriteRiepilogoPraticaSuap()
        Dim xmlDoc As String = ""

        xmlDoc &= "<?xml version=""1.0"" encoding=""UTF-8""?>"
        xmlDoc &= "<ps:riepilogo-pratica-suap xmlns:ps=""http://www.impresainungiorno.gov.it/schema/suap/pratica"">"

        '--------------------------------------------------------------------------------------------------------------
        xmlDoc &= "<info-schema versione=""0.0.1"" data=""2015-03-27""/>"

        '--------------------------------------------------------------------------------------------------------------
        xmlDoc &= "<intestazione>"

        'ENTE DESTINATARIO
        'Il riquadro Responsabile Procedimento non si compila
        For i As Integer = 0 To gIstanza.EntiDestinatari.Count - 1
            ' Emits one ufficio-destinatario per destination entity, in list order; an empty list
            ' emits none.
            With gIstanza.EntiDestinatari.Item(i)
                xmlDoc &=
                    ("   <ufficio-destinatario codice-amministrazione=""" & .CodiceAmministrazione & """ codice-aoo=""" & .CodiceAOO & """>" &
                      XML_EncodeText(.RagioneSociale, False) & "</ufficio-destinatario>")
            End With
        Next

        ' A PersonaFisica value of 0 selects the plain richiedente block; any other value produces
        ' the impresa block with address and legal representative.
        If gIstanza.Richiedente.PersonaFisica = 0 Then
            'PERSONA FISICA
            xmlDoc &= ("   <richiedente>")
            xmlDoc &= ("      <cognome>" & XML_EncodeText(gIstanza.Richiedente.Cognome, False) & "</cognome>")
            xmlDoc &= ("      <nome>" & XML_EncodeText(gIstanza.Richiedente.Nome, False) & "</nome>")
            ' The fiscal code is concatenated as-is, while the names go through XML_EncodeText.
            xmlDoc &= ("      <codice-fiscale>" & gIstanza.Richiedente.CodiceFiscale & "</codice-fiscale>")
            xmlDoc &= ("   </richiedente>")
        Else
            'PERSONA GIURIDICA
            xmlDoc &= ("   <impresa>")
            'La forma giuridica viene forzata a non specificato perchè insoluta tra impresa e referente
            xmlDoc &= ("      <forma-giuridica codice=""XX"">NON PRECISATA</forma-giuridica>")
            xmlDoc &= ("      <ragione-sociale>" & XML_EncodeText(gIstanza.Richiedente.RagioneSociale, False) & "</ragione-sociale>")

            xmlDoc &= ("      <indirizzo>")
            xmlDoc &= ("         <stato codice=""" & gIstanza.Richiedente.Indirizzo.SiglaStato & """>" & XML_EncodeText(gIstanza.Richiedente.Indirizzo.Stato, False) & "</stato>")
            xmlDoc &= ("         <provincia sigla=""" & gIstanza.Richiedente.Indirizzo.SiglaProvincia & """>" & XML_EncodeText(gIstanza.Richiedente.Indirizzo.Provincia, False) & "</provincia>")
            xmlDoc &= ("         <comune codice-catastale=""" & gIstanza.Richiedente.Indirizzo.CodiceComune & """>" & XML_EncodeText(gIstanza.Richiedente.Indirizzo.Comune, False) & "</comune>")
            xmlDoc &= ("         <denominazione-stradale>" & XML_EncodeText(gIstanza.Richiedente.Indirizzo.Indirizzo, False) & "</denominazione-stradale>")
            xmlDoc &= ("         <numero-civico>" & XML_EncodeText(gIstanza.Richiedente.Indirizzo.Civico, False) & "</numero-civico>")
            xmlDoc &= ("      </indirizzo>")

            xmlDoc &= ("      <legale-rappresentante>")
            xmlDoc &= ("         <cognome>" & XML_EncodeText(gIstanza.LegaleRappresentante.Cognome, False) & "</cognome>")
            xmlDoc &= ("         <nome>" & XML_EncodeText(gIstanza.LegaleRappresentante.Nome, False) & "</nome>")
            xmlDoc &= ("         <codice-fiscale>" & gIstanza.LegaleRappresentante.CodiceFiscale & "</codice-fiscale>")
            ' Lower-casing makes the match case-insensitive: for example "Coerede" becomes
            ' "coerede" and yields code COE. Any wording not listed, including an empty string,
            ' falls to OPC.
            Select Case gIstanza.Rappresentanza.ToLower
                Case "titolare"
                    xmlDoc &= ("         <carica codice=""TI"">TITOLARE</carica>")
                Case "legale rappresentante"
                    xmlDoc &= ("         <carica codice=""LER"">LEGALE RAPPRESENTANTE</carica>")
                Case "curatore fallimentare", "curatore fallimentare delegato"
                    xmlDoc &= ("         <carica codice=""CUF"">CURATORE FALLIMENTARE DELEGATO</carica>")
                Case "erede o avente causa", "coerede"
                    xmlDoc &= ("         <carica codice=""COE"">COEREDE</carica>")
                Case Else
                    xmlDoc &= ("         <carica codice=""OPC"">PERSONA OPERANTE PER CONTO DELLA SOCIETA'</carica>")
            End Select
            xmlDoc &= ("      </legale-rappresentante>")

            xmlDoc &= ("   </impresa>")
        End If

        'OGGETTO DELL'ISTANZA
        xmlDoc &= ("   <oggetto-comunicazione>" & XML_EncodeText(gIstanza.Oggetto, False) & "</oggetto-comunicazione>")

        'DICHIARANTE
        xmlDoc &= ("   <dichiarante qualifica=""TITOLARE"">")
        ' The declarant is always taken from LegaleRappresentante with the fixed qualifica
        ' TITOLARE, in both the persona fisica and the impresa branch.
        xmlDoc &= ("	     <cognome>" & XML_EncodeText(gIstanza.LegaleRappresentante.Cognome, False) & "</cognome>")
        xmlDoc &= ("	     <nome>" & XML_EncodeText(gIstanza.LegaleRappresentante.Nome, False) & "</nome>")
        xmlDoc &= ("      <codice-fiscale>" & gIstanza.LegaleRappresentante.CodiceFiscale & "</codice-fiscale>")
        xmlDoc &= ("   </dichiarante>")

        'Il Riquadro oggetto e allegati non si compila (forzato a EMPTY)

        xmlDoc &= "</intestazione>"

        '--------------------------------------------------------------------------------------------------------------
        xmlDoc &= "<struttura>"

        ' This is the only XML_EncodeText call that passes True, and its value goes inside an
        ' attribute rather than into element text.
        xmlDoc &= ("   <modulo nome=""" & XML_EncodeText(gIstanza.Oggetto, True) & """>")

        'XML
        xmlDoc &= ("      <distinta-modello-attivita nome-file=""" & mDistintaProcedimento.NomeFileAllegato & """>")
        xmlDoc &= ("         <descrizione>" & XML_EncodeText(mDistintaProcedimento.Descrizione, False) & "</descrizione>")
        xmlDoc &= ("         <nome-file-originale>" & XML_EncodeText(CoreFunctions.GetFileName(mDistintaProcedimento.NomeFileOriginale, False), False) & "</nome-file-originale>")
        xmlDoc &= ("         <mime>" & ModUtils.GetFileContentType(mDistintaProcedimento.NomeFileOriginale) & "</mime>")

        ' The tracciato is nested inside the distinta and carries only its ZIP name and MIME type,
        ' with no description or original name.
        xmlDoc &= ("         <tracciato-xml nome-file=""" & mTracciatoXml.NomeFileAllegato & """>")
        xmlDoc &= ("            <mime>" & ModUtils.GetFileContentType(mTracciatoXml.NomeFileOriginale) & "</mime>")
        xmlDoc &= ("         </tracciato-xml>")

        xmlDoc &= ("      </distinta-modello-attivita>")

        'RIEPILOGO AUA
        xmlDoc &= ("      <documento-allegato nome-file=""" & mRiepilogoPraticaSuap.NomeFileAllegato & """>")
        ' The summary lists itself as an attachment, under the same NomeFileAllegato that
        ' WriteUploadZipRegistrazione later gives its ZIP entry.
        xmlDoc &= ("         <descrizione>" & XML_EncodeText(mRiepilogoPraticaSuap.Descrizione, False) & "</descrizione>")
        xmlDoc &= ("         <nome-file-originale>" & XML_EncodeText(CoreFunctions.GetFileName(mRiepilogoPraticaSuap.NomeFileOriginale, False), False) & "</nome-file-originale>")
        xmlDoc &= ("         <mime>" & ModUtils.GetFileContentType(mRiepilogoPraticaSuap.NomeFileOriginale) & "</mime>")
        xmlDoc &= ("      </documento-allegato>")

        'RIEPILOGO SUE
        If (mRiepilogoSUE.NomeFileOriginale <> "" AndAlso CoreFunctions.FileExists(mRiepilogoSUE.NomeFileOriginale)) Then
            ' The SUE entry is written only when its path is non-empty and the file exists, which
            ' is the same test the ZIP step applies, so the XML lists it exactly when the archive
            ' contains it.
            xmlDoc &= ("      <documento-allegato nome-file=""" & mRiepilogoSUE.NomeFileAllegato & """>")
            xmlDoc &= ("         <descrizione>" & XML_EncodeText(mRiepilogoSUE.Descrizione, False) & "</descrizione>")
            xmlDoc &= ("         <nome-file-originale>" & XML_EncodeText(CoreFunctions.GetFileName(mRiepilogoSUE.NomeFileOriginale, False), False) & "</nome-file-originale>")
            xmlDoc &= ("         <mime>" & ModUtils.GetFileContentType(mRiepilogoSUE.NomeFileOriginale) & "</mime>")
            xmlDoc &= ("      </documento-allegato>")
        End If

        'Altri allegati
        If (Not mAllegati Is Nothing AndAlso mAllegati.Count > 0) Then
            ' Unlike the SUE summary, these attachments are listed with no check that their files
            ' exist.
            For i As Integer = 0 To mAllegati.Count - 1
                xmlDoc &= ("      <documento-allegato nome-file=""" & mAllegati.Item(i).NomeFileAllegato & """>")
                xmlDoc &= ("         <descrizione>" & XML_EncodeText(mAllegati.Item(i).Descrizione, False) & "</descrizione>")
                xmlDoc &= ("         <nome-file-originale>" & XML_EncodeText(CoreFunctions.GetFileName(mAllegati.Item(i).NomeFileOriginale, False), False) & "</nome-file-originale>")
                xmlDoc &= ("         <mime>" & ModUtils.GetFileContentType(mAllegati.Item(i).NomeFileOriginale) & "</mime>")
                xmlDoc &= ("      </documento-allegato>")
            Next i
        End If

        xmlDoc &= ("   </modulo>")

        '--------------------------------------------------------------------------------------------------------------
        xmlDoc &= "</struttura>"
        xmlDoc &= "</ps:riepilogo-pratica-suap>"

        ' Overwrites any earlier summary at this path. WriteAllText writes UTF-8 without a BOM by
        ' default, which matches the encoding declared on the first line of the XML.
        IO.File.WriteAllText(mRiepilogoPraticaSuap.NomeFileOriginale, xmlDoc)

    End Sub

    ''' <summary>
    ''' Returns the full path of the archive it creates, &lt;AreaIstanza&gt;\Invio
    ''' MUTA\&lt;CodicePratica&gt;.ZIP.
    ''' </summary>
    Private Function WriteUploadZipRegistrazione() As String
        Dim areaZip As String = My.Computer.FileSystem.CombinePath(gIstanza.AreaIstanza, "Invio MUTA")
        If Not My.Computer.FileSystem.DirectoryExists(areaZip) Then
            My.Computer.FileSystem.CreateDirectory(areaZip)
        End If

        ' The archive name depends only on CodicePratica, so a second run for the same practice
        ' deletes the earlier archive and rebuilds it from scratch.
        Dim path As String = System.IO.Path.Combine(areaZip, gIstanza.CodicePratica & ".ZIP")
        If (CoreFunctions.FileExists(path)) Then
            CoreFunctions.FileDelete(path)
        End If

        Dim s As New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(System.IO.File.Create(path))
        ' Level 9 is SharpZipLib's maximum Deflate compression.
        s.SetLevel(9)

        Dim OriginalFile As FileStream
        Dim NewFile As Byte()

        'XML
        If (mTracciatoXml.NomeFileOriginale <> "" AndAlso CoreFunctions.FileExists(mTracciatoXml.NomeFileOriginale)) Then
            ' Reads the whole file into one buffer sized to its length. For example, a 1000-byte
            ' file gives ReDim NewFile(999), which is 1000 elements.
            OriginalFile = System.IO.File.OpenRead(mTracciatoXml.NomeFileOriginale)
            ReDim NewFile(CInt(OriginalFile.Length - 1))
            OriginalFile.Read(NewFile, 0, NewFile.Length)

            Dim newEntry As New ICSharpCode.SharpZipLib.Zip.ZipEntry(mTracciatoXml.NomeFileAllegato)
            newEntry.DateTime = Date.Now
            ' The entry's size is taken from the stream length before the stream is closed and
            ' before PutNextEntry. Entries are added in this order: tracciato, distinta, other
            ' attachments, summary, SUE.
            newEntry.Size = OriginalFile.Length

            OriginalFile.Close()

            ' PutNextEntry opens the entry header, and the following Write sends that file's bytes
            ' compressed into it.
            s.PutNextEntry(newEntry)
            s.Write(NewFile, 0, NewFile.Length)
        End If

        'PDF Distinta
        If (mDistintaProcedimento.NomeFileOriginale <> "" AndAlso CoreFunctions.FileExists(mDistintaProcedimento.NomeFileOriginale)) Then
            OriginalFile = System.IO.File.OpenRead(mDistintaProcedimento.NomeFileOriginale)
            ReDim NewFile(CInt(OriginalFile.Length - 1))
            OriginalFile.Read(NewFile, 0, NewFile.Length)

            Dim newEntry As New ICSharpCode.SharpZipLib.Zip.ZipEntry(mDistintaProcedimento.NomeFileAllegato)
            newEntry.DateTime = Date.Now
            newEntry.Size = OriginalFile.Length

            OriginalFile.Close()

            s.PutNextEntry(newEntry)
            s.Write(NewFile, 0, NewFile.Length)
        End If

        'Altri allegati
        If (Not mAllegati Is Nothing AndAlso mAllegati.Count > 0) Then
            For i As Integer = 0 To mAllegati.Count - 1
                ' No existence check is made here, so every mAllegati path must point to a
                ' readable file or OpenRead throws partway through building the archive.
                OriginalFile = System.IO.File.OpenRead(mAllegati.Item(i).NomeFileOriginale)
                ReDim NewFile(CInt(OriginalFile.Length - 1))
                OriginalFile.Read(NewFile, 0, NewFile.Length)

                Dim newEntry As New ICSharpCode.SharpZipLib.Zip.ZipEntry(mAllegati.Item(i).NomeFileAllegato)
                newEntry.DateTime = Date.Now
                newEntry.Size = OriginalFile.Length

                OriginalFile.Close()

                s.PutNextEntry(newEntry)
                s.Write(NewFile, 0, NewFile.Length)
            Next i
        End If

        'Riepilogo pratica SUAP
        If (mRiepilogoPraticaSuap.NomeFileOriginale <> "" AndAlso CoreFunctions.FileExists(mRiepilogoPraticaSuap.NomeFileOriginale)) Then
            ' The summary is included only if WriteRiepilogoPraticaSuap has already written it to
            ' this path.
            OriginalFile = System.IO.File.OpenRead(mRiepilogoPraticaSuap.NomeFileOriginale)
            ReDim NewFile(CInt(OriginalFile.Length - 1))
            OriginalFile.Read(NewFile, 0, NewFile.Length)

            Dim newEntry As New ICSharpCode.SharpZipLib.Zip.ZipEntry(mRiepilogoPraticaSuap.NomeFileAllegato)
            newEntry.DateTime = Date.Now
            newEntry.Size = OriginalFile.Length

            OriginalFile.Close()

            s.PutNextEntry(newEntry)
            s.Write(NewFile, 0, NewFile.Length)
        End If

        'PDF Riepilogo SUE
        If (mRiepilogoSUE.NomeFileOriginale <> "" AndAlso CoreFunctions.FileExists(mRiepilogoSUE.NomeFileOriginale)) Then
            OriginalFile = System.IO.File.OpenRead(mRiepilogoSUE.NomeFileOriginale)
            ReDim NewFile(CInt(OriginalFile.Length - 1))
            OriginalFile.Read(NewFile, 0, NewFile.Length)

            Dim newEntry As New ICSharpCode.SharpZipLib.Zip.ZipEntry(mRiepilogoSUE.NomeFileAllegato)
            newEntry.DateTime = Date.Now
            newEntry.Size = OriginalFile.Length

            OriginalFile.Close()

            s.PutNextEntry(newEntry)
            s.Write(NewFile, 0, NewFile.Length)
        End If

        If (s IsNot Nothing) Then
            ' Finish writes the ZIP central directory, and the archive cannot be read without it.
            ' Close then releases the file so the returned path can be used.
            s.Finish()
            s.Close()
            s.Dispose()
            s = Nothing
        End If

        ' The summary is deleted only after the archive is closed, so its copy inside the ZIP is
        ' the only one left. A second call to this method would therefore package no summary
        ' unless WriteRiepilogoPraticaSuap runs again first.
        If (mRiepilogoPraticaSuap.NomeFileOriginale <> "" AndAlso CoreFunctions.FileExists(mRiepilogoPraticaSuap.NomeFileOriginale)) Then
            'Cancello il vecchio riepilogo AUASuap generato che non ha più senso mantenere
            CoreFunctions.FileDelete(mRiepilogoPraticaSuap.NomeFileOriginale)
        End If

        Return path
    End Function

#End Region

End Class
