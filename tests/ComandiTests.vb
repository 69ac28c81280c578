Imports System.IO
Imports Brividor.IntegrazioneAUA
Imports Brividor.Solo1.PlugIn
Imports ICSharpCode.SharpZipLib.Zip
Imports Xunit

''' <summary>Each job of the plug-in, run as the host runs it.</summary>
Public Class ComandiTests

    <Fact>
    Public Sub IlHostTrovaDueMenuConIComandiLegatiAlleAzioni()
        Dim plugin As PluginAUA = Prepara()
        Dim menus As List(Of PluginMenu) = plugin.Menus

        Assert.Equal(New enumTarget() {enumTarget.MainMenuTools, enumTarget.MainMenuIstanzeComunicazioni}, menus.Select(Function(m) m.Target).ToArray())
        Assert.Equal({"Configura"}, menus(0).Command.ChildCommands.Select(Function(c) c.Text))
        Assert.Equal({"Registrazione...", "Integrazione/Parere...", "Chiusura..."}, menus(1).Command.ChildCommands.Select(Function(c) c.Text))
        For Each voce In menus.SelectMany(Function(m) m.Command.ChildCommands)
            Assert.Same(plugin, voce.Action.Plugin)
            Assert.NotNull(voce.Icon)
        Next
        Assert.IsType(Of PluginAUA.IstanzaComunicazioneEnteChiusura)(menus(1).Command.ChildCommands(2).Action)
    End Sub

    <Fact>
    Public Sub RegistrazioneCostruisceLArchivioLoInviaESalvaICodici()
        Dim plugin As PluginAUA = Prepara()
        Dim dettaglio As frmRichiestaDettaglio = Nothing
        Dim copione As New Copione()
        copione.Quando(Of frmRichiestaDettaglio)(
            Sub(f)
                dettaglio = f
                f.GridAllegatiRegistrazione.AddItem(New Object() {Path.Combine(AreaIstanza1, "Allegati", "Relazione tecnica.pdf"), "Relazione tecnica.pdf", "Relazione"})
                f.cmdOK.PerformClick()
            End Sub, Function(f) f.cmdOK.Enabled).
            Quando(Of frmRichiestaDettaglio)(Sub(f) f.cmdAnnulla.PerformClick(), Function(f) f.cmdAnnulla.Text = "Chiudi")

        Assert.True(copione.Esegui(Comando(plugin, "Registrazione..."), 1))

        Assert.Equal({"Comunicazione effettuata con successo."}, copione.Messaggi)
        Dim valori = Parametri(1)
        Assert.Matches("^01234567890-\d{8}-\d{4}$", valori("codice_pratica"))
        Assert.Equal("MUTA-0000001", valori("codice_muta"))
        Assert.EndsWith("|Registrazione|COMUNICAZIONE_RICEVUTA|Pratica registrata", valori("interoperabilita"))
        Assert.False(dettaglio.cmdOK.Visible)
        Assert.False(dettaglio.GridAllegatiRegistrazione.Enabled)

        Dim codice As String = valori("codice_pratica")
        Using zip As New ZipFile(Path.Combine(AreaIstanza1, "Invio MUTA", codice & ".ZIP"))
            Assert.Equal({codice & ".001.MDA.XML", codice & ".001.MDA.PDF.P7M", codice & ".002.PDF", codice & ".SUAP.XML", codice & ".PDF.P7M"},
                         zip.Cast(Of ZipEntry)().Select(Function(z) z.Name))
        End Using
        Assert.False(File.Exists(Path.Combine(AreaIstanza1, "Invio MUTA", codice & ".SUAP.XML")))
    End Sub

End Class
