' Stand-in for the host's plug-in contracts (Brividor.Solo1.PlugIn): what a plug-in implements and
' what the host hands it.

Namespace Brividor.Solo1.PlugIn

    ''' <summary>Where the host shows a plug-in menu.</summary>
    Public Enum enumTarget
        MainMenuTools
        MainMenuIstanzeComunicazioni
    End Enum

    ''' <summary>The host's proxy settings. Mode: 0 none, 1 automatic, 2 manual.</summary>
    Public Class ProxySettings
        Public Property Mode As Integer
        Public Property Address As String = ""
        Public Property Port As String = ""
        Public Property Username As String = ""
        Public Property Password As String = ""
    End Class

    ''' <summary>What the host hands a plug-in: database, folders, user and proxy.</summary>
    Public Interface IAppHost
        ReadOnly Property VisualStyle As String
        ReadOnly Property ApplicationFolder As String
        ReadOnly Property TipoDatabase As String
        ReadOnly Property ConnectionString As String
        ReadOnly Property DocumentsFolder As String
        ReadOnly Property SpatialReferenceID As Integer
        ReadOnly Property SHPFolder As String
        ReadOnly Property User As String
        ReadOnly Property Password As String
        ReadOnly Property Proxy As ProxySettings
    End Interface

    Public Interface ISolo1Plugin
        ReadOnly Property Name As String
        Property Path As String
        Property AppHost As IAppHost
        ReadOnly Property Menus As List(Of PluginMenu)
    End Interface

    Public Class ExecuteInputArgs
        ''' <summary>The id of the object the command runs on (for a practice, istanza.oidistanza).</summary>
        Public Property TargetId As Integer
    End Class

    Public Interface ISolo1Action
        Function Execute(e As ExecuteInputArgs) As Boolean
        Property Plugin As ISolo1Plugin
        ''' <summary>True when the host must reload its data after the command.</summary>
        ReadOnly Property ReloadData As Boolean
    End Interface

    Public Class PluginCommand
        Public Property Text As String = ""
        Public Property Tooltip As String = ""
        Public Property Icon As Image
        Public Property Action As ISolo1Action
        Public Property InsertSeparator As Boolean
        Public Property ChildCommands As List(Of PluginCommand)
    End Class

    Public Class PluginMenu
        Public Property Command As PluginCommand
        Public Property Target As enumTarget
        Public Property ShowInMenu As Boolean
        Public Property ShowInToolbar As Boolean
    End Class

End Namespace
