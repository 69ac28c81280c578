' Stand-in for the host program: creates the plug-in, hands it an IAppHost read from App.config,
' builds its menus and runs a command on the practice id typed in the window.
' Usage: MONO_IOMAP=all mono Solo1Host.exe   (under a display; the database must be running)
Imports System.Configuration
Imports Brividor.IntegrazioneAUA
Imports Brividor.Solo1.PlugIn

Public Class AppHost
    Implements IAppHost

    Public Property VisualStyle As String = "" Implements IAppHost.VisualStyle
    Public Property ApplicationFolder As String = "" Implements IAppHost.ApplicationFolder
    Public Property TipoDatabase As String = "PostgreSQL" Implements IAppHost.TipoDatabase
    Public Property ConnectionString As String = "" Implements IAppHost.ConnectionString
    Public Property DocumentsFolder As String = "" Implements IAppHost.DocumentsFolder
    Public Property SpatialReferenceID As Integer Implements IAppHost.SpatialReferenceID
    Public Property SHPFolder As String = "" Implements IAppHost.SHPFolder
    Public Property User As String = "" Implements IAppHost.User
    Public Property Password As String = "" Implements IAppHost.Password
    Public Property Proxy As ProxySettings Implements IAppHost.Proxy

    ''' <summary>The host's settings from App.config; the application folder is made if missing.</summary>
    Public Shared Function FromSettings() As AppHost
        Dim settings = ConfigurationManager.AppSettings
        Dim host As New AppHost With {
            .TipoDatabase = settings("TipoDatabase"),
            .ConnectionString = settings("ConnectionString"),
            .ApplicationFolder = settings("ApplicationFolder"),
            .DocumentsFolder = settings("DocumentsFolder"),
            .User = settings("User")}
        IO.Directory.CreateDirectory(host.ApplicationFolder)
        Return host
    End Function
End Class

Public Class frmHost
    Inherits Form

    Private ReadOnly mPlugin As ISolo1Plugin
    Private ReadOnly txtIstanza As New TextBox With {.Left = 130, .Top = 64, .Width = 80, .Text = "1"}
    Private ReadOnly labEsito As New Label With {.Left = 12, .Top = 100, .Width = 460, .Height = 40}

    Public Sub New(plugin As ISolo1Plugin)
        mPlugin = plugin
        Text = "Solo1 (esempio di host) - " & plugin.Name
        ClientSize = New Size(480, 150)
        Dim menu As New MenuStrip()
        Dim strumenti As New ToolStripMenuItem("Strumenti")
        Dim istanze As New ToolStripMenuItem("Istanze e comunicazioni")
        Dim toolbar As New ToolStrip()
        For Each pluginMenu As PluginMenu In plugin.Menus
            Dim target As ToolStripMenuItem = If(pluginMenu.Target = enumTarget.MainMenuTools, strumenti, istanze)
            If pluginMenu.ShowInMenu Then
                If pluginMenu.Command.InsertSeparator AndAlso target.DropDownItems.Count > 0 Then target.DropDownItems.Add(New ToolStripSeparator())
                target.DropDownItems.Add(Voce(pluginMenu.Command))
            End If
            If pluginMenu.ShowInToolbar Then toolbar.Items.Add(Voce(pluginMenu.Command, New ToolStripDropDownButton()))
        Next
        menu.Items.AddRange({strumenti, istanze})
        Controls.Add(New Label With {.Left = 12, .Top = 67, .Width = 115, .Text = "Istanza (oidistanza):"})
        Controls.AddRange({txtIstanza, labEsito, toolbar, menu})
        MainMenuStrip = menu
    End Sub

    ''' <summary>A menu entry for the command, its children below it; clicking it runs the action.</summary>
    Private Function Voce(command As PluginCommand, Optional item As ToolStripDropDownItem = Nothing) As ToolStripDropDownItem
        If item Is Nothing Then item = New ToolStripMenuItem()
        item.Text = command.Text
        item.ToolTipText = command.Tooltip
        item.Image = command.Icon
        If command.ChildCommands IsNot Nothing Then
            For Each child As PluginCommand In command.ChildCommands
                If child.InsertSeparator Then item.DropDownItems.Add(New ToolStripSeparator())
                item.DropDownItems.Add(Voce(child))
            Next
        End If
        If command.Action IsNot Nothing Then AddHandler item.Click, Sub() Esegui(command)
        Return item
    End Function

    Private Sub Esegui(command As PluginCommand)
        Dim id As Integer
        If Not Integer.TryParse(txtIstanza.Text, id) Then
            MessageBox.Show("Indicare l'id numerico dell'istanza.", Text)
            Return
        End If
        Dim ok As Boolean = command.Action.Execute(New ExecuteInputArgs With {.TargetId = id})
        labEsito.Text = command.Text & " sull'istanza " & id & ": " & If(ok, "eseguito", "non eseguito") &
                        If(ok AndAlso command.Action.ReloadData, " (dati ricaricati)", "")
    End Sub
End Class

Module Program
    <STAThread>
    Sub Main()
        ' The host runs on an Italian desktop: the practices' dates are dd/MM/yyyy text.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("it-IT")
        Application.EnableVisualStyles()
        Dim plugin As New PluginAUA With {
            .Path = IO.Path.GetDirectoryName(GetType(PluginAUA).Assembly.Location),
            .AppHost = AppHost.FromSettings()}
        Application.Run(New frmHost(plugin))
    End Sub
End Module
