' Edits the MUTA service settings and the list of municipal bodies (enti), both held in the shared
' gConfigurazione object. Load reloads the configuration, fills the municipality value list from
' dz_belfiore, then copies the settings into the text boxes, combo and grid. The check button
' calls MUTAService.GetToken with the typed credentials without saving anything. OK validates
' every field and grid row, writes the values back to gConfigurazione and closes with
' DialogResult.OK only after SalvaConfigurazione succeeds. Shared fields keep the window position
' between openings of the form within the process.
Imports Janus.Windows.GridEX
Imports Brividor.Solo1.Core
Imports Brividor.Solo1.Plugin

Public Class frmConfig

#Region "Dichiarazioni"
  Private mVisualStyleManager As Janus.Windows.Common.VisualStyleManager = Nothing
  ''' <summary>
  ''' Shared, so the position outlives each instance; both being zero means no position has been
  ''' stored yet.
  ''' </summary>
  Private Shared mLastLeft As Integer = 0
  Private Shared mLastTop As Integer = 0
#End Region

#Region "Procedure Form"
  Private Sub frmConfig_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim mVersione As String

    Try
      mVersione = ModUtils.GetVersione
      If mVersione <> "" Then
        Me.Text = Me.Text & " (versione " & mVersione & ")"
      End If

      ' Sizes the form so the client area ends 8 pixels past cmdAnnulla's right and bottom edges;
      ' the outer-minus-client difference adds back borders and title bar. For example, Left 400,
      ' Width 90 and 16 pixels of borders give Width 514.
      Me.Width = cmdAnnulla.Left + cmdAnnulla.Width + 8 + (Me.Width - Me.ClientRectangle.Width)
      Me.Height = cmdAnnulla.Top + cmdAnnulla.Height + 8 + (Me.Height - Me.ClientRectangle.Height)

      ' Centering happens only when both are zero; a stored position with a single zero coordinate
      ' is still restored.
      If mLastLeft = 0 And mLastTop = 0 Then
        FormCenter(Me)
      Else
        FormCenter(Me, , mLastLeft, mLastTop)
      End If

      '.. blocco il pulsante della maschera
      cmdOk.Enabled = False

      ' On failure the method returns with cmdOk still disabled, so the form can only be
      ' cancelled.
      If Not gConfigurazione.CaricaConfigurazione() Then
        Exit Sub
      End If

      '.. carico i parametri di configurazione
      CaricaComuniPreferiti()

      txtServiceEndPoint.Text = gConfigurazione.ServiceEndPoint
      txtConsumerKey.Text = gConfigurazione.ConsumerKey
      txtConsumerSecret.Text = gConfigurazione.ConsumerSecret
      txtCodiceFiscale.Text = gConfigurazione.CodiceFiscale

      cboPraticaCompleta.Items.Clear()
      cboPraticaCompleta.Items.Add("Allega archivio pratica completa")
      cboPraticaCompleta.Items.Add("Crea archivio con i file per la registrazione della pratica")
      ' Index 0 stands for True; cmdOk_Click relies on the same mapping when saving.
      If gConfigurazione.AllegaPraticaCompleta = True Then
        cboPraticaCompleta.SelectedIndex = 0
      Else
        cboPraticaCompleta.SelectedIndex = 1
      End If

      GridEnti.ClearItems()
      GridEnti.KeepRowSettings = True
      ' The value list must already be built at this point, and its query includes every
      ' configured code, so each loaded code has an entry even when the municipality is not a
      ' favourite.
      If Not gConfigurazione.EntiDefiniti Is Nothing AndAlso gConfigurazione.EntiDefiniti.Count > 0 Then
        For Each mEnte As TipoEnte In gConfigurazione.EntiDefiniti
          With GridEnti.AddItem
            .BeginEdit()
            .Cells("codicecomune").Value = mEnte.CodiceComune
            .Cells("denominazione").Value = mEnte.Denominazione
            .Cells("codiceaoo").Value = mEnte.CodiceAOO
            .Cells("codiceamministrazione").Value = mEnte.CodiceAmministrazione
            .Cells("identificativosuap").Value = mEnte.IdentificativoSUAP
            .Cells("emailpec").Value = mEnte.EmailPEC
            .EndEdit()
          End With
        Next
      End If
      GridEnti.MoveFirst()

      Dim tipPreferenze As New ToolTip With {.AutoPopDelay = 10000, .InitialDelay = 500, .ReshowDelay = 100, .ShowAlways = True, .IsBalloon = True}
      tipPreferenze.SetToolTip(picConsumerKey, "Inserire il codice utente per accedere" & vbCrLf & "al Servizio MUTA")
      tipPreferenze.SetToolTip(picConsumerSecret, "Inserire la password per accedere" & vbCrLf & "al Servizio MUTA")
      tipPreferenze.SetToolTip(picCodiceFiscale, "Inserire il codice fiscale dell'utente" & vbCrLf & "associato al Servizio MUTA")

      '.. ready
      cmdOk.Enabled = True

      ApplyStyleManager(Me, mVisualStyleManager)

    Catch ex As Exception
      ' An exception raised before cmdOk is re-enabled leaves the button disabled.
      MostraErrore(ex, New StackTrace(True))
    End Try
  End Sub

  Private Sub frmConfig_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    On Error Resume Next
    ' Only a Normal window stores its position, because Left and Top of a minimized or maximized
    ' window are not where it should reopen.
    If Me.WindowState = FormWindowState.Normal Then
      mLastLeft = Me.Left
      mLastTop = Me.Top
    End If
    If Not mVisualStyleManager Is Nothing Then
      mVisualStyleManager.Dispose()
      mVisualStyleManager = Nothing
    End If
  End Sub
#End Region

#Region "Procedure Bottoni"
  Private Sub cmdServiceEndPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdServiceEndPoint.Click
    ' Records whether the wait cursor was set, so Finally restores the cursor only in that case.
    Dim mWait As Boolean = False

    Try
      If txtServiceEndPoint.Text.Trim = "" Then
        MessageBox.Show("Specificare l'URL del Servizio MUTA.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        txtServiceEndPoint.Focus()
        Exit Sub
      End If
      If txtConsumerKey.Text.Trim = "" Then
        MessageBox.Show("Specificare il codice utente per accedere al Servizio MUTA.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        txtConsumerKey.Focus()
        Exit Sub
      End If
      If txtConsumerSecret.Text.Trim = "" Then
        MessageBox.Show("Specificare la password per accedere al Servizio MUTA.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        txtConsumerSecret.Focus()
        Exit Sub
      End If

      mWait = SetWaitCursor(Me)

      ' The texts are passed untrimmed, unlike cmdOk_Click, which trims before saving. A False
      ' result shows nothing here.
      If MUTAService.GetToken(txtServiceEndPoint.Text, txtConsumerKey.Text, txtConsumerSecret.Text) = True Then
        MessageBox.Show("Verifica completata con successo.", cmdServiceEndPoint.ToolTipText, MessageBoxButtons.OK, MessageBoxIcon.Information)
      End If

    Catch ex As Exception
      MostraErrore(ex, New StackTrace(True))
    Finally
      If mWait = True Then
        SetDefaultCursor(Me)
      End If
    End Try
  End Sub

  Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
    On Error Resume Next
    OpenHelp()
  End Sub

  Private Sub cmdAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
    On Error Resume Next
    Me.DialogResult = DialogResult.Cancel
    Me.Close()
  End Sub

  Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
    Try
      ' Commits any cell still being edited, so the values read below include it.
      GridEnti.UpdateData()

      '.. verifico i dati
      If txtServiceEndPoint.Text.Trim = "" Then
        MessageBox.Show("Specificare l'URL del Servizio MUTA.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        txtServiceEndPoint.Focus()
        Exit Sub
      End If
      If txtConsumerKey.Text.Trim = "" Then
        MessageBox.Show("Specificare il codice utente per accedere al Servizio MUTA.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        txtConsumerKey.Focus()
        Exit Sub
      End If
      If txtConsumerSecret.Text.Trim = "" Then
        MessageBox.Show("Specificare la password per accedere al Servizio MUTA.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        txtConsumerSecret.Focus()
        Exit Sub
      End If
      If txtCodiceFiscale.Text.Trim = "" Then
        MessageBox.Show("Specificare il codice fiscale dell'utente associato al Servizio MUTA.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        txtCodiceFiscale.Focus()
        Exit Sub
      End If
      If GridEnti.RowCount = 0 Then
        MessageBox.Show("Specificare l'ente di almeno un comune.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        GridEnti.Focus()
        Exit Sub
      End If


      ' The enti are gathered apart and written into gConfigurazione only once every row passes.
      Dim mEnti As New List(Of TipoEnte)
      For I As Integer = 0 To GridEnti.RowCount - 1
        Dim mRow As GridEXRow = GridEnti.GetRow(I)
        ' Rows that are not records are skipped without validation.
        If Not mRow Is Nothing AndAlso mRow.RowType = Janus.Windows.GridEX.RowType.Record Then
          Dim mEnte As New TipoEnte
          mEnte.CodiceComune = mRow.Cells("codicecomune").Value
          mEnte.Denominazione = mRow.Cells("denominazione").Value
          mEnte.CodiceAOO = mRow.Cells("codiceaoo").Value
          mEnte.CodiceAmministrazione = mRow.Cells("codiceamministrazione").Value
          mEnte.IdentificativoSUAP = mRow.Cells("identificativosuap").Value
          mEnte.EmailPEC = mRow.Cells("emailpec").Value
          ' IdentificativoSUAP and EmailPEC are optional. A Nothing value compares equal to "" in
          ' Visual Basic, so an empty cell fails the check. The first failing row stops the save
          ' with gConfigurazione untouched.
          If mEnte.CodiceComune <> "" AndAlso mEnte.CodiceAOO <> "" AndAlso mEnte.CodiceAmministrazione <> "" AndAlso mEnte.Denominazione <> "" Then
            mEnti.Add(mEnte)
          Else
            ' Uses the cell's Text, the displayed value-list entry, rather than its raw code.
            MessageBox.Show("I dati dell'ente del comune '" & mRow.Cells("codicecomune").Text & "' non sono definiti in modo corretto.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            GridEnti.Focus()
            Exit Sub
          End If
        End If
      Next

      gConfigurazione.ServiceEndPoint = txtServiceEndPoint.Text.Trim
      gConfigurazione.ConsumerKey = txtConsumerKey.Text.Trim
      gConfigurazione.ConsumerSecret = txtConsumerSecret.Text.Trim
      gConfigurazione.CodiceFiscale = txtCodiceFiscale.Text.Trim
      ' Any index other than 0, including -1 for no selection, stores False.
      gConfigurazione.AllegaPraticaCompleta = IIf(cboPraticaCompleta.SelectedIndex = 0, True, False)
      gConfigurazione.EntiDefiniti = mEnti

      ' If saving fails, gConfigurazione already holds the new values while the form stays open.
      If Not gConfigurazione.SalvaConfigurazione() Then
        Exit Sub
      End If

      '.. close
      Me.DialogResult = DialogResult.OK
      Me.Close()

    Catch ex As Exception
      MostraErrore(ex, New StackTrace(True))
    End Try
  End Sub
#End Region

#Region "Procedure Private"
  ''' <summary>
  ''' Builds the value list of the grid's codicecomune column so codes are chosen and shown by
  ''' municipality name.
  ''' </summary>
  Private Sub CaricaComuniPreferiti()
    Dim mSQL As String = ""
    Dim mConn As CoreConnection = Nothing
    Dim mDR As DataTableReader = Nothing
    Try
      mConn = New CoreConnection(Configurazione.ConnectionString, Configurazione.TipoDatabase)
      ' A failed open returns quietly, leaving the column's value list as it was.
      If mConn.OpenConnection(True) = False Then
        Exit Sub
      End If

      ' Selects favourites plus every configured code, then excludes codes starting with Z. With
      ' configured codes A and B the filter becomes (preferiti<>0 OR idbelfiore='A' OR
      ' idbelfiore='B') and idbelfiore not like 'Z%'. Single quotes in a code are doubled so they
      ' stay inside the literal.
      mSQL = "SELECT * FROM dz_belfiore WHERE (preferiti<>0 "
      If Not gConfigurazione.EntiDefiniti Is Nothing AndAlso gConfigurazione.EntiDefiniti.Count > 0 Then
        For mI As Integer = 0 To gConfigurazione.EntiDefiniti.Count - 1
          mSQL = mSQL & String.Format(" OR idbelfiore='{0}'", Replace(gConfigurazione.EntiDefiniti(mI).CodiceComune, "'", "''"))
        Next
      End If
      mSQL = mSQL & ") and idbelfiore not like 'Z%' order by denominazione"
      mDR = mConn.FillDataTable(mSQL).CreateDataReader

      Dim mCol As GridEXColumn = GridEnti.RootTable.Columns("codicecomune")
      If Not mCol Is Nothing Then
        mCol.HasValueList = True
        ' Cleared first so each load replaces the list instead of adding duplicate entries.
        mCol.ValueList.Clear()
        If mDR.HasRows Then
          While mDR.Read
            mCol.ValueList.Add(mDR("idbelfiore"), mDR("denominazione"))
          End While
        End If
      End If

    Catch ex As Exception
      MostraErrore(ex, New StackTrace(True))
    Finally
      ' Runs on every path, including the early Exit Sub, when the reader is still Nothing.
      If Not mDR Is Nothing Then mDR.Close()
      mDR = Nothing
      If Not mConn Is Nothing Then mConn.CloseConnection()
      mConn = Nothing
    End Try
  End Sub
#End Region

End Class
