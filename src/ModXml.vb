Imports System.Xml

Module ModXml
#Region "XML"

    ''' <summary>Restituisce l'XmlDocument inizializzato assieme al nodo root</summary>
    Function XML_GetDocument(ByVal XmlToLoad As String) As XmlDocument
        Dim oDocument As XmlDocument

        oDocument = New XmlDocument()
        ' This is set before LoadXml so that no external DTD or entity is resolved while loading.
        ' Malformed input still raises an XmlException to the caller.
        oDocument.XmlResolver = Nothing
        oDocument.LoadXml(XmlToLoad)

        Return oDocument
    End Function

    ''' <summary>Crea una nuova istanza di XmlDocument</summary>
    Public Function XML_NewDocument() As XmlDocument
        Dim oDeclaration As XmlDeclaration
        Dim oDocument As XmlDocument

        oDocument = New XmlDocument
        ' The declaration carries no encoding or standalone value, so it is written with version
        ' 1.0 only. It must stay the first child, added before the root element.
        oDeclaration = oDocument.CreateXmlDeclaration("1.0", Nothing, Nothing)
        oDocument.AppendChild(oDeclaration)

        Return oDocument
    End Function

    ''' <summary>Restituisce l'attributo Attributename in ParentNode se presente</summary>
    Public Function XML_GetAttribute(ByVal oParentNode As XmlElement, ByVal AttributeName As String) As XmlAttribute
        Dim oRet As XmlAttribute = Nothing

        For Each oAttribute As XmlAttribute In oParentNode.Attributes()
            ' The match is case-insensitive on the full name, prefix included. The first match
            ' wins, and Nothing means the attribute is absent.
            If oAttribute.Name.ToLower() = AttributeName.ToLower() Then
                'qui l'ho trovato
                oRet = oAttribute
                Exit For
            End If
        Next

        Return oRet
    End Function

    ''' <summary>Restituisce il Nodo Xml se presente in oParentNode</summary>
    Public Function XML_GetNode(ByVal oParentNode As XmlElement, ByVal NodeName As String) As XmlNode
        Dim oRet As XmlNode = Nothing

        If Not oParentNode Is Nothing AndAlso NodeName <> "" Then
            For Each oNode As XmlNode In oParentNode.ChildNodes
                ' Only elements are matched, ignoring both prefix and case, and the first matching
                ' child is returned. The result is Nothing when the parent is Nothing or the name
                ' is empty.
                If TypeOf oNode Is XmlElement AndAlso XML_GetNodeName(oNode).ToLower() = NodeName.ToLower() Then
                    'qui l'ho trovato
                    oRet = oNode
                    Exit For
                End If
            Next
        End If

        Return oRet
    End Function

    ''' <summary>Restituisce il nome del Nodo senza il prefisso DelNome (se presente)</summary>
    Public Function XML_GetNodeName(ByVal oNode As XmlElement) As String
        Dim sRet As String

        ' Only the prefix is dropped: ns:Item gives Item.
        If oNode.Name.Contains(":") Then
            sRet = oNode.Name.Substring(oNode.Name.IndexOf(":") + 1)
        Else
            sRet = oNode.Name
        End If

        Return sRet
    End Function

    ''' <summary>Restituisce il Nodo xml Aggiungendolo al Node dato, il nuovo Nodo è popolato se va.text (es.  &lt;Prefix:NodeName>NodeText&lt;/Prefix:NodeName> )
    ''' <para> Se Prefix = "", non ne viene applicato nessuno, allora verrà creato il nodo così: &lt; NodeName > NodeText &lt;/ NodeName > )</para>
    ''' </summary>
    Public Function XML_AddNodeWithNamespace(ByVal oDocument As XmlDocument, ByVal oParentNode As XmlNode, ByVal Prefix As String, ByVal NameSpaceUri As String, ByVal NodeName As String, Optional ByVal NodeText As String = "") As XmlElement
        Dim oChild As XmlElement, oText As XmlText

        oChild = oDocument.CreateElement(Prefix, NodeName, NameSpaceUri)
        oParentNode.AppendChild(oChild)

        ' With empty text no text node is added, so the element is written empty.
        If NodeText <> "" Then
            oText = oDocument.CreateTextNode(NodeText)
            oChild.AppendChild(oText)
        End If

        Return oChild
    End Function


    ''' <summary>Restituisce il testo tradotto in modo da poterlo mettere in Xml, ovvero aggio eventuali che sovrascrivono caratteri, consentendone un corretto utilizzo
    ''' <para>RimuoviDoppiApici lo rimuove se true</para>
    ''' </summary>
    Public Function XML_EncodeText(ByVal XmlText As String, Optional ByVal RimuoviDoppiApici As Boolean = False) As String
        Dim sRet As String = XmlText

        If sRet <> "" Then
            ' The ampersand is replaced first, otherwise the entities produced for < and > would
            ' be escaped again. For example a<b & c becomes a&lt;b &amp; c.
            sRet = sRet.Replace("&", "&amp;")
            sRet = sRet.Replace("<", "&lt;")
            sRet = sRet.Replace(">", "&gt;")
            If RimuoviDoppiApici Then
                ' Double quotes are removed rather than escaped, and only when requested.
                sRet = sRet.Replace(Chr(34), "")
            End If
        End If

        'imposto il risultato
        XML_EncodeText = sRet
    End Function
#End Region 'XML
End Module
