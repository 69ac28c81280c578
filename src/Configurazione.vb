Imports System.IO
Imports Brividor.Solo1.Core

''' <summary>
''' The plug-in's settings. The Shared part is copied from the host by every action; the rest is the
''' plug-in's own configuration, kept in IntegrazioneAUA.xml in the host's application folder.
''' </summary>
Friend Class Configurazione

    Public Shared Property VisualStyle As String = ""
    Public Shared Property ApplicationFolder As String = ""
    Public Shared Property TipoDatabase As String = ""
    Public Shared Property ConnectionString As String = ""
    Public Shared Property DocumentsFolder As String = ""
    Public Shared Property SpatialReferenceID As Integer = 0
    Public Shared Property SHPFolder As String = ""
    Public Shared Property User As String = ""
    Public Shared Property Password As String = ""

    Public Property ServiceEndPoint As String = ""
    Public Property ConsumerKey As String = ""
    Public Property ConsumerSecret As String = ""
    Public Property CodiceFiscale As String = ""
    Public Property AllegaPraticaCompleta As Boolean = False
    ''' <summary>One sending office for each configured municipality.</summary>
    Public Property EntiDefiniti As New List(Of TipoEnte)
    ''' <summary>The office of the practice's municipality, set by SetEnteMittente.</summary>
    Public EnteMittente As TipoEnte

    ''' <summary>A new configuration; CaricaConfigurazione reads the saved one once the host's folder is known.</summary>
    Public Shared Function Load() As Configurazione
        Return New Configurazione()
    End Function

    Friend Shared ReadOnly Property FileConfigurazione As String
        Get
            Return Path.Combine(ApplicationFolder, gPluginName & ".xml")
        End Get
    End Property

    ''' <summary>Reads the saved settings; with no file yet the defaults stand. False, after showing the error, when the file can't be read.</summary>
    Public Function CaricaConfigurazione() As Boolean
        Try
            ServiceEndPoint = ""
            ConsumerKey = ""
            ConsumerSecret = ""
            CodiceFiscale = ""
            AllegaPraticaCompleta = False
            EntiDefiniti = New List(Of TipoEnte)
            If Not File.Exists(FileConfigurazione) Then Return True

            Dim root As XmlElement = XML_GetDocument(File.ReadAllText(FileConfigurazione)).DocumentElement
            ServiceEndPoint = XML_GetNode(root, "ServiceEndPoint").InnerText
            ConsumerKey = XML_GetNode(root, "ConsumerKey").InnerText
            ConsumerSecret = XML_GetNode(root, "ConsumerSecret").InnerText
            CodiceFiscale = XML_GetNode(root, "CodiceFiscale").InnerText
            AllegaPraticaCompleta = Boolean.Parse(XML_GetNode(root, "AllegaPraticaCompleta").InnerText)
            For Each nodo As XmlElement In XML_GetNode(root, "EntiDefiniti").ChildNodes
                EntiDefiniti.Add(New TipoEnte With {
                    .CodiceComune = XML_GetAttribute(nodo, "CodiceComune").Value,
                    .Denominazione = XML_GetAttribute(nodo, "Denominazione").Value,
                    .CodiceAOO = XML_GetAttribute(nodo, "CodiceAOO").Value,
                    .CodiceAmministrazione = XML_GetAttribute(nodo, "CodiceAmministrazione").Value,
                    .IdentificativoSUAP = XML_GetAttribute(nodo, "IdentificativoSUAP").Value,
                    .EmailPEC = XML_GetAttribute(nodo, "EmailPEC").Value})
            Next
            Return True
        Catch ex As Exception
            MostraErrore(ex, New StackTrace(True), "", MsgBoxStyle.Exclamation, "")
            Return False
        End Try
    End Function

    ''' <summary>Writes the settings; False, after showing the error, when they can't be written.</summary>
    Public Function SalvaConfigurazione() As Boolean
        Try
            Dim doc As XmlDocument = XML_NewDocument()
            Dim root As XmlElement = XML_AddNodeWithNamespace(doc, doc, "", "", "Configurazione")
            XML_AddNodeWithNamespace(doc, root, "", "", "ServiceEndPoint", ServiceEndPoint)
            XML_AddNodeWithNamespace(doc, root, "", "", "ConsumerKey", ConsumerKey)
            XML_AddNodeWithNamespace(doc, root, "", "", "ConsumerSecret", ConsumerSecret)
            XML_AddNodeWithNamespace(doc, root, "", "", "CodiceFiscale", CodiceFiscale)
            XML_AddNodeWithNamespace(doc, root, "", "", "AllegaPraticaCompleta", AllegaPraticaCompleta.ToString())
            Dim enti As XmlElement = XML_AddNodeWithNamespace(doc, root, "", "", "EntiDefiniti")
            For Each ente As TipoEnte In EntiDefiniti
                Dim nodo As XmlElement = XML_AddNodeWithNamespace(doc, enti, "", "", "Ente")
                nodo.SetAttribute("CodiceComune", ente.CodiceComune)
                nodo.SetAttribute("Denominazione", ente.Denominazione)
                nodo.SetAttribute("CodiceAOO", ente.CodiceAOO)
                nodo.SetAttribute("CodiceAmministrazione", ente.CodiceAmministrazione)
                nodo.SetAttribute("IdentificativoSUAP", ente.IdentificativoSUAP)
                nodo.SetAttribute("EmailPEC", ente.EmailPEC)
            Next
            doc.Save(FileConfigurazione)
            Return True
        Catch ex As Exception
            MostraErrore(ex, New StackTrace(True), "", MsgBoxStyle.Exclamation, "")
            Return False
        End Try
    End Function

    ''' <summary>Takes the office configured for the municipality; with none, an empty office.</summary>
    Public Sub SetEnteMittente(CodiceComune As String)
        EnteMittente = New TipoEnte
        For Each ente As TipoEnte In EntiDefiniti
            If String.Equals(ente.CodiceComune, CodiceComune, StringComparison.OrdinalIgnoreCase) Then
                EnteMittente = ente
                Exit For
            End If
        Next
    End Sub

End Class
