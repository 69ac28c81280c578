Module ModUtils

#Region "Variabili"

    ''' <summary>
    ''' Cache of lowercase extension to MIME type, filled on the first GetFileContentType call.
    ''' </summary>
    Private mContentTypes As New Dictionary(Of String, String)

#End Region 'Variabili

#Region "Basic Functions"

    ''' <summary>Formatta una stringa data in data breve (no ora)</summary>
    Function DateToShortDateString(ByVal sData As String) As String
        Dim sRet As String = ""

        Try
            ' Null, empty or non-date input returns an empty string. Both IsDate and the short
            ' date format follow the current culture.
            If Not (sData Is Nothing) AndAlso sData <> "" AndAlso IsDate(sData) Then
                sRet = CDate(sData).ToShortDateString()
            End If
        Catch ex As Exception
            'nulla
        End Try

        Return sRet
    End Function

    ''' <summary>Posiziona il form al centro della dialog</summary>
    Sub FormCenterDialog(ByRef oForm As System.Windows.Forms.Form, Optional ByVal xp As Integer = -1, Optional ByVal yp As Integer = -1)
        Dim pPoint As New Point
        Dim c() As System.Windows.Forms.Control = Nothing
        Dim ctrlOk As System.Windows.Forms.Control = Nothing
        Dim ctrlAnnulla As System.Windows.Forms.Control = Nothing

        ' Any failing statement is skipped and the next one runs. If cmdannulla is not found, the
        ' two resize lines fail and the form keeps its size.
        On Error Resume Next

        'cerco il controllo per ridimensionare
        c = oForm.Controls.Find("cmdok", True)
        If c.Length > 0 Then
            ctrlOk = c(0)
        End If

        c = oForm.Controls.Find("cmdannulla", True)
        If c.Length > 0 Then
            ctrlAnnulla = c(0)
        End If

        'dimensiono la maschera al contenuto
        oForm.Height = ctrlAnnulla.Top + ctrlAnnulla.Height + 8 + (oForm.Height - oForm.ClientRectangle.Height)
        oForm.Width = ctrlAnnulla.Left + ctrlAnnulla.Width + 8 + (oForm.Width - oForm.ClientRectangle.Width)

        If xp < 0 And yp < 0 Then
            ' The form is centred only when both coordinates are negative. The division yields a
            ' Double that is rounded on assignment, so a 1920 wide working area and a 400 wide
            ' form give X = 760.
            pPoint.X = (My.Computer.Screen.WorkingArea.Width - oForm.Width) / 2
            pPoint.Y = (My.Computer.Screen.WorkingArea.Height - oForm.Height) / 2
        Else
            pPoint.X = xp
            pPoint.Y = yp
        End If

        'effettuo l'assegnazione di queste proprietà in una sola istruzione in modo autonomo
        'in quanto qui ci potrebbero essere degli errori non bloccanti
        oForm.Location = pPoint
    End Sub

    ''' <summary>Restituisce il mimeType per FileName</summary>
    Public Function GetFileContentType(ByVal FileName As String) As String
        Dim sExt As String, sRet As String

        ' The table is filled only while empty. Add throws on a repeated key, so each extension
        ' may appear only once in this list.
        If mContentTypes.Count = 0 Then
            mContentTypes.Add("bmp", "image/bmp")
            mContentTypes.Add("gif", "image/gif")
            mContentTypes.Add("jpeg", "image/jpeg")
            mContentTypes.Add("jpg", "image/jpeg")
            mContentTypes.Add("png", "image/png")
            mContentTypes.Add("tif", "image/tiff")
            mContentTypes.Add("tiff", "image/tiff")

            mContentTypes.Add("doc", "application/msword")
            mContentTypes.Add("docx", "application/vnd.openxmlformats-officedocument.wordprocessingml.document")
            mContentTypes.Add("pdf", "application/pdf")
            mContentTypes.Add("p7c", "application/pkcs7-mime")
            mContentTypes.Add("p7m", "application/pkcs7-mime")
            mContentTypes.Add("p7s", "application/pkcs7-signature")
            mContentTypes.Add("p10", "application/pkcs10")
            mContentTypes.Add("ppt", "application/vnd.ms-powerpoint")
            mContentTypes.Add("pptx", "application/vnd.openxmlformats-officedocument.presentationml.presentation")
            mContentTypes.Add("xlsx", "application/vnd.openxmlformats-officedocument.spreadsheetml.sheet")
            mContentTypes.Add("xls", "application/vnd.ms-excel")
            mContentTypes.Add("csv", "text/csv")
            mContentTypes.Add("xml", "text/xml")
            mContentTypes.Add("txt", "text/plain")
            mContentTypes.Add("zip", "application/zip")
            mContentTypes.Add("7z", "application/x-7z-compressed")

            mContentTypes.Add("ogg", "application/ogg")
            mContentTypes.Add("mp3", "audio/mpeg")
            mContentTypes.Add("wma", "audio/x-ms-wma")
            mContentTypes.Add("wav", "audio/x-wav")
            mContentTypes.Add("wmv", "video/x-ms-wmv")

            mContentTypes.Add("swf", "application/x-shockwave-flash")
            mContentTypes.Add("avi", "video/avi")
            mContentTypes.Add("mp4", "video/mp4")
            mContentTypes.Add("mpeg", "video/mpeg")
            mContentTypes.Add("mpg", "video/mpeg")
            mContentTypes.Add("qt", "video/quicktime")
        End If

        ' Keys are lowercase, so the extension is lowered before lookup. An unknown or missing
        ' extension falls back to application/octet-stream.
        sExt = Brividor.Solo1.Core.CoreFunctions.GetFileExt(FileName).ToLower()
        Dim sTmp As String = Nothing
        mContentTypes.TryGetValue(sExt, sTmp)
        If String.IsNullOrWhiteSpace(sTmp) Then
            sRet = "application/octet-stream"
        Else
            sRet = sTmp
        End If

        Return sRet
    End Function


    ''' <summary>
    ''' Restituisce l'estensione di FileName (se presente).
    ''' <para>Tiene conto del doppio file p7m, in questo caso considera l'estensione sul secondo nome
    ''' Nel caso un pdf sia firmato (tutto diventa p7m es. DocumentoCompleto.pdf.p7m) verifica che non sia un Mda (Es. DocumentoCompleto.Mda.pdfp7m) </para>
    ''' </summary>
    Public Function GetFileExtension(ByVal FileName As String) As String
        Dim nPos As Integer, nPos2 As Integer
        Dim sRet As String = ""

        nPos = InStrRev(FileName, ".")
        If nPos > 0 Then
            'l'estensione c'è
            sRet = Mid(FileName, nPos + 1)

            'gestisco il p7m
            If sRet.ToLower() = "p7m" Then
                'rimuovo anche l'estensione reale del file originario
                nPos2 = InStrRev(FileName, ".", nPos - 1)
                Dim nPosSepDir As Integer = InStrRev(FileName, "\", nPos - 1)
                ' A dot before the last backslash belongs to a folder name, so only a dot inside
                ' the file name counts. For example dir.x\doc.p7m keeps just p7m, while
                ' doc.pdf.p7m gives pdf.p7m.
                If nPos2 > 0 AndAlso nPos2 > nPosSepDir Then
                    'se la seconda occorrenza è precedente al separatore di directory significa che non c'è
                    'cerco quindi eventuali mda.pdf.p7m, verificando che la parte intermedia non sia la stringa 'Mda'
                    If Mid(FileName, nPos2 + 1, nPos - nPos2 - 1).ToUpper() <> "MDA" Then
                        sRet = Mid(FileName, nPos2 + 1)
                    End If
                End If
            End If

        End If

        Return sRet
    End Function

    ''' <summary>Restituisce il nome dell'allegato troncanto allo stretto necessario</summary>
    Function GetNomeAllegato(ByVal NomeOriginale As String) As String
        Dim sRet As String
        Dim sExt As String
        Dim sNome As String

        sNome = Brividor.Solo1.Core.CoreFunctions.GetFileName(NomeOriginale, False)
        sExt = GetExtAllegato(sNome)

        ' The extension and its dot are removed before shortening, so only the name part is
        ' limited to 30 characters and it may start with a digit. "Relazione tecnica finale.pdf"
        ' becomes "Relazione_tecnica_finale.pdf"; a name with no extension gets no dot.
        sRet = GetSegnalibro(sNome.Substring(0, sNome.Length - sExt.Length - IIf(sExt = "", 0, 1)), 30, True)
        If sExt <> "" Then sRet &= "."
        sRet &= sExt

        Return sRet
    End Function

    ''' <summary> Restituisce l'estensione di FileName (se presente)</summary>
    Function GetExtAllegato(ByVal FileName As String) As String
        Dim nPos As Integer, sRet As String

        sRet = ""
        nPos = InStrRev(FileName, ".")
        If nPos > 0 Then
            'l'estensione c'è
            sRet = Mid(FileName, nPos + 1)
            'gestisco il p7m
            If sRet.ToLower() = "p7m" Then
                'rimuovo anche l'estensione reale del file originario
                nPos = InStrRev(FileName, ".", nPos - 1)
                'rimuovo anche l'estensione reale del file originario
                If nPos > 0 Then
                    ' Unlike GetFileExtension, no folder or Mda check is made here: a.pdf.p7m
                    ' gives pdf.p7m, and any earlier dot in the string is used.
                    sRet = Mid(FileName, nPos + 1)
                End If

            End If

        End If
        GetExtAllegato = sRet

    End Function

    ''' <summary>Restituisce il Segnalibro di una stringa:
    ''' <para>Stringa      la stringa da cui ricavare il Segnalibro</para>
    ''' <para>MaxLength    Il numero massimo Lunghezza del Segnalibro, default mette liscivata</para>
    ''' <para>StartWithNumber Se consente di iniziare con una cifra, default NO</para></summary>
    Function GetSegnalibro(ByVal Stringa As String, Optional ByVal MaxLength As Integer = 0, Optional ByVal StartWithNumber As Boolean = False) As String
        Dim s As String, sRet As String
        Dim i As Integer, c As String, nPos As Integer

        sRet = ""
        s = ""
        nPos = -1
        'devo partire con una lettera, eventuali numeri iniziali vanno scartati se nn permessi
        'eventuali caratteri accentati vengono convertite nel corrispondente non accentata
        'si acettano solo caratteri ASCII o numeriici e il carattere underscore, gli altri caratteri vengono scartati
        'gli spazi vengono sostituiti con underscore

        'determino il punto inziale (primo carattere alfabetico)
        For i = 0 To Stringa.Length - 1
            c = Stringa.Substring(i, 1)
            'controlli validi sull'inizio di stringa
            If (c >= "a" AndAlso c <= "z") OrElse (c >= "A" AndAlso c <= "Z") Then
                nPos = i
                Exit For
            End If
            'se inizio con un numero è consentito?
            If (c >= "0" AndAlso c <= "9") Then
                If StartWithNumber Then
                    nPos = i
                    Exit For
                End If
            End If
        Next

        If nPos >= 0 Then
            For i = nPos To Stringa.Length - 1
                c = Stringa.Substring(i, 1)
                Select Case c
                    Case "a" To "z", "A" To "Z", "0" To "9", "_"
                        s &= c
                        'verifico la lunghezza
                        If MaxLength > 0 AndAlso s.Length >= MaxLength Then
                            'raggiunta la lunghezza massima
                            Exit For
                        End If

                    Case "à", "á"
                        s &= "a"

                    Case "è", "é"
                        s &= "e"

                    Case "ì", "í"
                        s &= "i"

                    Case "ò", "ó"
                        s &= "o"

                    Case "ù", "ú"
                        s &= "u"

                    Case " "
                        'lo trasformo in underscore
                        s &= "_"

                    Case Else
                        'carattere non conosciuto, lo scarto

                End Select

            Next

        End If

        ' Accented letters and spaces are appended without the length check in the loop, so the
        ' text can exceed MaxLength there and is cut here.
        If MaxLength <= 0 OrElse s.Length <= MaxLength Then
            sRet = s
        Else
            sRet = s.Substring(0, MaxLength)
        End If

        Return sRet
    End Function

    ''' <summary>Restituisce la data (estratta da GetNowString) nel formato ISO 8601 YYYY-MM-DD</summary>
    Function GetDateAsISO8601(ByVal DataDaConvertire As String) As String
        Dim sRet As String

        sRet = ""
        If DataDaConvertire <> "" Then
            'FORMATO 12/11/2019
            sRet = DataDaConvertire.Substring(6, 4) & "-" & DataDaConvertire.Substring(3, 2) & "-" & DataDaConvertire.Substring(0, 2)
        End If
        Return sRet
    End Function

    ''' <summary>
    ''' Returns the offset of the first occurrence of the UTF-8 bytes of sTesto in oBuffer, or -1
    ''' when it does not occur.
    ''' </summary>
    Function GetIndexOf(oBuffer() As Byte, ByVal sTesto As String) As Integer
        Dim nByte() As Byte = System.Text.UTF8Encoding.UTF8.GetBytes(sTesto)
        Dim nRet As Integer = -1

        'ciclo la l'array di byte fino a quando ho trovato la prima occorrenza
        For i As Integer = 0 To oBuffer.Length - nByte.Length
            'se trovao la prima occorrenza
            If oBuffer(i) = nByte(0) Then
                Dim bTrovato As Boolean = True
                'begin check value
                For j As Integer = 0 To nByte.Length - 1
                    If oBuffer(i + j) <> nByte(j) Then
                        bTrovato = False
                        Exit For
                    End If
                Next
                'end check value
                If bTrovato Then
                    nRet = i
                    Exit For
                End If
            End If

        Next

        'qui c'è il valore
        Return nRet

    End Function

    Function GetStringBase64(ByVal Testo As String) As String
        ' The text is encoded as UTF-8 before Base64; for example "AUA" gives "QVVB".
        Return Convert.ToBase64String(System.Text.UTF8Encoding.UTF8.GetBytes(Testo))
    End Function
    ''' <summary>Legge il file e ne restituisce l'array di bytes</summary>
    Function GetFileByteArray(FileName As String) As Byte()
        Dim oBuffer() As Byte = Nothing

        ' Returns Nothing when the file does not exist, so callers must check the result before
        ' use.
        If My.Computer.FileSystem.FileExists(FileName) Then
            Using oFile As New System.IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read)
                Dim oBinary As New System.IO.BinaryReader(oFile)
                oBuffer = oBinary.ReadBytes(oFile.Length)
                oFile.Close()
            End Using
        End If

        Return oBuffer
    End Function

    ''' <summary>Legge il file e ne restituisce il valore Base64</summary>
    Function GetFileBase64(ByVal FileName As String) As String

        ' There is no existence check here, so a missing file raises an exception to the caller.
        Using oFile As New System.IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read)
            Dim oBinary As New System.IO.BinaryReader(oFile)
            Dim oBuffer() As Byte = oBinary.ReadBytes(oFile.Length)
            oFile.Close()
            Return Convert.ToBase64String(oBuffer)
        End Using

    End Function

    Function GetTipoRichiesta() As String
        Dim sRet As String = ""

        ' Any other value of gTipoRichiesta yields an empty string.
        Select Case gTipoRichiesta
            Case TipoRichiesta.Registrazione
                sRet = "Registrazione"

            Case TipoRichiesta.Integrazione
                sRet = "Integrazione"

            Case TipoRichiesta.Chiusura
                sRet = "Chiusura"
        End Select
        Return sRet
    End Function
    Function GetVersione() As String
        Dim i As Integer
        Dim sRet As String = ""

        For i = 0 To My.Application.Info.LoadedAssemblies.Count - 1
            Dim sParti As String() = My.Application.Info.LoadedAssemblies.Item(i).FullName.Split(",")
            Dim sNomeAssembly As String = sParti(0)
            ' FullName has the form Name, Version=..., Culture=..., so the second comma-separated
            ' part holds the version after the equals sign.
            Dim sVersione As String = sParti(1).Split("=")(1)
            ' The name comparison ignores case. An empty string is returned if the plug-in
            ' assembly is not among the loaded assemblies.
            If sNomeAssembly.ToLower() = gPluginName.ToLower() Then
                'trovato
                sRet = sVersione
                Exit For
            End If
        Next

        Return sRet
    End Function
    ''' <summary>Apre il manuale in rete, attraverso il browser std</summary>
    Sub OpenHelp()
        ' If the browser cannot be started, the error is ignored and nothing is shown.
        On Error Resume Next
        System.Diagnostics.Process.Start("http://www.manuali-online.example/solo1/integrazione-aua")
    End Sub

#End Region 'Basic Functions

End Module
