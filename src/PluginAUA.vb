' Adds an AUA integration menu set to the host application. It has one configuration command and
' three commands that open a request dialog for the selected instance in registration, integration
' or closure mode. The host reads Menus, which builds new command trees whose actions each hold a
' back-reference to this plugin. When a command runs, its action reaches the host through
' Plugin.AppHost and first copies the host's database, folder, credential and proxy settings into
' the shared Configurazione and Proxy state. The three instance actions then load the instance,
' load the configuration, pick the sending municipality, check the registration state and set the
' shared gTipoRichiesta before showing frmRichiestaDettaglio.
Imports Brividor.Solo1.PlugIn
Imports Brividor.Solo1.Core
Imports System.Diagnostics

Public Class PluginAUA
  Implements ISolo1Plugin

  ''' <summary>
  ''' Backing store for AppHost; it stays Nothing until the host assigns it, and every action's
  ''' Execute dereferences it through Plugin.AppHost.
  ''' </summary>
  Private mAppHost As IAppHost = Nothing

  Public ReadOnly Property Name() As String Implements ISolo1Plugin.Name
    Get
      Return "Integrazione AUA"
    End Get
  End Property

  Public Property Path As String Implements ISolo1Plugin.Path

  Public Property AppHost As IAppHost Implements ISolo1Plugin.AppHost
    Get
      Return mAppHost
    End Get
    Set(value As IAppHost)
      mAppHost = value
    End Set
  End Property

  ''' <summary>
  ''' Action behind the Configura command: it copies host settings into the shared configuration and
  ''' opens frmConfig, without reading the target id in e.
  ''' </summary>
  Public Class ConfiguraAction
    Implements ISolo1Action
    Public Function Execute(ByVal e As Solo1.PlugIn.ExecuteInputArgs) As Boolean Implements ISolo1Action.Execute
      ' Stays False on an exception or a cancelled dialog; only DialogResult.OK sets it to True.
      Dim result As Boolean = False

      Try
        ' Plugin is set by Menus when the action is created; if Plugin or its AppHost is Nothing
        ' this line throws, the Catch reports it and the method returns False.
        With Plugin.AppHost
          ' An empty host style leaves the current Configurazione.VisualStyle as it was instead of
          ' blanking it.
          If .VisualStyle <> "" Then Configurazione.VisualStyle = .VisualStyle
          ' The remaining settings are copied unconditionally, so each run overwrites whatever an
          ' earlier run or another action stored in the shared Configurazione.
          Configurazione.ApplicationFolder = .ApplicationFolder
          Configurazione.TipoDatabase = .TipoDatabase
          Configurazione.ConnectionString = .ConnectionString
          Configurazione.DocumentsFolder = .DocumentsFolder
          Configurazione.SpatialReferenceID = .SpatialReferenceID
          Configurazione.SHPFolder = .SHPFolder
          Configurazione.User = .User
          Configurazione.Password = .Password
          ' Proxy values are only refreshed when the host supplies a proxy object; with Nothing,
          ' the Proxy settings from any earlier run stay in effect.
          If Not .Proxy Is Nothing Then
            Proxy.ProxyMode = .Proxy.Mode
            Proxy.ProxyAddress = .Proxy.Address
            Proxy.ProxyPort = .Proxy.Port
            Proxy.ProxyUsername = .Proxy.Username
            Proxy.ProxyPassword = .Proxy.Password
          End If
        End With

        ' Using disposes the modal form once ShowDialog returns, whatever the dialog result.
        Using frm As New frmConfig()
          If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            result = True
          End If
        End Using
      Catch ex As Exception
        ' The exception is not rethrown, so after the message the host only sees a False result.
        MostraErrore(ex, New StackTrace(True), "", MsgBoxStyle.Exclamation, "")
      End Try

      Return result
    End Function

    Public Property Plugin As ISolo1Plugin Implements ISolo1Action.Plugin

    Public ReadOnly Property ReloadData() As Boolean Implements ISolo1Action.ReloadData
      Get
        ' The host is told no data reload is needed after configuring.
        Return False
      End Get
    End Property
  End Class

  ''' <summary>
  ''' Registration action: it proceeds only for an instance that has a municipality code, whose
  ''' municipality is configured, and which has no practice code yet.
  ''' </summary>
  Public Class IstanzaComunicazioneEnteRegistrazione
    Implements ISolo1Action

    Public Function Execute(ByVal e As Solo1.PlugIn.ExecuteInputArgs) As Boolean Implements ISolo1Action.Execute
      Dim result As Boolean = False

      Try
        With Plugin.AppHost
          If .VisualStyle <> "" Then Configurazione.VisualStyle = .VisualStyle
          Configurazione.ApplicationFolder = .ApplicationFolder
          Configurazione.TipoDatabase = .TipoDatabase
          Configurazione.ConnectionString = .ConnectionString
          Configurazione.DocumentsFolder = .DocumentsFolder
          Configurazione.SpatialReferenceID = .SpatialReferenceID
          Configurazione.SHPFolder = .SHPFolder
          Configurazione.User = .User
          Configurazione.Password = .Password
          If Not .Proxy Is Nothing Then
            Proxy.ProxyMode = .Proxy.Mode
            Proxy.ProxyAddress = .Proxy.Address
            Proxy.ProxyPort = .Proxy.Port
            Proxy.ProxyUsername = .Proxy.Username
            Proxy.ProxyPassword = .Proxy.Password
          End If
        End With

        ' The checks below read gIstanza, so loading the instance for the host's TargetId must
        ' come first; a False result ends the method without any message from here.
        If Not ModSolo1.CaricaDatiIstanza(e.TargetId) Then Return False
        ' Must run before SetEnteMittente and the EnteMittente test, which both read
        ' gConfigurazione.
        If Not gConfigurazione.CaricaConfigurazione Then Return False

        ' Called before the empty-code test, so it also runs when CodiceComune is empty; the
        ' Denominazione test below is what rejects a municipality with no configured sender.
        gConfigurazione.SetEnteMittente(gIstanza.CodiceComune)

        ' The first failing check shows a warning and returns False without opening the dialog.
        ' Example: an instance whose CodicePratica is already filled gets a message listing its
        ' practice and AUA codes, and is not registered again.
        If gIstanza.CodiceComune = "" Then
          MessageBox.Show("Non è definito il comune dell'istanza '" & gIstanza.CodiceIstanza & "'", "Autorizzazione Unica Ambientale - Registrazione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
          Return False
        ElseIf gConfigurazione.EnteMittente.Denominazione = "" Then
          MessageBox.Show("Il comune '" & gIstanza.CodiceComune & "' dell'istanza '" & gIstanza.CodiceIstanza & "' non è stato configurato", "Autorizzazione Unica Ambientale - Registrazione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
          Return False
        ElseIf gIstanza.CodicePratica <> "" Then
          MessageBox.Show("L'istanza '" & gIstanza.CodiceIstanza & "' è già stata registrata:" & ControlChars.CrLf & "Codice pratica = " & gIstanza.CodicePratica & ControlChars.CrLf & "Codice AUA = " & gIstanza.CodiceMUTA, "Autorizzazione Unica Ambientale - Registrazione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
          Return False
        End If


        ' Set before the dialog is constructed, so the shared request kind is already
        ' Registrazione when frmRichiestaDettaglio starts; the three instance actions differ only
        ' in this value, the captions and the practice-code test.
        gTipoRichiesta = TipoRichiesta.Registrazione
        Using frm As New frmRichiestaDettaglio()
          If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            result = True
          End If
        End Using

      Catch ex As Exception
        MostraErrore(ex, New StackTrace(True), "", MsgBoxStyle.Exclamation, "")
      End Try

      Return result
    End Function

    Public Property Plugin As ISolo1Plugin Implements ISolo1Action.Plugin

    Public ReadOnly Property ReloadData() As Boolean Implements ISolo1Action.ReloadData
      Get
        ' Unlike ConfiguraAction, the host is asked to reload its data after this action.
        Return True
      End Get
    End Property
  End Class

  ''' <summary>
  ''' Integration action: same flow as registration, but it requires the instance to be registered
  ''' already.
  ''' </summary>
  Public Class IstanzaComunicazioneEnteIntegrazione
    Implements ISolo1Action

    Public Function Execute(ByVal e As Solo1.PlugIn.ExecuteInputArgs) As Boolean Implements ISolo1Action.Execute
      Dim result As Boolean = False

      Try
        With Plugin.AppHost
          If .VisualStyle <> "" Then Configurazione.VisualStyle = .VisualStyle
          Configurazione.ApplicationFolder = .ApplicationFolder
          Configurazione.TipoDatabase = .TipoDatabase
          Configurazione.ConnectionString = .ConnectionString
          Configurazione.DocumentsFolder = .DocumentsFolder
          Configurazione.SpatialReferenceID = .SpatialReferenceID
          Configurazione.SHPFolder = .SHPFolder
          Configurazione.User = .User
          Configurazione.Password = .Password
          If Not .Proxy Is Nothing Then
            Proxy.ProxyMode = .Proxy.Mode
            Proxy.ProxyAddress = .Proxy.Address
            Proxy.ProxyPort = .Proxy.Port
            Proxy.ProxyUsername = .Proxy.Username
            Proxy.ProxyPassword = .Proxy.Password
          End If
        End With

        If Not ModSolo1.CaricaDatiIstanza(e.TargetId) Then Return False
        If Not gConfigurazione.CaricaConfigurazione Then Return False

        gConfigurazione.SetEnteMittente(gIstanza.CodiceComune)

        ' The last test is inverted relative to registration: an empty CodicePratica means the
        ' instance was never registered, so integration is refused.
        If gIstanza.CodiceComune = "" Then
          MessageBox.Show("Non è definito il comune dell'istanza '" & gIstanza.CodiceIstanza & "'", "Autorizzazione Unica Ambientale - Integrazione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
          Return False
        ElseIf gConfigurazione.EnteMittente.Denominazione = "" Then
          MessageBox.Show("Il comune '" & gIstanza.CodiceComune & "' dell'istanza '" & gIstanza.CodiceIstanza & "' non è stato configurato", "Autorizzazione Unica Ambientale - Integrazione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
          Return False
        ElseIf gIstanza.CodicePratica = "" Then
          MessageBox.Show("L'istanza '" & gIstanza.CodiceIstanza & "' non è stata registrata", "Autorizzazione Unica Ambientale - Integrazione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
          Return False
        End If

        gTipoRichiesta = TipoRichiesta.Integrazione
        Using frm As New frmRichiestaDettaglio()
          If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            result = True
          End If
        End Using

      Catch ex As Exception
        MostraErrore(ex, New StackTrace(True), "", MsgBoxStyle.Exclamation, "")
      End Try

      Return result
    End Function

    Public Property Plugin As ISolo1Plugin Implements ISolo1Action.Plugin

    Public ReadOnly Property ReloadData() As Boolean Implements ISolo1Action.ReloadData
      Get
        Return True
      End Get
    End Property
  End Class

  ''' <summary>
  ''' Closure action: same preconditions as integration, including a non-empty CodicePratica, and it
  ''' sets TipoRichiesta.Chiusura before the dialog.
  ''' </summary>
  Public Class IstanzaComunicazioneEnteChiusura
    Implements ISolo1Action

    Public Function Execute(ByVal e As Solo1.PlugIn.ExecuteInputArgs) As Boolean Implements ISolo1Action.Execute
      Dim result As Boolean = False

      Try
        With Plugin.AppHost
          If .VisualStyle <> "" Then Configurazione.VisualStyle = .VisualStyle
          Configurazione.ApplicationFolder = .ApplicationFolder
          Configurazione.TipoDatabase = .TipoDatabase
          Configurazione.ConnectionString = .ConnectionString
          Configurazione.DocumentsFolder = .DocumentsFolder
          Configurazione.SpatialReferenceID = .SpatialReferenceID
          Configurazione.SHPFolder = .SHPFolder
          Configurazione.User = .User
          Configurazione.Password = .Password
          If Not .Proxy Is Nothing Then
            Proxy.ProxyMode = .Proxy.Mode
            Proxy.ProxyAddress = .Proxy.Address
            Proxy.ProxyPort = .Proxy.Port
            Proxy.ProxyUsername = .Proxy.Username
            Proxy.ProxyPassword = .Proxy.Password
          End If
        End With

        If Not ModSolo1.CaricaDatiIstanza(e.TargetId) Then Return False
        If Not gConfigurazione.CaricaConfigurazione Then Return False

        gConfigurazione.SetEnteMittente(gIstanza.CodiceComune)

        If gIstanza.CodiceComune = "" Then
          MessageBox.Show("Non è definito il comune dell'istanza '" & gIstanza.CodiceIstanza & "'", "Autorizzazione Unica Ambientale - Chiusura", MessageBoxButtons.OK, MessageBoxIcon.Warning)
          Return False
        ElseIf gConfigurazione.EnteMittente.Denominazione = "" Then
          MessageBox.Show("Il comune '" & gIstanza.CodiceComune & "' dell'istanza '" & gIstanza.CodiceIstanza & "' non è stato configurato", "Autorizzazione Unica Ambientale - Chiusura", MessageBoxButtons.OK, MessageBoxIcon.Warning)
          Return False
        ElseIf gIstanza.CodicePratica = "" Then
          MessageBox.Show("L'istanza '" & gIstanza.CodiceIstanza & "' non è stata registrata", "Autorizzazione Unica Ambientale - Chiusura", MessageBoxButtons.OK, MessageBoxIcon.Warning)
          Return False
        End If

        gTipoRichiesta = TipoRichiesta.Chiusura
        Using frm As New frmRichiestaDettaglio()
          If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            result = True
          End If
        End Using

      Catch ex As Exception
        MostraErrore(ex, New StackTrace(True), "", MsgBoxStyle.Exclamation, "")
      End Try

      Return result
    End Function

    Public Property Plugin As ISolo1Plugin Implements ISolo1Action.Plugin

    Public ReadOnly Property ReloadData() As Boolean Implements ISolo1Action.ReloadData
      Get
        Return True
      End Get
    End Property
  End Class



  ''' <summary>
  ''' Builds a fresh menu tree on every read, creating new action objects and new bitmaps from the
  ''' icon resources each time.
  ''' </summary>
  Public ReadOnly Property Menus() As List(Of PluginMenu) Implements ISolo1Plugin.Menus
    Get
      Dim cmdConfigura As New PluginCommand() With {
        .Text = "Configura",
        .Tooltip = "Configura",
        .Icon = My.Resources.ico_config.ToBitmap()
      }
      ' Passing Me as Plugin is what lets the action reach AppHost later in Execute.
      cmdConfigura.Action = New ConfiguraAction() With {.Plugin = Me}

      Dim rootConfigura As New PluginCommand() With {
        .InsertSeparator = True,
        .Text = "Integrazione AUA",
        .Tooltip = "",
        .Icon = My.Resources.ico_IntegrazioneAUA.ToBitmap()
      }

      rootConfigura.ChildCommands = New List(Of PluginCommand)
      rootConfigura.ChildCommands.Add(cmdConfigura)

      ' The configuration root is shown both in the Tools menu and on the toolbar.
      Dim menuConfigura As New PluginMenu() With {
        .Command = rootConfigura,
        .Target = enumTarget.MainMenuTools,
        .ShowInMenu = True,
        .ShowInToolbar = True
      }

      Dim cmdRegistrazione As New PluginCommand() With {
        .Text = "Registrazione...",
        .Tooltip = "Inserimento di una nuova pratica",
        .Icon = My.Resources.ico_IntegrazioneAUA.ToBitmap()
      }
      cmdRegistrazione.Action = New IstanzaComunicazioneEnteRegistrazione() With {.Plugin = Me}

      Dim cmdIntegrazione As New PluginCommand() With {
        .Text = "Integrazione/Parere...",
        .Tooltip = "Trasmissione nuovi atti",
        .Icon = My.Resources.ico_IntegrazioneAUA.ToBitmap()
      }
      cmdIntegrazione.Action = New IstanzaComunicazioneEnteIntegrazione() With {.Plugin = Me}

      Dim cmdChiusura As New PluginCommand() With {
        .Text = "Chiusura...",
        .Tooltip = "Chiusura della pratica",
        .Icon = My.Resources.ico_IntegrazioneAUA.ToBitmap()
      }
      cmdChiusura.Action = New IstanzaComunicazioneEnteChiusura() With {.Plugin = Me}

      ' Second root, with the same text and icon as the configuration root, placed under the
      ' instances/communications menu; its children appear in the order added: registration,
      ' integration, closure.
      Dim rootIstanzaComunicazioneEnte As New PluginCommand() With {
        .InsertSeparator = True,
        .Text = "Integrazione AUA",
        .Tooltip = "",
        .Icon = My.Resources.ico_IntegrazioneAUA.ToBitmap()
      }

      rootIstanzaComunicazioneEnte.ChildCommands = New List(Of PluginCommand)
      rootIstanzaComunicazioneEnte.ChildCommands.Add(cmdRegistrazione)
      rootIstanzaComunicazioneEnte.ChildCommands.Add(cmdIntegrazione)
      rootIstanzaComunicazioneEnte.ChildCommands.Add(cmdChiusura)

      Dim menuIstanzaComunicazioneEnte As New PluginMenu() With {
        .Command = rootIstanzaComunicazioneEnte,
        .Target = enumTarget.MainMenuIstanzeComunicazioni,
        .ShowInMenu = True,
        .ShowInToolbar = True
      }
      ' The initializer order fixes what the host receives: the Tools menu first, then the
      ' instance menu.
      Return New List(Of PluginMenu) From {menuConfigura, menuIstanzaComunicazioneEnte}
    End Get
  End Property

End Class
