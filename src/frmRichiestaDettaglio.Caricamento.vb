' Sets up and runs the request detail dialog, whose layout and contents depend on gTipoRichiesta.
' Load flags the form as loading, shows one of three panels, puts the buttons under it and
' restores the last window position. It then fills the practice and sender fields and, for a
' Registrazione, searches the instance area for the xml record and the signed files. The first
' Activated after Load clears the flag and enables OK from the data check, and FormClosed saves
' the position for the next Load. The file pickers share OpenFileDialog1 and keep a display path
' in each textbox's Text and the full path in its Tag, which the delete buttons clear together.
Imports System.IO
Imports Janus.Windows.GridEX
Imports Janus.Windows.Common

Imports Brividor.Solo1.Core

Partial Public Class frmRichiestaDettaglio
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses on the click handlers below can bind to
    ''' these buttons.
    ''' </summary>
    Protected WithEvents cmdTracciatoXmlDel As Janus.Windows.EditControls.UIButton
    Protected WithEvents cmdDistintaProcedimentoDel As Janus.Windows.EditControls.UIButton
    Protected WithEvents cmdAllegatiRegistrazioneDel As Janus.Windows.EditControls.UIButton
    Protected WithEvents cmdAllegatiRegistrazioneAdd As Janus.Windows.EditControls.UIButton
    Protected WithEvents cmdRiepilogoSUE As Janus.Windows.EditControls.UIButton
    Protected WithEvents cmdDistintaProcedimento As Janus.Windows.EditControls.UIButton
    Protected WithEvents cmdTracciatoXml As Janus.Windows.EditControls.UIButton

    Private Sub frmRichiestaDettaglio_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' An error in VerificaDatiIstanza skips the assignment, so cmdOK stays disabled as Load
        ' left it.
        On Error Resume Next

        ' Load sets this flag, so the data check runs only on the first activation, once Load has
        ' filled every field; later activations leave cmdOK as it is.
        If mLoadInCorso Then
            mLoadInCorso = False

            'controllo dei dati
            cmdOK.Enabled = VerificaDatiIstanza()
        End If
    End Sub

    Private Sub frmRichiestaDettaglio_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any failing step is skipped and the rest of the setup still runs, so the form can open
        ' with some fields unfilled rather than not at all.
        On Error Resume Next

        Dim version As String
        Dim toolInfo As ToolTip

        ' Read and cleared by the Activated handler, which does the first data check.
        mLoadInCorso = True

        ' OK stays disabled until Activated has checked the data.
        cmdOK.Enabled = False

        ' All three panels start hidden and stacked at panRegistrazione1's location, so the one
        ' shown below always appears in the same place.
        panRegistrazione1.Visible = False
        panRegistrazione2.Visible = False
        panRegistrazione2.Location = panRegistrazione1.Location
        panIntegrazione.Visible = False
        panIntegrazione.Location = panRegistrazione1.Location

        version = GetVersione()

        ' Each case sets the title, shows one panel and places the buttons 8 pixels below its
        ' bottom: a panel with Top 10 and Height 200 puts the buttons at Top 218.
        Select Case gTipoRichiesta
            Case ModDeclare.TipoRichiesta.Registrazione
                Me.Text = "Autorizzazione Unica Ambientale - Registrazione (versione " & version & ")"
                ' AllegaPraticaCompleta chooses which of the two registration panels is shown.
                If gConfigurazione.AllegaPraticaCompleta Then
                    panRegistrazione1.Visible = True
                    cmdAnnulla.Top = panRegistrazione1.Top + panRegistrazione1.Height + 8
                    cmdOK.Top = cmdAnnulla.Top
                    cmdHelp.Top = cmdAnnulla.Top
                Else
                    panRegistrazione2.Visible = True
                    cmdAnnulla.Top = panRegistrazione2.Top + panRegistrazione2.Height + 8
                    cmdOK.Top = cmdAnnulla.Top
                    cmdHelp.Top = cmdAnnulla.Top
                End If
            Case ModDeclare.TipoRichiesta.Integrazione
                Me.Text = "Autorizzazione Unica Ambientale - Integrazione/Parere (versione " & version & ")"
                panIntegrazione.Visible = True
                cmdAnnulla.Top = panIntegrazione.Top + panIntegrazione.Height + 8
                cmdOK.Top = cmdAnnulla.Top
                cmdHelp.Top = cmdAnnulla.Top

                ' Integrazione and Chiusura share panIntegrazione but set it up through different
                ' routines.
                ImpostaTipoComunicazione()
            Case ModDeclare.TipoRichiesta.Chiusura
                Me.Text = "Autorizzazione Unica Ambientale - Chiusura (versione " & version & ")"
                panIntegrazione.Visible = True
                cmdAnnulla.Top = panIntegrazione.Top + panIntegrazione.Height + 8
                cmdOK.Top = cmdAnnulla.Top
                cmdHelp.Top = cmdAnnulla.Top

                ImpostaStatoPratica()
        End Select

        ' Both coordinates at zero count as no saved position and pass -1, -1 instead, so a window
        ' last closed at exactly 0,0 is handled the same way.
        If mLastLeft = 0 And mLastTop = 0 Then
            FormCenterDialog(Me, -1, -1)
        Else
            FormCenterDialog(Me, mLastLeft, mLastTop)
        End If

        ' Runs before the Registrazione searches, and those only fill empty boxes, so any path
        ' this call loads into a file box is kept.
        CaricaDatiPratica()

        txtComune.Text = gIstanza.Comune

        txtDenominazione.Text = gConfigurazione.EnteMittente.Denominazione
        txtCodiceAOO.Text = gConfigurazione.EnteMittente.CodiceAOO
        txtCodiceAmministrazione.Text = gConfigurazione.EnteMittente.CodiceAmministrazione
        txtEmailPEC.Text = gConfigurazione.EnteMittente.EmailPEC

        Select Case gTipoRichiesta
            Case TipoRichiesta.Registrazione

                ' The xml search tries "*istanza aua*" first, through all subfolders, and falls
                ' back to "*istanza di aua*" only when the first pattern finds nothing.
                If txtTracciatoXml.Text = "" Then
                    'ricerco il file xml
                    Dim files() As String = CoreFunctions.GetFiles(gIstanza.AreaIstanza, "*istanza aua*.xml", SearchOption.AllDirectories)
                    If files Is Nothing OrElse files.Count = 0 Then
                        files = CoreFunctions.GetFiles(gIstanza.AreaIstanza, "*istanza di aua*.xml", SearchOption.AllDirectories)
                    End If
                    If Not files Is Nothing AndAlso files.Count > 0 Then
                        For ind As Integer = 0 To files.Count - 1
                            ' Each candidate goes through VerificaTracciatoXml, with False here
                            ' against True in the picker, and the first one that passes is taken.
                            If VerificaTracciatoXml(files(ind), False) Then
                                ' Text drops the root plus its separator: with AreaIstanza
                                ' "C:\Area" (7 chars), "C:\Area\sub\x.xml" becomes "sub\x.xml",
                                ' while Tag keeps the full path.
                                txtTracciatoXml.Text = files(ind).Substring(gIstanza.AreaIstanza.Length + 1)
                                txtTracciatoXml.Tag = files(ind)
                                Exit For
                            End If
                        Next
                    End If
                End If

                'carico la distinta del modulo regionale se esiste
                If txtDistintaProcedimento.Text = "" Then
                    'ricerco il file con la distinta
                    Dim files() As String = CoreFunctions.GetFiles(gIstanza.AreaIstanza, "*istanza aua*.pdf.p7m.*", SearchOption.AllDirectories)
                    ' Same two-pattern fallback as the xml search, for the signed pdf form.
                    If files Is Nothing OrElse files.Count = 0 Then
                        files = CoreFunctions.GetFiles(gIstanza.AreaIstanza, "*istanza di aua*.pdf.p7m.*", SearchOption.AllDirectories)
                    End If
                    ' The first match is taken as is, with no content check, unlike the xml
                    ' record.
                    If Not files Is Nothing AndAlso files.Count > 0 Then
                        txtDistintaProcedimento.Text = files(0).Substring(gIstanza.AreaIstanza.Length + 1)
                        txtDistintaProcedimento.Tag = files(0)
                    End If
                End If

                'ricerco il file con la distinta
                If txtDistintaProcedimento.Text = "" Then
                    ' A third pattern, tried only when the box is still empty after both earlier
                    ' searches.
                    Dim files() As String = CoreFunctions.GetFiles(gIstanza.AreaIstanza, "*modulistica regionale*.pdf.p7m.*", SearchOption.AllDirectories)
                    If Not files Is Nothing AndAlso files.Count > 0 Then
                        txtDistintaProcedimento.Text = files(0).Substring(gIstanza.AreaIstanza.Length + 1)
                        txtDistintaProcedimento.Tag = files(0)
                    End If
                End If

                'carico la distinta di riepilogo se esiste
                If txtRiepilogoSUE.Text = "" Then
                    'ricerco il file con la distinta
                    Dim files() As String = CoreFunctions.GetFiles(gIstanza.AreaIstanza, "*distinta_modello_riepilogo*.pdf.p7m.*", SearchOption.AllDirectories)
                    ' Optional summary file, again the first match only.
                    If Not files Is Nothing AndAlso files.Count > 0 Then
                        txtRiepilogoSUE.Text = files(0).Substring(gIstanza.AreaIstanza.Length + 1)
                        txtRiepilogoSUE.Tag = files(0)
                    End If
                End If

        End Select

        ' Balloon tips stay up for 10 s, appear after 0.5 s and show even when the form is
        ' inactive; only the Registrazione labels get text.
        toolInfo = New System.Windows.Forms.ToolTip()
        With toolInfo
            .AutoPopDelay = 10000
            .InitialDelay = 500
            .ReshowDelay = 100
            .ShowAlways = True
            .IsBalloon = True
        End With

        Select Case gTipoRichiesta
            Case TipoRichiesta.Registrazione
                toolInfo.SetToolTip(labDistintaProcedimento, "Modulo regionale AUA (richiesto)")
                toolInfo.SetToolTip(labTracciatoXml, "File xml generato dal modulo regionale (richiesto)")
                toolInfo.SetToolTip(labRiepilogoSUE, "Distinta di riepilogo (opzionale)")
                toolInfo.SetToolTip(labAllegatiRegistrazione, "Altri documenti allegati (opzionali)")

            Case Else
        End Select


        ' Applied at the end of Load, after the panels, titles and textboxes have been set.
        CoreFunctions.ApplyStyleManager(Me, mVisualStyleManager)

    End Sub

    Private Sub frmRichiestaDettaglio_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next

        ' Only a Normal window's position is saved, so coordinates of a minimized or maximized
        ' window never reach the next Load.
        If WindowState = FormWindowState.Normal Then
            mLastLeft = Left
            mLastTop = Top
        End If

        ' Setting it to Nothing after Dispose makes a repeated close skip the disposal.
        If Not mVisualStyleManager Is Nothing Then
            mVisualStyleManager.Dispose()
            mVisualStyleManager = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Picks the complete-practice zip, starting in the instance area with the current value
    ''' preselected.
    ''' </summary>
    Private Sub cmdZIPFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdZIPFile.Click
        Try
            With OpenFileDialog1
                .Title = "Seleziona il file da allegare come pratica completa"
                .CheckFileExists = True
                .CheckPathExists = True
                .Multiselect = False
                .ShowReadOnly = False
                .Filter = "Archivio pratica completa (*.zip)|*.zip"
                .InitialDirectory = gIstanza.AreaIstanza
                .FileName = txtZIPFile.Text
            End With

            If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The case-insensitive prefix includes the backslash, so "C:\Area2\f.zip" is not
                ' taken as inside "C:\Area"; files inside get a relative Text, others the full
                ' path.
                If OpenFileDialog1.FileName.ToUpper.StartsWith(gIstanza.AreaIstanza.ToUpper & "\") Then
                    'carico con il percorso relativo
                    txtZIPFile.Text = OpenFileDialog1.FileName.Substring(gIstanza.AreaIstanza.Length + 1)
                    txtZIPFile.Tag = OpenFileDialog1.FileName
                Else
                    'carico con il percorso assoluto
                    txtZIPFile.Text = OpenFileDialog1.FileName
                    txtZIPFile.Tag = OpenFileDialog1.FileName
                End If
            End If

        Catch ex As Exception
            ' On error the message is shown and the textbox keeps its earlier value.
            Call CoreFunctions.MostraErrore(ex, New StackTrace(True), "", MsgBoxStyle.Exclamation, "")
        End Try

    End Sub

    ''' <summary>
    ''' Same picker flow as the zip, but the file must pass VerificaTracciatoXml with True first.
    ''' </summary>
    Private Sub cmdTracciatoXml_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTracciatoXml.Click
        Try
            With OpenFileDialog1
                .Title = "Seleziona il file con il tracciato xml della pratica"
                .CheckFileExists = True
                .CheckPathExists = True
                .Multiselect = False
                .ShowReadOnly = False
                .Filter = "Tracciato xml (*.xml)|*.xml"
                .InitialDirectory = gIstanza.AreaIstanza
                .FileName = txtTracciatoXml.Text
            End With

            If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' A file that fails the check leaves both Text and Tag unchanged.
                If VerificaTracciatoXml(OpenFileDialog1.FileName, True) Then
                    If OpenFileDialog1.FileName.ToUpper.StartsWith(gIstanza.AreaIstanza.ToUpper & "\") Then
                        'carico con il percorso relativo
                        txtTracciatoXml.Text = OpenFileDialog1.FileName.Substring(gIstanza.AreaIstanza.Length + 1)
                        txtTracciatoXml.Tag = OpenFileDialog1.FileName
                    Else
                        'carico con il percorso assoluto
                        txtTracciatoXml.Text = OpenFileDialog1.FileName
                        txtTracciatoXml.Tag = OpenFileDialog1.FileName
                    End If
                End If
            End If

        Catch ex As Exception
            Call CoreFunctions.MostraErrore(ex, New StackTrace(True), "", MsgBoxStyle.Exclamation, "")
        End Try

    End Sub

    ''' <summary>
    ''' Text and Tag are cleared together so that the display path and the full path stay in step.
    ''' </summary>
    Private Sub cmdTracciatoXmlDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTracciatoXmlDel.Click
        txtTracciatoXml.Text = ""
        txtTracciatoXml.Tag = ""
    End Sub

    ''' <summary>
    ''' Only the .p7m filter restricts the choice; the content is not checked.
    ''' </summary>
    Private Sub cmdDistintaProcedimento_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDistintaProcedimento.Click
        Try
            With OpenFileDialog1
                .Title = "Seleziona il file con la distinta procedimento della pratica"
                .CheckFileExists = True
                .CheckPathExists = True
                .Multiselect = False
                .ShowReadOnly = False
                .Filter = "Distinta procedimento (*.p7m)|*.p7m"
                .InitialDirectory = gIstanza.AreaIstanza
                .FileName = txtDistintaProcedimento.Text
            End With

            If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                If OpenFileDialog1.FileName.ToUpper.StartsWith(gIstanza.AreaIstanza.ToUpper & "\") Then
                    'carico con il percorso relativo
                    txtDistintaProcedimento.Text = OpenFileDialog1.FileName.Substring(gIstanza.AreaIstanza.Length + 1)
                    txtDistintaProcedimento.Tag = OpenFileDialog1.FileName
                Else
                    'carico con il percorso assoluto
                    txtDistintaProcedimento.Text = OpenFileDialog1.FileName
                    txtDistintaProcedimento.Tag = OpenFileDialog1.FileName
                End If
            End If

        Catch ex As Exception
            Call CoreFunctions.MostraErrore(ex, New StackTrace(True), "", MsgBoxStyle.Exclamation, "")
        End Try

    End Sub

    ''' <summary>
    ''' Emptying Text here also lets the Load searches fill this box again.
    ''' </summary>
    Private Sub cmdDistintaProcedimentoDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDistintaProcedimentoDel.Click
        txtDistintaProcedimento.Text = ""
        txtDistintaProcedimento.Tag = ""
    End Sub

    ''' <summary>
    ''' Same flow as the distinta picker, for the optional summary file.
    ''' </summary>
    Private Sub cmdRiepilogoSUE_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRiepilogoSUE.Click
        Try
            With OpenFileDialog1
                .Title = "Seleziona il file con il riepilogo SUE della pratica"
                .CheckFileExists = True
                .CheckPathExists = True
                .Multiselect = False
                .ShowReadOnly = False
                .Filter = "Riepilogo SUE (*.p7m)|*.p7m"
                .InitialDirectory = gIstanza.AreaIstanza
                .FileName = txtRiepilogoSUE.Text
            End With

            If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                If OpenFileDialog1.FileName.ToUpper.StartsWith(gIstanza.AreaIstanza.ToUpper & "\") Then
                    'carico con il percorso relativo
                    txtRiepilogoSUE.Text = OpenFileDialog1.FileName.Substring(gIstanza.AreaIstanza.Length + 1)
                    txtRiepilogoSUE.Tag = OpenFileDialog1.FileName
                Else
                    'carico con il percorso assoluto
                    txtRiepilogoSUE.Text = OpenFileDialog1.FileName
                    txtRiepilogoSUE.Tag = OpenFileDialog1.FileName
                End If
            End If

        Catch ex As Exception
            Call CoreFunctions.MostraErrore(ex, New StackTrace(True), "", MsgBoxStyle.Exclamation, "")
        End Try

    End Sub

    ''' <summary>
    ''' Clears both values together, like the other delete buttons.
    ''' </summary>
    Private Sub cmdRiepilogoSUEDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRiepilogoSUEDel.Click
        txtRiepilogoSUE.Text = ""
        txtRiepilogoSUE.Tag = ""
    End Sub

    Private Sub GridAllegatiRegistrazione_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridAllegatiRegistrazione.SelectionChanged
        ' Errors are ignored, so the button keeps its last state.
        On Error Resume Next

        ' Delete is enabled only while the grid has a current row, so it always has a row to act
        ' on.
        If GridAllegatiRegistrazione.CurrentRow Is Nothing Then
            cmdAllegatiRegistrazioneDel.Enabled = False
        Else
            cmdAllegatiRegistrazioneDel.Enabled = True
        End If

    End Sub

End Class
