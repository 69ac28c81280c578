<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfig
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfig))
        Dim GridEnti_DesignTimeLayout As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout()
        Me.Panel = New Janus.Windows.EditControls.UIGroupBox()
        Me.cmdHelp = New Janus.Windows.EditControls.UIButton()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel2 = New Janus.Windows.EditControls.UIGroupBox()
        Me.GridEnti = New Janus.Windows.GridEX.GridEX()
        Me.Panel1 = New Janus.Windows.EditControls.UIGroupBox()
        Me.picCodiceFiscale = New System.Windows.Forms.PictureBox()
        Me.txtCodiceFiscale = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdServiceEndPoint = New Janus.Windows.EditControls.UIButton()
        Me.picConsumerSecret = New System.Windows.Forms.PictureBox()
        Me.txtConsumerSecret = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.labPassword = New System.Windows.Forms.Label()
        Me.picConsumerKey = New System.Windows.Forms.PictureBox()
        Me.txtConsumerKey = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.labUsername = New System.Windows.Forms.Label()
        Me.txtServiceEndPoint = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.labServiceName = New System.Windows.Forms.Label()
        Me.cmdOk = New Janus.Windows.EditControls.UIButton()
        Me.cmdAnnulla = New Janus.Windows.EditControls.UIButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboPraticaCompleta = New Janus.Windows.EditControls.UIComboBox()
        CType(Me.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel.SuspendLayout()
        CType(Me.Panel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.GridEnti, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Panel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.picCodiceFiscale, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picConsumerSecret, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picConsumerKey, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel
        '
        Me.Panel.BackgroundStyle = Janus.Windows.EditControls.BackgroundStyle.Panel
        Me.Panel.Controls.Add(Me.cmdHelp)
        Me.Panel.Controls.Add(Me.Panel2)
        Me.Panel.Controls.Add(Me.Panel1)
        Me.Panel.Controls.Add(Me.cmdOk)
        Me.Panel.Controls.Add(Me.cmdAnnulla)
        Me.Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel.FrameStyle = Janus.Windows.EditControls.FrameStyle.None
        Me.Panel.Location = New System.Drawing.Point(0, 0)
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(984, 437)
        Me.Panel.TabIndex = 0
        '
        'cmdHelp
        '
        Me.cmdHelp.ImageKey = "help"
        Me.cmdHelp.ImageList = Me.ImageList1
        Me.cmdHelp.Location = New System.Drawing.Point(736, 387)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(42, 24)
        Me.cmdHelp.TabIndex = 4
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "user")
        Me.ImageList1.Images.SetKeyName(1, "user_add")
        Me.ImageList1.Images.SetKeyName(2, "user_del")
        Me.ImageList1.Images.SetKeyName(3, "file_add")
        Me.ImageList1.Images.SetKeyName(4, "file_del")
        Me.ImageList1.Images.SetKeyName(5, "file_open")
        Me.ImageList1.Images.SetKeyName(6, "help")
        Me.ImageList1.Images.SetKeyName(7, "check")
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me.GridEnti)
        Me.Panel2.Location = New System.Drawing.Point(8, 161)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(950, 220)
        Me.Panel2.TabIndex = 1
        Me.Panel2.Text = "Dati identificativi Enti:"
        '
        'GridEnti
        '
        Me.GridEnti.AllowAddNew = Janus.Windows.GridEX.InheritableBoolean.[True]
        Me.GridEnti.AllowDelete = Janus.Windows.GridEX.InheritableBoolean.[True]
        Me.GridEnti.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.GridEnti.BoundMode = Janus.Windows.GridEX.BoundMode.Bound
        GridEnti_DesignTimeLayout.LayoutString = resources.GetString("GridEnti_DesignTimeLayout.LayoutString")
        Me.GridEnti.DesignTimeLayout = GridEnti_DesignTimeLayout
        Me.GridEnti.GroupByBoxVisible = False
        Me.GridEnti.HeaderFormatStyle.TextAlignment = Janus.Windows.GridEX.TextAlignment.Center
        Me.GridEnti.HideSelection = Janus.Windows.GridEX.HideSelection.HighlightInactive
        Me.GridEnti.Location = New System.Drawing.Point(10, 20)
        Me.GridEnti.Name = "GridEnti"
        Me.GridEnti.NewRowPosition = Janus.Windows.GridEX.NewRowPosition.BottomRow
        Me.GridEnti.RowHeaders = Janus.Windows.GridEX.InheritableBoolean.[True]
        Me.GridEnti.Size = New System.Drawing.Size(930, 190)
        Me.GridEnti.TabIndex = 3
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.cboPraticaCompleta)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.picCodiceFiscale)
        Me.Panel1.Controls.Add(Me.txtCodiceFiscale)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.cmdServiceEndPoint)
        Me.Panel1.Controls.Add(Me.picConsumerSecret)
        Me.Panel1.Controls.Add(Me.txtConsumerSecret)
        Me.Panel1.Controls.Add(Me.labPassword)
        Me.Panel1.Controls.Add(Me.picConsumerKey)
        Me.Panel1.Controls.Add(Me.txtConsumerKey)
        Me.Panel1.Controls.Add(Me.labUsername)
        Me.Panel1.Controls.Add(Me.txtServiceEndPoint)
        Me.Panel1.Controls.Add(Me.labServiceName)
        Me.Panel1.Location = New System.Drawing.Point(8, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(950, 151)
        Me.Panel1.TabIndex = 0
        Me.Panel1.Text = "Parametri per accedere al Servizio MUTA:"
        '
        'picCodiceFiscale
        '
        Me.picCodiceFiscale.Image = CType(resources.GetObject("picCodiceFiscale.Image"), System.Drawing.Image)
        Me.picCodiceFiscale.Location = New System.Drawing.Point(415, 99)
        Me.picCodiceFiscale.Name = "picCodiceFiscale"
        Me.picCodiceFiscale.Size = New System.Drawing.Size(16, 16)
        Me.picCodiceFiscale.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picCodiceFiscale.TabIndex = 135
        Me.picCodiceFiscale.TabStop = False
        '
        'txtCodiceFiscale
        '
        Me.txtCodiceFiscale.Location = New System.Drawing.Point(110, 97)
        Me.txtCodiceFiscale.Name = "txtCodiceFiscale"
        Me.txtCodiceFiscale.Size = New System.Drawing.Size(300, 20)
        Me.txtCodiceFiscale.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(11, 100)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 134
        Me.Label1.Text = "Codice fiscale:"
        '
        'cmdServiceEndPoint
        '
        Me.cmdServiceEndPoint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdServiceEndPoint.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdServiceEndPoint.ImageKey = "check"
        Me.cmdServiceEndPoint.ImageList = Me.ImageList1
        Me.cmdServiceEndPoint.Location = New System.Drawing.Point(910, 19)
        Me.cmdServiceEndPoint.Name = "cmdServiceEndPoint"
        Me.cmdServiceEndPoint.ShowFocusRectangle = False
        Me.cmdServiceEndPoint.Size = New System.Drawing.Size(30, 20)
        Me.cmdServiceEndPoint.TabIndex = 1
        Me.cmdServiceEndPoint.ToolTipText = "Verifica parametri"
        '
        'picConsumerSecret
        '
        Me.picConsumerSecret.Image = CType(resources.GetObject("picConsumerSecret.Image"), System.Drawing.Image)
        Me.picConsumerSecret.Location = New System.Drawing.Point(415, 73)
        Me.picConsumerSecret.Name = "picConsumerSecret"
        Me.picConsumerSecret.Size = New System.Drawing.Size(16, 16)
        Me.picConsumerSecret.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picConsumerSecret.TabIndex = 131
        Me.picConsumerSecret.TabStop = False
        '
        'txtConsumerSecret
        '
        Me.txtConsumerSecret.Location = New System.Drawing.Point(110, 71)
        Me.txtConsumerSecret.Name = "txtConsumerSecret"
        Me.txtConsumerSecret.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtConsumerSecret.Size = New System.Drawing.Size(300, 20)
        Me.txtConsumerSecret.TabIndex = 3
        '
        'labPassword
        '
        Me.labPassword.AutoSize = True
        Me.labPassword.BackColor = System.Drawing.Color.Transparent
        Me.labPassword.Location = New System.Drawing.Point(11, 74)
        Me.labPassword.Name = "labPassword"
        Me.labPassword.Size = New System.Drawing.Size(56, 13)
        Me.labPassword.TabIndex = 130
        Me.labPassword.Text = "Password:"
        '
        'picConsumerKey
        '
        Me.picConsumerKey.Image = CType(resources.GetObject("picConsumerKey.Image"), System.Drawing.Image)
        Me.picConsumerKey.Location = New System.Drawing.Point(415, 47)
        Me.picConsumerKey.Name = "picConsumerKey"
        Me.picConsumerKey.Size = New System.Drawing.Size(16, 16)
        Me.picConsumerKey.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picConsumerKey.TabIndex = 129
        Me.picConsumerKey.TabStop = False
        '
        'txtConsumerKey
        '
        Me.txtConsumerKey.Location = New System.Drawing.Point(110, 45)
        Me.txtConsumerKey.Name = "txtConsumerKey"
        Me.txtConsumerKey.Size = New System.Drawing.Size(300, 20)
        Me.txtConsumerKey.TabIndex = 2
        '
        'labUsername
        '
        Me.labUsername.AutoSize = True
        Me.labUsername.BackColor = System.Drawing.Color.Transparent
        Me.labUsername.Location = New System.Drawing.Point(11, 48)
        Me.labUsername.Name = "labUsername"
        Me.labUsername.Size = New System.Drawing.Size(76, 13)
        Me.labUsername.TabIndex = 128
        Me.labUsername.Text = "Codice utente:"
        '
        'txtServiceEndPoint
        '
        Me.txtServiceEndPoint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtServiceEndPoint.Location = New System.Drawing.Point(110, 19)
        Me.txtServiceEndPoint.Name = "txtServiceEndPoint"
        Me.txtServiceEndPoint.Size = New System.Drawing.Size(797, 20)
        Me.txtServiceEndPoint.TabIndex = 0
        '
        'labServiceName
        '
        Me.labServiceName.AutoSize = True
        Me.labServiceName.BackColor = System.Drawing.Color.Transparent
        Me.labServiceName.Cursor = System.Windows.Forms.Cursors.Default
        Me.labServiceName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labServiceName.Location = New System.Drawing.Point(11, 22)
        Me.labServiceName.Name = "labServiceName"
        Me.labServiceName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labServiceName.Size = New System.Drawing.Size(87, 13)
        Me.labServiceName.TabIndex = 127
        Me.labServiceName.Text = "URL del servizio:"
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(784, 387)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.ShowFocusRectangle = False
        Me.cmdOk.Size = New System.Drawing.Size(84, 24)
        Me.cmdOk.TabIndex = 2
        Me.cmdOk.Text = "Conferma"
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdAnnulla.Location = New System.Drawing.Point(874, 387)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.ShowFocusRectangle = False
        Me.cmdAnnulla.Size = New System.Drawing.Size(84, 24)
        Me.cmdAnnulla.TabIndex = 3
        Me.cmdAnnulla.Text = "Annulla"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(11, 126)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 13)
        Me.Label2.TabIndex = 137
        Me.Label2.Text = "Inserimento pratica:"
        '
        'cboPraticaCompleta
        '
        Me.cboPraticaCompleta.ComboStyle = Janus.Windows.EditControls.ComboStyle.DropDownList
        Me.cboPraticaCompleta.Location = New System.Drawing.Point(110, 123)
        Me.cboPraticaCompleta.Name = "cboPraticaCompleta"
        Me.cboPraticaCompleta.Size = New System.Drawing.Size(300, 20)
        Me.cboPraticaCompleta.TabIndex = 5
        '
        'frmConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdAnnulla
        Me.ClientSize = New System.Drawing.Size(984, 437)
        Me.Controls.Add(Me.Panel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfig"
        Me.Text = "Configurazione Servizio MUTA"
        CType(Me.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel.ResumeLayout(False)
        CType(Me.Panel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        CType(Me.GridEnti, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Panel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.picCodiceFiscale, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picConsumerSecret, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picConsumerKey, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents Panel As Janus.Windows.EditControls.UIGroupBox
    Friend WithEvents Panel1 As Janus.Windows.EditControls.UIGroupBox
    Protected WithEvents cmdOk As Janus.Windows.EditControls.UIButton
    Protected WithEvents cmdAnnulla As Janus.Windows.EditControls.UIButton
    Friend WithEvents Panel2 As Janus.Windows.EditControls.UIGroupBox
    Friend WithEvents picConsumerSecret As System.Windows.Forms.PictureBox
    Friend WithEvents txtConsumerSecret As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents labPassword As System.Windows.Forms.Label
    Friend WithEvents picConsumerKey As System.Windows.Forms.PictureBox
    Friend WithEvents txtConsumerKey As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents labUsername As System.Windows.Forms.Label
    Friend WithEvents txtServiceEndPoint As Janus.Windows.GridEX.EditControls.EditBox
    Public WithEvents labServiceName As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents cmdHelp As Janus.Windows.EditControls.UIButton
    Friend WithEvents GridEnti As Janus.Windows.GridEX.GridEX
    Protected WithEvents cmdServiceEndPoint As Janus.Windows.EditControls.UIButton
    Friend WithEvents picCodiceFiscale As System.Windows.Forms.PictureBox
    Friend WithEvents txtCodiceFiscale As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboPraticaCompleta As Janus.Windows.EditControls.UIComboBox
End Class
