' Test helpers: the world the plug-in runs in (the stand-in database reloaded with its sample data, a
' fresh copy of the documents folder, the plug-in's settings and the MUTA stand-in on 127.0.0.1), and
' a script that answers the modal dialogs a command opens.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports Brividor.IntegrazioneAUA
Imports Brividor.Solo1.PlugIn
Imports Npgsql
Imports Solo1Host
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Ambiente

    Public Const ConsumerKey As String = "chiave-test"
    Public Const ConsumerSecret As String = "segreto-test"

    Public ReadOnly ConnectionString As String = "Host=127.0.0.1;Port=" & If(Environment.GetEnvironmentVariable("PGPORT"), "55432") & ";Username=postgres;Database=solo1"
    Public ReadOnly Radice As String = TrovaRadice()
    Public Muta As MUTA.MutaServer
    Public Cartella As String

    Private Function TrovaRadice() As String
        Dim dir As String = New Uri(GetType(Ambiente).Assembly.CodeBase).LocalPath
        While Not File.Exists(Path.Combine(dir, "stubs", "db", "schema.sql"))
            dir = Path.GetDirectoryName(dir)
        End While
        Return dir
    End Function

    Private Function AvviaMuta() As MUTA.MutaServer
        Dim libero As New TcpListener(IPAddress.Loopback, 0)
        libero.Start()
        Dim port As Integer = CType(libero.LocalEndpoint, IPEndPoint).Port
        libero.Stop()
        Dim server As New MUTA.MutaServer(port, ConsumerKey, ConsumerSecret)
        server.Start()
        Return server
    End Function

    ''' <summary>The area of practice 1 in this test's documents folder.</summary>
    Public ReadOnly Property AreaIstanza1 As String
        Get
            Return Path.Combine(Cartella, "documenti", "Istanze", "P00000001", "I00000001")
        End Get
    End Property

    ''' <summary>
    ''' Starts a new MUTA stand-in, reloads the sample database and documents, saves the plug-in's settings (the MUTA stand-in and
    ''' an office for Milano) and returns the plug-in as the host joins it.
    ''' </summary>
    Public Function Prepara(Optional praticaCompleta As Boolean = False) As PluginAUA
        If Muta IsNot Nothing Then Muta.Stop()
        Muta = AvviaMuta()
        Using conn As New NpgsqlConnection(ConnectionString)
            conn.Open()
            Using cmd As New NpgsqlCommand(File.ReadAllText(Path.Combine(Radice, "stubs", "db", "schema.sql")) & File.ReadAllText(Path.Combine(Radice, "stubs", "db", "data.sql")), conn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Cartella = Path.Combine(Path.GetTempPath(), "aua-test-" & Guid.NewGuid().ToString("N"))
        Copia(Path.Combine(Radice, "stubs", "db", "documenti"), Path.Combine(Cartella, "documenti"))
        Directory.CreateDirectory(Path.Combine(Cartella, "applicazione"))

        Dim host As New AppHost With {.TipoDatabase = "PostgreSQL", .ConnectionString = ConnectionString,
            .ApplicationFolder = Path.Combine(Cartella, "applicazione"), .DocumentsFolder = Path.Combine(Cartella, "documenti"), .User = "test", .Proxy = New ProxySettings()}
        Configurazione.ApplicationFolder = host.ApplicationFolder
        With gConfigurazione
            .CaricaConfigurazione()
            .ServiceEndPoint = Muta.BaseAddress
            .ConsumerKey = ConsumerKey
            .ConsumerSecret = ConsumerSecret
            .CodiceFiscale = "RSSMRA70A01F205X"
            .AllegaPraticaCompleta = praticaCompleta
            .EntiDefiniti.Add(New TipoEnte With {.CodiceComune = "F205", .Denominazione = "SUAP Comune di Milano", .CodiceAOO = "SUAP_MI",
                .CodiceAmministrazione = "c_f205", .IdentificativoSUAP = "1234", .EmailPEC = "suap@pec.example.it"})
            .SalvaConfigurazione()
        End With
        Return New PluginAUA With {.Path = Cartella, .AppHost = host}
    End Function

    Private Sub Copia(da As String, a As String)
        Directory.CreateDirectory(a)
        For Each f As String In Directory.GetFiles(da)
            File.Copy(f, Path.Combine(a, Path.GetFileName(f)))
        Next
        For Each d As String In Directory.GetDirectories(da)
            Copia(d, Path.Combine(a, Path.GetFileName(d)))
        Next
    End Sub

    ''' <summary>The command with that text, from the plug-in's menus.</summary>
    Public Function Comando(plugin As PluginAUA, testo As String) As PluginCommand
        Return plugin.Menus.SelectMany(Function(m) m.Command.ChildCommands).First(Function(c) c.Text = testo)
    End Function

    ''' <summary>A button of the form by name, for those the form keeps Protected.</summary>
    Public Function Pulsante(form As Form, nome As String) As Button
        Return DirectCast(form.Controls.Find(nome, True)(0), Button)
    End Function

    ''' <summary>The practice's parameters by bookmark, read straight from the database.</summary>
    Public Function Parametri(oidIstanza As Integer) As Dictionary(Of String, String)
        Dim valori As New Dictionary(Of String, String)
        Using conn As New NpgsqlConnection(ConnectionString)
            conn.Open()
            Using cmd As New NpgsqlCommand("SELECT p.segnalibro, i.valoreparametro FROM ist_parametro i JOIN proc_parametro p ON p.oidproc_parametro = i.oidproc_parametro WHERE i.oidistanza = @id", conn)
                cmd.Parameters.AddWithValue("id", oidIstanza)
                Using reader = cmd.ExecuteReader()
                    While reader.Read()
                        valori(reader.GetString(0)) = If(reader.IsDBNull(1), "", reader.GetString(1))
                    End While
                End Using
            End Using
        End Using
        Return valori
    End Function

End Module

''' <summary>
''' Runs a command on a UI thread and answers what it opens: each step waits for its form to be on
''' top, then acts on it. Every message box and service error on the way is recorded and closed.
''' </summary>
Friend Class Copione

    Private ReadOnly mPassi As New List(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Public ReadOnly Messaggi As New List(Of String)
    Private mUltimo As String = ""

    ''' <summary>When a form of type T is on top and pronto holds, runs azione on it once.</summary>
    Public Function Quando(Of T As Form)(azione As Action(Of T), Optional pronto As Func(Of T, Boolean) = Nothing) As Copione
        mPassi.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(f) TypeOf f Is T AndAlso (pronto Is Nothing OrElse pronto(DirectCast(f, T))),
            Sub(f) azione(DirectCast(f, T))))
        Return Me
    End Function

    ''' <summary>Clicks Invia on the detail dialog once its data check has let it.</summary>
    Public Function Invia() As Copione
        Return Quando(Of frmRichiestaDettaglio)(Sub(f) f.cmdOK.PerformClick(), Function(f) f.cmdOK.Enabled)
    End Function

    ''' <summary>Closes the detail dialog once an accepted message has turned Annulla into Chiudi.</summary>
    Public Function Chiudi() As Copione
        Return Quando(Of frmRichiestaDettaglio)(Sub(f) f.cmdAnnulla.PerformClick(), Function(f) f.cmdAnnulla.Text = "Chiudi")
    End Function

    ''' <summary>Runs corpo on a new UI thread, in the host's Italian culture, and returns its result once every dialog it opened is closed.</summary>
    Public Function Esegui(corpo As Func(Of Boolean)) As Boolean
        Dim risultato As Boolean
        Dim errore As Exception = Nothing
        Dim thread As New Thread(
            Sub()
                Dim timer As New Windows.Forms.Timer With {.Interval = 50}
                AddHandler timer.Tick, AddressOf Tick
                timer.Start()
                Try
                    risultato = corpo()
                Catch ex As Exception
                    errore = ex
                Finally
                    timer.Stop()
                    timer.Dispose()
                End Try
            End Sub)
        thread.SetApartmentState(ApartmentState.STA)
        thread.CurrentCulture = New Globalization.CultureInfo("it-IT")
        thread.Start()
        If Not thread.Join(TimeSpan.FromSeconds(30)) Then
            Throw New TimeoutException("Dialogo ancora aperto: " & mUltimo & "; messaggi: " & String.Join(" | ", Messaggi))
        End If
        If errore IsNot Nothing Then Throw New Exception("Errore nel comando", errore)
        Assert.True(mPassi.Count = 0, "Passi non eseguiti: " & mPassi.Count & "; messaggi: " & String.Join(" | ", Messaggi))
        Return risultato
    End Function

    ''' <summary>Runs the command's action on the practice, as the host does.</summary>
    Public Function Esegui(comando As PluginCommand, oidIstanza As Integer) As Boolean
        Return Esegui(Function() comando.Action.Execute(New ExecuteInputArgs With {.TargetId = oidIstanza}))
    End Function

    Private Sub Tick(sender As Object, e As EventArgs)
        Try
            Rispondi()
        Catch ex As Exception
            Messaggi.Add("Errore del copione: " & ex.ToString())
        End Try
    End Sub

    Private Sub Rispondi()
        ' A message box is not among the open forms: it is found as the active one.
        Dim sopra As Form = Form.ActiveForm
        If sopra Is Nothing OrElse sopra.GetType().Name <> "MessageBoxForm" Then sopra = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso Not f.IsDisposed)
        If sopra Is Nothing Then Return
        mUltimo = sopra.GetType().Name & " """ & sopra.Text & """"
        If sopra.GetType().Name = "MessageBoxForm" Then
            Messaggi.Add(CStr(sopra.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(sopra)))
            sopra.DialogResult = DialogResult.OK
        ElseIf TypeOf sopra Is frmServiceError Then
            Messaggi.Add(DirectCast(sopra, frmServiceError).labError2.Text)
            sopra.DialogResult = DialogResult.Cancel
        ElseIf mPassi.Count > 0 AndAlso mPassi(0).Key(sopra) Then
            Dim passo = mPassi(0)
            mPassi.RemoveAt(0)
            ' Posted, not run here: the timer stays silent while its Tick runs, and the step may open
            ' modal dialogs of its own.
            sopra.BeginInvoke(passo.Value, sopra)
        End If
    End Sub

End Class
