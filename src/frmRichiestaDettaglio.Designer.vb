Partial Class frmRichiestaDettaglio
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRichiestaDettaglio))
        Dim GridAllegatiRegistrazione_DesignTimeLayout As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout()
        Dim GridAllegatiIntegrazione_DesignTimeLayout As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout()
        Dim GridEntiDestinatari_DesignTimeLayout As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout()
        Me.Panel = New Janus.Windows.EditControls.UIGroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.panRegistrazione2 = New Janus.Windows.EditControls.UIGroupBox()
        Me.cmdRiepilogoSUEDel = New Janus.Windows.EditControls.UIButton()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdTracciatoXmlDel = New Janus.Windows.EditControls.UIButton()
        Me.cmdDistintaProcedimentoDel = New Janus.Windows.EditControls.UIButton()
        Me.cmdAllegatiRegistrazioneDel = New Janus.Windows.EditControls.UIButton()
        Me.GridAllegatiRegistrazione = New Janus.Windows.GridEX.GridEX()
        Me.cmdAllegatiRegistrazioneAdd = New Janus.Windows.EditControls.UIButton()
        Me.labAllegatiRegistrazione = New System.Windows.Forms.Label()
        Me.txtRiepilogoSUE = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.cmdRiepilogoSUE = New Janus.Windows.EditControls.UIButton()
        Me.txtDistintaProcedimento = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.cmdDistintaProcedimento = New Janus.Windows.EditControls.UIButton()
        Me.labDistintaProcedimento = New System.Windows.Forms.Label()
        Me.txtTracciatoXml = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.cmdTracciatoXml = New Janus.Windows.EditControls.UIButton()
        Me.labRiepilogoSUE = New System.Windows.Forms.Label()
        Me.labTracciatoXml = New System.Windows.Forms.Label()
        Me.panIntegrazione = New Janus.Windows.EditControls.UIGroupBox()
        Me.labTipoCooperazione = New System.Windows.Forms.Label()
        Me.cboTipoCooperazione = New Janus.Windows.EditControls.UIComboBox()
        Me.cmdAllegatiIntegrazioneDel = New Janus.Windows.EditControls.UIButton()
        Me.GridAllegatiIntegrazione = New Janus.Windows.GridEX.GridEX()
        Me.cmdAllegatiIntegrazioneAdd = New Janus.Windows.EditControls.UIButton()
        Me.cmdHelp = New Janus.Windows.EditControls.UIButton()
        Me.panEntiDestinatari = New Janus.Windows.EditControls.UIGroupBox()
        Me.GridEntiDestinatari = New Janus.Windows.GridEX.GridEX()
        Me.panRegistrazione1 = New Janus.Windows.EditControls.UIGroupBox()
        Me.txtZIPFile = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.cmdZIPFile = New Janus.Windows.EditControls.UIButton()
        Me.labZIPFile = New System.Windows.Forms.Label()
        Me.panLegale = New Janus.Windows.EditControls.UIGroupBox()
        Me.txtLegaleNome = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.labLegaleNome = New System.Windows.Forms.Label()
        Me.txtLegaleCognome = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.labLegaleCognome = New System.Windows.Forms.Label()
        Me.txtLegaleCodiceFiscale = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.labLegaleCodiceFiscale = New System.Windows.Forms.Label()
        Me.panImpresa = New Janus.Windows.EditControls.UIGroupBox()
        Me.txtImpresaPartitaIVA = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.labImpresaPartitaIVA = New System.Windows.Forms.Label()
        Me.txtImpresaIndirizzo = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.labImpresaIndirizzo = New System.Windows.Forms.Label()
        Me.txtImpresaDenominazione = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.txtImpresaCodiceFiscale = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.labImpresaCodiceFiscale = New System.Windows.Forms.Label()
        Me.labImpresaDenominazione = New System.Windows.Forms.Label()
        Me.panPratica = New Janus.Windows.EditControls.UIGroupBox()
        Me.txtCodiceIntegrazione = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.labCodiceIntegrazione = New System.Windows.Forms.Label()
        Me.txtCodiceMUTA = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.labCodiceMUTA = New System.Windows.Forms.Label()
        Me.txtNumeroProtocollo = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.txtCodicePratica = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.labCodicePratica = New System.Windows.Forms.Label()
        Me.txtOggetto = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.labOggetto = New System.Windows.Forms.Label()
        Me.txtCodiceIstanza = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.labNumeroProtocollo = New System.Windows.Forms.Label()
        Me.txtDataProtocollo = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.labDataProtocollo = New System.Windows.Forms.Label()
        Me.labCodiceIstanza = New System.Windows.Forms.Label()
        Me.panDatiIdentificativi = New Janus.Windows.EditControls.UIGroupBox()
        Me.txtEmailPEC = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.txtComune = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.labComune = New System.Windows.Forms.Label()
        Me.txtCodiceAmministrazione = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.txtCodiceAOO = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.labCodiceAOO = New System.Windows.Forms.Label()
        Me.txtDenominazione = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.labDenominazione = New System.Windows.Forms.Label()
        Me.labCodiceAmministrazione = New System.Windows.Forms.Label()
        Me.labIdentificativoSUAP = New System.Windows.Forms.Label()
        Me.cmdAnnulla = New Janus.Windows.EditControls.UIButton()
        Me.cmdOK = New Janus.Windows.EditControls.UIButton()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        CType(Me.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.panRegistrazione2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panRegistrazione2.SuspendLayout()
        CType(Me.GridAllegatiRegistrazione, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.panIntegrazione, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panIntegrazione.SuspendLayout()
        CType(Me.GridAllegatiIntegrazione, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.panEntiDestinatari, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panEntiDestinatari.SuspendLayout()
        CType(Me.GridEntiDestinatari, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.panRegistrazione1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panRegistrazione1.SuspendLayout()
        CType(Me.panLegale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panLegale.SuspendLayout()
        CType(Me.panImpresa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panImpresa.SuspendLayout()
        CType(Me.panPratica, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panPratica.SuspendLayout()
        CType(Me.panDatiIdentificativi, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panDatiIdentificativi.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel
        '
        Me.Panel.BackgroundStyle = Janus.Windows.EditControls.BackgroundStyle.Panel
        Me.Panel.Controls.Add(Me.Panel1)
        Me.Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel.FrameStyle = Janus.Windows.EditControls.FrameStyle.None
        Me.Panel.Location = New System.Drawing.Point(0, 0)
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(1633, 560)
        Me.Panel.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.panRegistrazione2)
        Me.Panel1.Controls.Add(Me.panIntegrazione)
        Me.Panel1.Controls.Add(Me.cmdHelp)
        Me.Panel1.Controls.Add(Me.panEntiDestinatari)
        Me.Panel1.Controls.Add(Me.panRegistrazione1)
        Me.Panel1.Controls.Add(Me.panLegale)
        Me.Panel1.Controls.Add(Me.panImpresa)
        Me.Panel1.Controls.Add(Me.panPratica)
        Me.Panel1.Controls.Add(Me.panDatiIdentificativi)
        Me.Panel1.Controls.Add(Me.cmdAnnulla)
        Me.Panel1.Controls.Add(Me.cmdOK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1633, 560)
        Me.Panel1.TabIndex = 0
        '
        'panRegistrazione2
        '
        Me.panRegistrazione2.BackColor = System.Drawing.Color.Transparent
        Me.panRegistrazione2.Controls.Add(Me.cmdRiepilogoSUEDel)
        Me.panRegistrazione2.Controls.Add(Me.cmdTracciatoXmlDel)
        Me.panRegistrazione2.Controls.Add(Me.cmdDistintaProcedimentoDel)
        Me.panRegistrazione2.Controls.Add(Me.cmdAllegatiRegistrazioneDel)
        Me.panRegistrazione2.Controls.Add(Me.GridAllegatiRegistrazione)
        Me.panRegistrazione2.Controls.Add(Me.cmdAllegatiRegistrazioneAdd)
        Me.panRegistrazione2.Controls.Add(Me.labAllegatiRegistrazione)
        Me.panRegistrazione2.Controls.Add(Me.txtRiepilogoSUE)
        Me.panRegistrazione2.Controls.Add(Me.cmdRiepilogoSUE)
        Me.panRegistrazione2.Controls.Add(Me.txtDistintaProcedimento)
        Me.panRegistrazione2.Controls.Add(Me.cmdDistintaProcedimento)
        Me.panRegistrazione2.Controls.Add(Me.labDistintaProcedimento)
        Me.panRegistrazione2.Controls.Add(Me.txtTracciatoXml)
        Me.panRegistrazione2.Controls.Add(Me.cmdTracciatoXml)
        Me.panRegistrazione2.Controls.Add(Me.labRiepilogoSUE)
        Me.panRegistrazione2.Controls.Add(Me.labTracciatoXml)
        Me.panRegistrazione2.Location = New System.Drawing.Point(8, 297)
        Me.panRegistrazione2.Name = "panRegistrazione2"
        Me.panRegistrazione2.Size = New System.Drawing.Size(800, 210)
        Me.panRegistrazione2.TabIndex = 5
        Me.panRegistrazione2.Text = "Documenti della pratica:"
        Me.panRegistrazione2.UseCompatibleTextRendering = True
        '
        'cmdRiepilogoSUEDel
        '
        Me.cmdRiepilogoSUEDel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRiepilogoSUEDel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdRiepilogoSUEDel.ImageKey = "file_del"
        Me.cmdRiepilogoSUEDel.ImageList = Me.ImageList1
        Me.cmdRiepilogoSUEDel.Location = New System.Drawing.Point(760, 71)
        Me.cmdRiepilogoSUEDel.Name = "cmdRiepilogoSUEDel"
        Me.cmdRiepilogoSUEDel.ShowFocusRectangle = False
        Me.cmdRiepilogoSUEDel.Size = New System.Drawing.Size(30, 22)
        Me.cmdRiepilogoSUEDel.TabIndex = 8
        Me.cmdRiepilogoSUEDel.ToolTipText = "Rimuovi file"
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
        Me.ImageList1.Images.SetKeyName(7, "info")
        '
        'cmdTracciatoXmlDel
        '
        Me.cmdTracciatoXmlDel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdTracciatoXmlDel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdTracciatoXmlDel.ImageKey = "file_del"
        Me.cmdTracciatoXmlDel.ImageList = Me.ImageList1
        Me.cmdTracciatoXmlDel.Location = New System.Drawing.Point(760, 45)
        Me.cmdTracciatoXmlDel.Name = "cmdTracciatoXmlDel"
        Me.cmdTracciatoXmlDel.ShowFocusRectangle = False
        Me.cmdTracciatoXmlDel.Size = New System.Drawing.Size(30, 22)
        Me.cmdTracciatoXmlDel.TabIndex = 5
        Me.cmdTracciatoXmlDel.ToolTipText = "Rimuovi file"
        '
        'cmdDistintaProcedimentoDel
        '
        Me.cmdDistintaProcedimentoDel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDistintaProcedimentoDel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdDistintaProcedimentoDel.ImageKey = "file_del"
        Me.cmdDistintaProcedimentoDel.ImageList = Me.ImageList1
        Me.cmdDistintaProcedimentoDel.Location = New System.Drawing.Point(760, 19)
        Me.cmdDistintaProcedimentoDel.Name = "cmdDistintaProcedimentoDel"
        Me.cmdDistintaProcedimentoDel.ShowFocusRectangle = False
        Me.cmdDistintaProcedimentoDel.Size = New System.Drawing.Size(30, 22)
        Me.cmdDistintaProcedimentoDel.TabIndex = 2
        Me.cmdDistintaProcedimentoDel.ToolTipText = "Rimuovi file"
        '
        'cmdAllegatiRegistrazioneDel
        '
        Me.cmdAllegatiRegistrazioneDel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAllegatiRegistrazioneDel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdAllegatiRegistrazioneDel.ImageKey = "file_del"
        Me.cmdAllegatiRegistrazioneDel.ImageList = Me.ImageList1
        Me.cmdAllegatiRegistrazioneDel.Location = New System.Drawing.Point(760, 98)
        Me.cmdAllegatiRegistrazioneDel.Name = "cmdAllegatiRegistrazioneDel"
        Me.cmdAllegatiRegistrazioneDel.ShowFocusRectangle = False
        Me.cmdAllegatiRegistrazioneDel.Size = New System.Drawing.Size(30, 22)
        Me.cmdAllegatiRegistrazioneDel.TabIndex = 11
        Me.cmdAllegatiRegistrazioneDel.ToolTipText = "Rimuovi allegato"
        '
        'GridAllegatiRegistrazione
        '
        Me.GridAllegatiRegistrazione.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridAllegatiRegistrazione.AutomaticSort = False
        Me.GridAllegatiRegistrazione.BoundMode = Janus.Windows.GridEX.BoundMode.Bound
        Me.GridAllegatiRegistrazione.ColumnAutoResize = True
        GridAllegatiRegistrazione_DesignTimeLayout.LayoutString = resources.GetString("GridAllegatiRegistrazione_DesignTimeLayout.LayoutString")
        Me.GridAllegatiRegistrazione.DesignTimeLayout = GridAllegatiRegistrazione_DesignTimeLayout
        Me.GridAllegatiRegistrazione.GroupByBoxVisible = False
        Me.GridAllegatiRegistrazione.HeaderFormatStyle.TextAlignment = Janus.Windows.GridEX.TextAlignment.Center
        Me.GridAllegatiRegistrazione.HideSelection = Janus.Windows.GridEX.HideSelection.Highlight
        Me.GridAllegatiRegistrazione.Location = New System.Drawing.Point(130, 98)
        Me.GridAllegatiRegistrazione.Name = "GridAllegatiRegistrazione"
        Me.GridAllegatiRegistrazione.Size = New System.Drawing.Size(595, 104)
        Me.GridAllegatiRegistrazione.TabIndex = 9
        '
        'cmdAllegatiRegistrazioneAdd
        '
        Me.cmdAllegatiRegistrazioneAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAllegatiRegistrazioneAdd.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdAllegatiRegistrazioneAdd.ImageKey = "file_add"
        Me.cmdAllegatiRegistrazioneAdd.ImageList = Me.ImageList1
        Me.cmdAllegatiRegistrazioneAdd.Location = New System.Drawing.Point(728, 98)
        Me.cmdAllegatiRegistrazioneAdd.Name = "cmdAllegatiRegistrazioneAdd"
        Me.cmdAllegatiRegistrazioneAdd.ShowFocusRectangle = False
        Me.cmdAllegatiRegistrazioneAdd.Size = New System.Drawing.Size(30, 22)
        Me.cmdAllegatiRegistrazioneAdd.TabIndex = 10
        Me.cmdAllegatiRegistrazioneAdd.ToolTipText = "Aggiungi allegato"
        '
        'labAllegatiRegistrazione
        '
        Me.labAllegatiRegistrazione.AutoSize = True
        Me.labAllegatiRegistrazione.BackColor = System.Drawing.Color.Transparent
        Me.labAllegatiRegistrazione.Location = New System.Drawing.Point(11, 101)
        Me.labAllegatiRegistrazione.Name = "labAllegatiRegistrazione"
        Me.labAllegatiRegistrazione.Size = New System.Drawing.Size(82, 17)
        Me.labAllegatiRegistrazione.TabIndex = 105
        Me.labAllegatiRegistrazione.Text = "Altri documenti:"
        Me.labAllegatiRegistrazione.UseCompatibleTextRendering = True
        '
        'txtRiepilogoSUE
        '
        Me.txtRiepilogoSUE.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRiepilogoSUE.Location = New System.Drawing.Point(130, 72)
        Me.txtRiepilogoSUE.Name = "txtRiepilogoSUE"
        Me.txtRiepilogoSUE.ReadOnly = True
        Me.txtRiepilogoSUE.Size = New System.Drawing.Size(595, 20)
        Me.txtRiepilogoSUE.TabIndex = 6
        '
        'cmdRiepilogoSUE
        '
        Me.cmdRiepilogoSUE.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRiepilogoSUE.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdRiepilogoSUE.ImageKey = "file_open"
        Me.cmdRiepilogoSUE.ImageList = Me.ImageList1
        Me.cmdRiepilogoSUE.Location = New System.Drawing.Point(728, 71)
        Me.cmdRiepilogoSUE.Name = "cmdRiepilogoSUE"
        Me.cmdRiepilogoSUE.ShowFocusRectangle = False
        Me.cmdRiepilogoSUE.Size = New System.Drawing.Size(30, 22)
        Me.cmdRiepilogoSUE.TabIndex = 7
        Me.cmdRiepilogoSUE.ToolTipText = "Seleziona file"
        '
        'txtDistintaProcedimento
        '
        Me.txtDistintaProcedimento.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDistintaProcedimento.Location = New System.Drawing.Point(130, 20)
        Me.txtDistintaProcedimento.Name = "txtDistintaProcedimento"
        Me.txtDistintaProcedimento.ReadOnly = True
        Me.txtDistintaProcedimento.Size = New System.Drawing.Size(595, 20)
        Me.txtDistintaProcedimento.TabIndex = 0
        '
        'cmdDistintaProcedimento
        '
        Me.cmdDistintaProcedimento.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDistintaProcedimento.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdDistintaProcedimento.ImageKey = "file_open"
        Me.cmdDistintaProcedimento.ImageList = Me.ImageList1
        Me.cmdDistintaProcedimento.Location = New System.Drawing.Point(728, 19)
        Me.cmdDistintaProcedimento.Name = "cmdDistintaProcedimento"
        Me.cmdDistintaProcedimento.ShowFocusRectangle = False
        Me.cmdDistintaProcedimento.Size = New System.Drawing.Size(30, 22)
        Me.cmdDistintaProcedimento.TabIndex = 1
        Me.cmdDistintaProcedimento.ToolTipText = "Seleziona file"
        '
        'labDistintaProcedimento
        '
        Me.labDistintaProcedimento.AutoSize = True
        Me.labDistintaProcedimento.BackColor = System.Drawing.Color.Transparent
        Me.labDistintaProcedimento.Location = New System.Drawing.Point(11, 23)
        Me.labDistintaProcedimento.Name = "labDistintaProcedimento"
        Me.labDistintaProcedimento.Size = New System.Drawing.Size(94, 17)
        Me.labDistintaProcedimento.TabIndex = 99
        Me.labDistintaProcedimento.Text = "Modulo regionale:"
        Me.labDistintaProcedimento.UseCompatibleTextRendering = True
        '
        'txtTracciatoXml
        '
        Me.txtTracciatoXml.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTracciatoXml.Location = New System.Drawing.Point(130, 46)
        Me.txtTracciatoXml.Name = "txtTracciatoXml"
        Me.txtTracciatoXml.ReadOnly = True
        Me.txtTracciatoXml.Size = New System.Drawing.Size(595, 20)
        Me.txtTracciatoXml.TabIndex = 3
        '
        'cmdTracciatoXml
        '
        Me.cmdTracciatoXml.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdTracciatoXml.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdTracciatoXml.ImageKey = "file_open"
        Me.cmdTracciatoXml.ImageList = Me.ImageList1
        Me.cmdTracciatoXml.Location = New System.Drawing.Point(728, 45)
        Me.cmdTracciatoXml.Name = "cmdTracciatoXml"
        Me.cmdTracciatoXml.ShowFocusRectangle = False
        Me.cmdTracciatoXml.Size = New System.Drawing.Size(30, 22)
        Me.cmdTracciatoXml.TabIndex = 4
        Me.cmdTracciatoXml.ToolTipText = "Seleziona file"
        '
        'labRiepilogoSUE
        '
        Me.labRiepilogoSUE.AutoSize = True
        Me.labRiepilogoSUE.BackColor = System.Drawing.Color.Transparent
        Me.labRiepilogoSUE.Location = New System.Drawing.Point(11, 75)
        Me.labRiepilogoSUE.Name = "labRiepilogoSUE"
        Me.labRiepilogoSUE.Size = New System.Drawing.Size(103, 17)
        Me.labRiepilogoSUE.TabIndex = 102
        Me.labRiepilogoSUE.Text = "Distinta di riepilogo:"
        Me.labRiepilogoSUE.UseCompatibleTextRendering = True
        '
        'labTracciatoXml
        '
        Me.labTracciatoXml.AutoSize = True
        Me.labTracciatoXml.BackColor = System.Drawing.Color.Transparent
        Me.labTracciatoXml.Location = New System.Drawing.Point(11, 49)
        Me.labTracciatoXml.Name = "labTracciatoXml"
        Me.labTracciatoXml.Size = New System.Drawing.Size(75, 17)
        Me.labTracciatoXml.TabIndex = 96
        Me.labTracciatoXml.Text = "Tracciato xml:"
        Me.labTracciatoXml.UseCompatibleTextRendering = True
        '
        'panIntegrazione
        '
        Me.panIntegrazione.BackColor = System.Drawing.Color.Transparent
        Me.panIntegrazione.Controls.Add(Me.labTipoCooperazione)
        Me.panIntegrazione.Controls.Add(Me.cboTipoCooperazione)
        Me.panIntegrazione.Controls.Add(Me.cmdAllegatiIntegrazioneDel)
        Me.panIntegrazione.Controls.Add(Me.GridAllegatiIntegrazione)
        Me.panIntegrazione.Controls.Add(Me.cmdAllegatiIntegrazioneAdd)
        Me.panIntegrazione.Location = New System.Drawing.Point(820, 302)
        Me.panIntegrazione.Name = "panIntegrazione"
        Me.panIntegrazione.Size = New System.Drawing.Size(800, 160)
        Me.panIntegrazione.TabIndex = 5
        Me.panIntegrazione.Text = "Documenti allegati:"
        '
        'labTipoCooperazione
        '
        Me.labTipoCooperazione.AutoSize = True
        Me.labTipoCooperazione.BackColor = System.Drawing.Color.Transparent
        Me.labTipoCooperazione.Location = New System.Drawing.Point(11, 23)
        Me.labTipoCooperazione.Name = "labTipoCooperazione"
        Me.labTipoCooperazione.Size = New System.Drawing.Size(108, 17)
        Me.labTipoCooperazione.TabIndex = 97
        Me.labTipoCooperazione.Text = "Tipo comunicazione:"
        Me.labTipoCooperazione.UseCompatibleTextRendering = True
        '
        'cboTipoCooperazione
        '
        Me.cboTipoCooperazione.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboTipoCooperazione.ComboStyle = Janus.Windows.EditControls.ComboStyle.DropDownList
        Me.cboTipoCooperazione.Location = New System.Drawing.Point(125, 19)
        Me.cboTipoCooperazione.Name = "cboTipoCooperazione"
        Me.cboTipoCooperazione.Size = New System.Drawing.Size(632, 20)
        Me.cboTipoCooperazione.TabIndex = 0
        '
        'cmdAllegatiIntegrazioneDel
        '
        Me.cmdAllegatiIntegrazioneDel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAllegatiIntegrazioneDel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdAllegatiIntegrazioneDel.ImageKey = "file_del"
        Me.cmdAllegatiIntegrazioneDel.ImageList = Me.ImageList1
        Me.cmdAllegatiIntegrazioneDel.Location = New System.Drawing.Point(760, 70)
        Me.cmdAllegatiIntegrazioneDel.Name = "cmdAllegatiIntegrazioneDel"
        Me.cmdAllegatiIntegrazioneDel.ShowFocusRectangle = False
        Me.cmdAllegatiIntegrazioneDel.Size = New System.Drawing.Size(30, 22)
        Me.cmdAllegatiIntegrazioneDel.TabIndex = 2
        Me.cmdAllegatiIntegrazioneDel.ToolTipText = "Rimuovi allegato"
        '
        'GridAllegatiIntegrazione
        '
        Me.GridAllegatiIntegrazione.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridAllegatiIntegrazione.AutomaticSort = False
        Me.GridAllegatiIntegrazione.BoundMode = Janus.Windows.GridEX.BoundMode.Bound
        GridAllegatiIntegrazione_DesignTimeLayout.LayoutString = resources.GetString("GridAllegatiIntegrazione_DesignTimeLayout.LayoutString")
        Me.GridAllegatiIntegrazione.DesignTimeLayout = GridAllegatiIntegrazione_DesignTimeLayout
        Me.GridAllegatiIntegrazione.GroupByBoxVisible = False
        Me.GridAllegatiIntegrazione.HeaderFormatStyle.TextAlignment = Janus.Windows.GridEX.TextAlignment.Center
        Me.GridAllegatiIntegrazione.HideSelection = Janus.Windows.GridEX.HideSelection.Highlight
        Me.GridAllegatiIntegrazione.Location = New System.Drawing.Point(14, 46)
        Me.GridAllegatiIntegrazione.Name = "GridAllegatiIntegrazione"
        Me.GridAllegatiIntegrazione.Size = New System.Drawing.Size(743, 104)
        Me.GridAllegatiIntegrazione.TabIndex = 1
        '
        'cmdAllegatiIntegrazioneAdd
        '
        Me.cmdAllegatiIntegrazioneAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAllegatiIntegrazioneAdd.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdAllegatiIntegrazioneAdd.ImageKey = "file_add"
        Me.cmdAllegatiIntegrazioneAdd.ImageList = Me.ImageList1
        Me.cmdAllegatiIntegrazioneAdd.Location = New System.Drawing.Point(760, 46)
        Me.cmdAllegatiIntegrazioneAdd.Name = "cmdAllegatiIntegrazioneAdd"
        Me.cmdAllegatiIntegrazioneAdd.ShowFocusRectangle = False
        Me.cmdAllegatiIntegrazioneAdd.Size = New System.Drawing.Size(30, 22)
        Me.cmdAllegatiIntegrazioneAdd.TabIndex = 1
        Me.cmdAllegatiIntegrazioneAdd.ToolTipText = "Aggiungi allegato"
        '
        'cmdHelp
        '
        Me.cmdHelp.ImageKey = "help"
        Me.cmdHelp.ImageList = Me.ImageList1
        Me.cmdHelp.Location = New System.Drawing.Point(586, 513)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(42, 24)
        Me.cmdHelp.TabIndex = 12
        '
        'panEntiDestinatari
        '
        Me.panEntiDestinatari.BackColor = System.Drawing.Color.Transparent
        Me.panEntiDestinatari.Controls.Add(Me.GridEntiDestinatari)
        Me.panEntiDestinatari.Location = New System.Drawing.Point(820, 166)
        Me.panEntiDestinatari.Name = "panEntiDestinatari"
        Me.panEntiDestinatari.Size = New System.Drawing.Size(730, 130)
        Me.panEntiDestinatari.TabIndex = 4
        Me.panEntiDestinatari.Text = "Enti destinatari:"
        Me.panEntiDestinatari.UseCompatibleTextRendering = True
        Me.panEntiDestinatari.Visible = False
        '
        'GridEntiDestinatari
        '
        Me.GridEntiDestinatari.AllowEdit = Janus.Windows.GridEX.InheritableBoolean.[True]
        Me.GridEntiDestinatari.AutomaticSort = False
        Me.GridEntiDestinatari.BackColor = System.Drawing.Color.LightGray
        Me.GridEntiDestinatari.BoundMode = Janus.Windows.GridEX.BoundMode.Bound
        GridEntiDestinatari_DesignTimeLayout.LayoutString = resources.GetString("GridEntiDestinatari_DesignTimeLayout.LayoutString")
        Me.GridEntiDestinatari.DesignTimeLayout = GridEntiDestinatari_DesignTimeLayout
        Me.GridEntiDestinatari.GroupByBoxVisible = False
        Me.GridEntiDestinatari.HeaderFormatStyle.TextAlignment = Janus.Windows.GridEX.TextAlignment.Center
        Me.GridEntiDestinatari.HideSelection = Janus.Windows.GridEX.HideSelection.Highlight
        Me.GridEntiDestinatari.Location = New System.Drawing.Point(14, 20)
        Me.GridEntiDestinatari.Name = "GridEntiDestinatari"
        Me.GridEntiDestinatari.RowFormatStyle.BackColor = System.Drawing.Color.LightGray
        Me.GridEntiDestinatari.Size = New System.Drawing.Size(706, 100)
        Me.GridEntiDestinatari.TabIndex = 0
        '
        'panRegistrazione1
        '
        Me.panRegistrazione1.BackColor = System.Drawing.Color.Transparent
        Me.panRegistrazione1.Controls.Add(Me.txtZIPFile)
        Me.panRegistrazione1.Controls.Add(Me.cmdZIPFile)
        Me.panRegistrazione1.Controls.Add(Me.labZIPFile)
        Me.panRegistrazione1.Location = New System.Drawing.Point(8, 242)
        Me.panRegistrazione1.Name = "panRegistrazione1"
        Me.panRegistrazione1.Size = New System.Drawing.Size(800, 49)
        Me.panRegistrazione1.TabIndex = 5
        Me.panRegistrazione1.Text = "Archivio pratica completa:"
        Me.panRegistrazione1.UseCompatibleTextRendering = True
        '
        'txtZIPFile
        '
        Me.txtZIPFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtZIPFile.Location = New System.Drawing.Point(125, 20)
        Me.txtZIPFile.Name = "txtZIPFile"
        Me.txtZIPFile.ReadOnly = True
        Me.txtZIPFile.Size = New System.Drawing.Size(632, 20)
        Me.txtZIPFile.TabIndex = 0
        '
        'cmdZIPFile
        '
        Me.cmdZIPFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdZIPFile.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdZIPFile.ImageKey = "file_open"
        Me.cmdZIPFile.ImageList = Me.ImageList1
        Me.cmdZIPFile.Location = New System.Drawing.Point(760, 19)
        Me.cmdZIPFile.Name = "cmdZIPFile"
        Me.cmdZIPFile.ShowFocusRectangle = False
        Me.cmdZIPFile.Size = New System.Drawing.Size(30, 22)
        Me.cmdZIPFile.TabIndex = 1
        Me.cmdZIPFile.ToolTipText = "Seleziona il file da allegare come distinta modello attività"
        '
        'labZIPFile
        '
        Me.labZIPFile.AutoSize = True
        Me.labZIPFile.BackColor = System.Drawing.Color.Transparent
        Me.labZIPFile.Location = New System.Drawing.Point(11, 23)
        Me.labZIPFile.Name = "labZIPFile"
        Me.labZIPFile.Size = New System.Drawing.Size(85, 17)
        Me.labZIPFile.TabIndex = 96
        Me.labZIPFile.Text = "File da allegare:"
        Me.labZIPFile.UseCompatibleTextRendering = True
        '
        'panLegale
        '
        Me.panLegale.BackColor = System.Drawing.Color.Transparent
        Me.panLegale.Controls.Add(Me.txtLegaleNome)
        Me.panLegale.Controls.Add(Me.labLegaleNome)
        Me.panLegale.Controls.Add(Me.txtLegaleCognome)
        Me.panLegale.Controls.Add(Me.labLegaleCognome)
        Me.panLegale.Controls.Add(Me.txtLegaleCodiceFiscale)
        Me.panLegale.Controls.Add(Me.labLegaleCodiceFiscale)
        Me.panLegale.Location = New System.Drawing.Point(820, 111)
        Me.panLegale.Name = "panLegale"
        Me.panLegale.Size = New System.Drawing.Size(730, 49)
        Me.panLegale.TabIndex = 3
        Me.panLegale.Text = "Dati del legale rappresentante:"
        Me.panLegale.UseCompatibleTextRendering = True
        Me.panLegale.Visible = False
        '
        'txtLegaleNome
        '
        Me.txtLegaleNome.BackColor = System.Drawing.Color.LightGray
        Me.txtLegaleNome.Location = New System.Drawing.Point(363, 20)
        Me.txtLegaleNome.Name = "txtLegaleNome"
        Me.txtLegaleNome.ReadOnly = True
        Me.txtLegaleNome.Size = New System.Drawing.Size(120, 20)
        Me.txtLegaleNome.TabIndex = 1
        '
        'labLegaleNome
        '
        Me.labLegaleNome.AutoSize = True
        Me.labLegaleNome.BackColor = System.Drawing.Color.Transparent
        Me.labLegaleNome.Location = New System.Drawing.Point(265, 23)
        Me.labLegaleNome.Name = "labLegaleNome"
        Me.labLegaleNome.Size = New System.Drawing.Size(38, 17)
        Me.labLegaleNome.TabIndex = 101
        Me.labLegaleNome.Text = "Nome:"
        Me.labLegaleNome.UseCompatibleTextRendering = True
        '
        'txtLegaleCognome
        '
        Me.txtLegaleCognome.BackColor = System.Drawing.Color.LightGray
        Me.txtLegaleCognome.Location = New System.Drawing.Point(125, 20)
        Me.txtLegaleCognome.Name = "txtLegaleCognome"
        Me.txtLegaleCognome.ReadOnly = True
        Me.txtLegaleCognome.Size = New System.Drawing.Size(120, 20)
        Me.txtLegaleCognome.TabIndex = 0
        '
        'labLegaleCognome
        '
        Me.labLegaleCognome.AutoSize = True
        Me.labLegaleCognome.BackColor = System.Drawing.Color.Transparent
        Me.labLegaleCognome.Location = New System.Drawing.Point(11, 23)
        Me.labLegaleCognome.Name = "labLegaleCognome"
        Me.labLegaleCognome.Size = New System.Drawing.Size(56, 17)
        Me.labLegaleCognome.TabIndex = 96
        Me.labLegaleCognome.Text = "Cognome:"
        Me.labLegaleCognome.UseCompatibleTextRendering = True
        '
        'txtLegaleCodiceFiscale
        '
        Me.txtLegaleCodiceFiscale.BackColor = System.Drawing.Color.LightGray
        Me.txtLegaleCodiceFiscale.Location = New System.Drawing.Point(600, 20)
        Me.txtLegaleCodiceFiscale.Name = "txtLegaleCodiceFiscale"
        Me.txtLegaleCodiceFiscale.ReadOnly = True
        Me.txtLegaleCodiceFiscale.Size = New System.Drawing.Size(120, 20)
        Me.txtLegaleCodiceFiscale.TabIndex = 2
        '
        'labLegaleCodiceFiscale
        '
        Me.labLegaleCodiceFiscale.AutoSize = True
        Me.labLegaleCodiceFiscale.BackColor = System.Drawing.Color.Transparent
        Me.labLegaleCodiceFiscale.Location = New System.Drawing.Point(502, 23)
        Me.labLegaleCodiceFiscale.Name = "labLegaleCodiceFiscale"
        Me.labLegaleCodiceFiscale.Size = New System.Drawing.Size(78, 17)
        Me.labLegaleCodiceFiscale.TabIndex = 88
        Me.labLegaleCodiceFiscale.Text = "Codice fiscale:"
        Me.labLegaleCodiceFiscale.UseCompatibleTextRendering = True
        '
        'panImpresa
        '
        Me.panImpresa.BackColor = System.Drawing.Color.Transparent
        Me.panImpresa.Controls.Add(Me.txtImpresaPartitaIVA)
        Me.panImpresa.Controls.Add(Me.labImpresaPartitaIVA)
        Me.panImpresa.Controls.Add(Me.txtImpresaIndirizzo)
        Me.panImpresa.Controls.Add(Me.labImpresaIndirizzo)
        Me.panImpresa.Controls.Add(Me.txtImpresaDenominazione)
        Me.panImpresa.Controls.Add(Me.txtImpresaCodiceFiscale)
        Me.panImpresa.Controls.Add(Me.labImpresaCodiceFiscale)
        Me.panImpresa.Controls.Add(Me.labImpresaDenominazione)
        Me.panImpresa.Location = New System.Drawing.Point(820, 4)
        Me.panImpresa.Name = "panImpresa"
        Me.panImpresa.Size = New System.Drawing.Size(730, 101)
        Me.panImpresa.TabIndex = 2
        Me.panImpresa.Text = "Dati dell'impresa:"
        Me.panImpresa.UseCompatibleTextRendering = True
        Me.panImpresa.Visible = False
        '
        'txtImpresaPartitaIVA
        '
        Me.txtImpresaPartitaIVA.BackColor = System.Drawing.Color.LightGray
        Me.txtImpresaPartitaIVA.Location = New System.Drawing.Point(363, 46)
        Me.txtImpresaPartitaIVA.Name = "txtImpresaPartitaIVA"
        Me.txtImpresaPartitaIVA.ReadOnly = True
        Me.txtImpresaPartitaIVA.Size = New System.Drawing.Size(120, 20)
        Me.txtImpresaPartitaIVA.TabIndex = 2
        '
        'labImpresaPartitaIVA
        '
        Me.labImpresaPartitaIVA.AutoSize = True
        Me.labImpresaPartitaIVA.BackColor = System.Drawing.Color.Transparent
        Me.labImpresaPartitaIVA.Location = New System.Drawing.Point(265, 49)
        Me.labImpresaPartitaIVA.Name = "labImpresaPartitaIVA"
        Me.labImpresaPartitaIVA.Size = New System.Drawing.Size(61, 17)
        Me.labImpresaPartitaIVA.TabIndex = 101
        Me.labImpresaPartitaIVA.Text = "Partita IVA:"
        Me.labImpresaPartitaIVA.UseCompatibleTextRendering = True
        '
        'txtImpresaIndirizzo
        '
        Me.txtImpresaIndirizzo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtImpresaIndirizzo.BackColor = System.Drawing.Color.LightGray
        Me.txtImpresaIndirizzo.Location = New System.Drawing.Point(125, 72)
        Me.txtImpresaIndirizzo.Name = "txtImpresaIndirizzo"
        Me.txtImpresaIndirizzo.ReadOnly = True
        Me.txtImpresaIndirizzo.Size = New System.Drawing.Size(595, 20)
        Me.txtImpresaIndirizzo.TabIndex = 4
        '
        'labImpresaIndirizzo
        '
        Me.labImpresaIndirizzo.AutoSize = True
        Me.labImpresaIndirizzo.BackColor = System.Drawing.Color.Transparent
        Me.labImpresaIndirizzo.Location = New System.Drawing.Point(11, 75)
        Me.labImpresaIndirizzo.Name = "labImpresaIndirizzo"
        Me.labImpresaIndirizzo.Size = New System.Drawing.Size(50, 17)
        Me.labImpresaIndirizzo.TabIndex = 99
        Me.labImpresaIndirizzo.Text = "Indirizzo:"
        Me.labImpresaIndirizzo.UseCompatibleTextRendering = True
        '
        'txtImpresaDenominazione
        '
        Me.txtImpresaDenominazione.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtImpresaDenominazione.BackColor = System.Drawing.Color.LightGray
        Me.txtImpresaDenominazione.Location = New System.Drawing.Point(125, 20)
        Me.txtImpresaDenominazione.Name = "txtImpresaDenominazione"
        Me.txtImpresaDenominazione.ReadOnly = True
        Me.txtImpresaDenominazione.Size = New System.Drawing.Size(595, 20)
        Me.txtImpresaDenominazione.TabIndex = 0
        '
        'txtImpresaCodiceFiscale
        '
        Me.txtImpresaCodiceFiscale.BackColor = System.Drawing.Color.LightGray
        Me.txtImpresaCodiceFiscale.Location = New System.Drawing.Point(125, 46)
        Me.txtImpresaCodiceFiscale.Name = "txtImpresaCodiceFiscale"
        Me.txtImpresaCodiceFiscale.ReadOnly = True
        Me.txtImpresaCodiceFiscale.Size = New System.Drawing.Size(120, 20)
        Me.txtImpresaCodiceFiscale.TabIndex = 1
        '
        'labImpresaCodiceFiscale
        '
        Me.labImpresaCodiceFiscale.AutoSize = True
        Me.labImpresaCodiceFiscale.BackColor = System.Drawing.Color.Transparent
        Me.labImpresaCodiceFiscale.Location = New System.Drawing.Point(11, 49)
        Me.labImpresaCodiceFiscale.Name = "labImpresaCodiceFiscale"
        Me.labImpresaCodiceFiscale.Size = New System.Drawing.Size(78, 17)
        Me.labImpresaCodiceFiscale.TabIndex = 96
        Me.labImpresaCodiceFiscale.Text = "Codice fiscale:"
        Me.labImpresaCodiceFiscale.UseCompatibleTextRendering = True
        '
        'labImpresaDenominazione
        '
        Me.labImpresaDenominazione.AutoSize = True
        Me.labImpresaDenominazione.BackColor = System.Drawing.Color.Transparent
        Me.labImpresaDenominazione.Location = New System.Drawing.Point(11, 23)
        Me.labImpresaDenominazione.Name = "labImpresaDenominazione"
        Me.labImpresaDenominazione.Size = New System.Drawing.Size(86, 17)
        Me.labImpresaDenominazione.TabIndex = 85
        Me.labImpresaDenominazione.Text = "Denominazione:"
        Me.labImpresaDenominazione.UseCompatibleTextRendering = True
        '
        'panPratica
        '
        Me.panPratica.BackColor = System.Drawing.Color.Transparent
        Me.panPratica.Controls.Add(Me.txtCodiceIntegrazione)
        Me.panPratica.Controls.Add(Me.labCodiceIntegrazione)
        Me.panPratica.Controls.Add(Me.txtCodiceMUTA)
        Me.panPratica.Controls.Add(Me.labCodiceMUTA)
        Me.panPratica.Controls.Add(Me.txtNumeroProtocollo)
        Me.panPratica.Controls.Add(Me.txtCodicePratica)
        Me.panPratica.Controls.Add(Me.labCodicePratica)
        Me.panPratica.Controls.Add(Me.txtOggetto)
        Me.panPratica.Controls.Add(Me.labOggetto)
        Me.panPratica.Controls.Add(Me.txtCodiceIstanza)
        Me.panPratica.Controls.Add(Me.labNumeroProtocollo)
        Me.panPratica.Controls.Add(Me.txtDataProtocollo)
        Me.panPratica.Controls.Add(Me.labDataProtocollo)
        Me.panPratica.Controls.Add(Me.labCodiceIstanza)
        Me.panPratica.Location = New System.Drawing.Point(8, 110)
        Me.panPratica.Name = "panPratica"
        Me.panPratica.Size = New System.Drawing.Size(800, 126)
        Me.panPratica.TabIndex = 1
        Me.panPratica.Text = "Dati della pratica SUAP:"
        Me.panPratica.UseCompatibleTextRendering = True
        '
        'txtCodiceIntegrazione
        '
        Me.txtCodiceIntegrazione.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCodiceIntegrazione.BackColor = System.Drawing.Color.LightGray
        Me.txtCodiceIntegrazione.Location = New System.Drawing.Point(125, 98)
        Me.txtCodiceIntegrazione.Name = "txtCodiceIntegrazione"
        Me.txtCodiceIntegrazione.ReadOnly = True
        Me.txtCodiceIntegrazione.Size = New System.Drawing.Size(665, 20)
        Me.txtCodiceIntegrazione.TabIndex = 8
        '
        'labCodiceIntegrazione
        '
        Me.labCodiceIntegrazione.AutoSize = True
        Me.labCodiceIntegrazione.BackColor = System.Drawing.Color.Transparent
        Me.labCodiceIntegrazione.Location = New System.Drawing.Point(11, 101)
        Me.labCodiceIntegrazione.Name = "labCodiceIntegrazione"
        Me.labCodiceIntegrazione.Size = New System.Drawing.Size(108, 17)
        Me.labCodiceIntegrazione.TabIndex = 123
        Me.labCodiceIntegrazione.Text = "Codice integrazione:"
        Me.labCodiceIntegrazione.UseCompatibleTextRendering = True
        '
        'txtCodiceMUTA
        '
        Me.txtCodiceMUTA.BackColor = System.Drawing.Color.LightGray
        Me.txtCodiceMUTA.Location = New System.Drawing.Point(450, 72)
        Me.txtCodiceMUTA.Name = "txtCodiceMUTA"
        Me.txtCodiceMUTA.ReadOnly = True
        Me.txtCodiceMUTA.Size = New System.Drawing.Size(110, 20)
        Me.txtCodiceMUTA.TabIndex = 5
        '
        'labCodiceMUTA
        '
        Me.labCodiceMUTA.AutoSize = True
        Me.labCodiceMUTA.BackColor = System.Drawing.Color.Transparent
        Me.labCodiceMUTA.Location = New System.Drawing.Point(360, 75)
        Me.labCodiceMUTA.Name = "labCodiceMUTA"
        Me.labCodiceMUTA.Size = New System.Drawing.Size(78, 17)
        Me.labCodiceMUTA.TabIndex = 114
        Me.labCodiceMUTA.Text = "Codice MUTA:"
        Me.labCodiceMUTA.UseCompatibleTextRendering = True
        '
        'txtNumeroProtocollo
        '
        Me.txtNumeroProtocollo.BackColor = System.Drawing.Color.LightGray
        Me.txtNumeroProtocollo.Location = New System.Drawing.Point(125, 46)
        Me.txtNumeroProtocollo.Name = "txtNumeroProtocollo"
        Me.txtNumeroProtocollo.ReadOnly = True
        Me.txtNumeroProtocollo.Size = New System.Drawing.Size(220, 20)
        Me.txtNumeroProtocollo.TabIndex = 2
        '
        'txtCodicePratica
        '
        Me.txtCodicePratica.BackColor = System.Drawing.Color.LightGray
        Me.txtCodicePratica.Location = New System.Drawing.Point(125, 72)
        Me.txtCodicePratica.Name = "txtCodicePratica"
        Me.txtCodicePratica.ReadOnly = True
        Me.txtCodicePratica.Size = New System.Drawing.Size(220, 20)
        Me.txtCodicePratica.TabIndex = 4
        '
        'labCodicePratica
        '
        Me.labCodicePratica.AutoSize = True
        Me.labCodicePratica.BackColor = System.Drawing.Color.Transparent
        Me.labCodicePratica.Location = New System.Drawing.Point(11, 75)
        Me.labCodicePratica.Name = "labCodicePratica"
        Me.labCodicePratica.Size = New System.Drawing.Size(80, 17)
        Me.labCodicePratica.TabIndex = 109
        Me.labCodicePratica.Text = "Codice pratica:"
        Me.labCodicePratica.UseCompatibleTextRendering = True
        '
        'txtOggetto
        '
        Me.txtOggetto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOggetto.BackColor = System.Drawing.Color.LightGray
        Me.txtOggetto.Location = New System.Drawing.Point(450, 20)
        Me.txtOggetto.Name = "txtOggetto"
        Me.txtOggetto.ReadOnly = True
        Me.txtOggetto.Size = New System.Drawing.Size(340, 20)
        Me.txtOggetto.TabIndex = 1
        '
        'labOggetto
        '
        Me.labOggetto.AutoSize = True
        Me.labOggetto.BackColor = System.Drawing.Color.Transparent
        Me.labOggetto.Location = New System.Drawing.Point(360, 23)
        Me.labOggetto.Name = "labOggetto"
        Me.labOggetto.Size = New System.Drawing.Size(48, 17)
        Me.labOggetto.TabIndex = 100
        Me.labOggetto.Text = "Oggetto:"
        Me.labOggetto.UseCompatibleTextRendering = True
        '
        'txtCodiceIstanza
        '
        Me.txtCodiceIstanza.BackColor = System.Drawing.Color.LightGray
        Me.txtCodiceIstanza.Location = New System.Drawing.Point(125, 20)
        Me.txtCodiceIstanza.Name = "txtCodiceIstanza"
        Me.txtCodiceIstanza.ReadOnly = True
        Me.txtCodiceIstanza.Size = New System.Drawing.Size(220, 20)
        Me.txtCodiceIstanza.TabIndex = 0
        '
        'labNumeroProtocollo
        '
        Me.labNumeroProtocollo.AutoSize = True
        Me.labNumeroProtocollo.BackColor = System.Drawing.Color.Transparent
        Me.labNumeroProtocollo.Location = New System.Drawing.Point(11, 49)
        Me.labNumeroProtocollo.Name = "labNumeroProtocollo"
        Me.labNumeroProtocollo.Size = New System.Drawing.Size(100, 17)
        Me.labNumeroProtocollo.TabIndex = 96
        Me.labNumeroProtocollo.Text = "Numero protocollo:"
        Me.labNumeroProtocollo.UseCompatibleTextRendering = True
        '
        'txtDataProtocollo
        '
        Me.txtDataProtocollo.BackColor = System.Drawing.Color.LightGray
        Me.txtDataProtocollo.Location = New System.Drawing.Point(450, 46)
        Me.txtDataProtocollo.Name = "txtDataProtocollo"
        Me.txtDataProtocollo.ReadOnly = True
        Me.txtDataProtocollo.Size = New System.Drawing.Size(110, 20)
        Me.txtDataProtocollo.TabIndex = 3
        '
        'labDataProtocollo
        '
        Me.labDataProtocollo.AutoSize = True
        Me.labDataProtocollo.BackColor = System.Drawing.Color.Transparent
        Me.labDataProtocollo.Location = New System.Drawing.Point(360, 49)
        Me.labDataProtocollo.Name = "labDataProtocollo"
        Me.labDataProtocollo.Size = New System.Drawing.Size(84, 17)
        Me.labDataProtocollo.TabIndex = 88
        Me.labDataProtocollo.Text = "Data protocollo:"
        Me.labDataProtocollo.UseCompatibleTextRendering = True
        '
        'labCodiceIstanza
        '
        Me.labCodiceIstanza.AutoSize = True
        Me.labCodiceIstanza.BackColor = System.Drawing.Color.Transparent
        Me.labCodiceIstanza.Location = New System.Drawing.Point(11, 23)
        Me.labCodiceIstanza.Name = "labCodiceIstanza"
        Me.labCodiceIstanza.Size = New System.Drawing.Size(82, 17)
        Me.labCodiceIstanza.TabIndex = 85
        Me.labCodiceIstanza.Text = "Codice istanza:"
        Me.labCodiceIstanza.UseCompatibleTextRendering = True
        '
        'panDatiIdentificativi
        '
        Me.panDatiIdentificativi.BackColor = System.Drawing.Color.Transparent
        Me.panDatiIdentificativi.Controls.Add(Me.txtEmailPEC)
        Me.panDatiIdentificativi.Controls.Add(Me.txtComune)
        Me.panDatiIdentificativi.Controls.Add(Me.labComune)
        Me.panDatiIdentificativi.Controls.Add(Me.txtCodiceAmministrazione)
        Me.panDatiIdentificativi.Controls.Add(Me.txtCodiceAOO)
        Me.panDatiIdentificativi.Controls.Add(Me.labCodiceAOO)
        Me.panDatiIdentificativi.Controls.Add(Me.txtDenominazione)
        Me.panDatiIdentificativi.Controls.Add(Me.labDenominazione)
        Me.panDatiIdentificativi.Controls.Add(Me.labCodiceAmministrazione)
        Me.panDatiIdentificativi.Controls.Add(Me.labIdentificativoSUAP)
        Me.panDatiIdentificativi.Location = New System.Drawing.Point(8, 4)
        Me.panDatiIdentificativi.Name = "panDatiIdentificativi"
        Me.panDatiIdentificativi.Size = New System.Drawing.Size(800, 100)
        Me.panDatiIdentificativi.TabIndex = 0
        Me.panDatiIdentificativi.Text = "Dati identificativi SUAP:"
        Me.panDatiIdentificativi.UseCompatibleTextRendering = True
        '
        'txtEmailPEC
        '
        Me.txtEmailPEC.BackColor = System.Drawing.Color.LightGray
        Me.txtEmailPEC.Location = New System.Drawing.Point(495, 46)
        Me.txtEmailPEC.Name = "txtEmailPEC"
        Me.txtEmailPEC.ReadOnly = True
        Me.txtEmailPEC.Size = New System.Drawing.Size(220, 20)
        Me.txtEmailPEC.TabIndex = 2
        '
        'txtComune
        '
        Me.txtComune.BackColor = System.Drawing.Color.LightGray
        Me.txtComune.Location = New System.Drawing.Point(125, 46)
        Me.txtComune.Name = "txtComune"
        Me.txtComune.ReadOnly = True
        Me.txtComune.Size = New System.Drawing.Size(220, 20)
        Me.txtComune.TabIndex = 1
        '
        'labComune
        '
        Me.labComune.AutoSize = True
        Me.labComune.BackColor = System.Drawing.Color.Transparent
        Me.labComune.Location = New System.Drawing.Point(11, 49)
        Me.labComune.Name = "labComune"
        Me.labComune.Size = New System.Drawing.Size(50, 17)
        Me.labComune.TabIndex = 98
        Me.labComune.Text = "Comune:"
        Me.labComune.UseCompatibleTextRendering = True
        '
        'txtCodiceAmministrazione
        '
        Me.txtCodiceAmministrazione.BackColor = System.Drawing.Color.LightGray
        Me.txtCodiceAmministrazione.Location = New System.Drawing.Point(495, 72)
        Me.txtCodiceAmministrazione.Name = "txtCodiceAmministrazione"
        Me.txtCodiceAmministrazione.ReadOnly = True
        Me.txtCodiceAmministrazione.Size = New System.Drawing.Size(220, 20)
        Me.txtCodiceAmministrazione.TabIndex = 4
        '
        'txtCodiceAOO
        '
        Me.txtCodiceAOO.BackColor = System.Drawing.Color.LightGray
        Me.txtCodiceAOO.Location = New System.Drawing.Point(125, 72)
        Me.txtCodiceAOO.Name = "txtCodiceAOO"
        Me.txtCodiceAOO.ReadOnly = True
        Me.txtCodiceAOO.Size = New System.Drawing.Size(220, 20)
        Me.txtCodiceAOO.TabIndex = 3
        '
        'labCodiceAOO
        '
        Me.labCodiceAOO.AutoSize = True
        Me.labCodiceAOO.BackColor = System.Drawing.Color.Transparent
        Me.labCodiceAOO.Location = New System.Drawing.Point(11, 75)
        Me.labCodiceAOO.Name = "labCodiceAOO"
        Me.labCodiceAOO.Size = New System.Drawing.Size(71, 17)
        Me.labCodiceAOO.TabIndex = 96
        Me.labCodiceAOO.Text = "Codice AOO:"
        Me.labCodiceAOO.UseCompatibleTextRendering = True
        '
        'txtDenominazione
        '
        Me.txtDenominazione.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDenominazione.BackColor = System.Drawing.Color.LightGray
        Me.txtDenominazione.Location = New System.Drawing.Point(125, 20)
        Me.txtDenominazione.Name = "txtDenominazione"
        Me.txtDenominazione.ReadOnly = True
        Me.txtDenominazione.Size = New System.Drawing.Size(665, 20)
        Me.txtDenominazione.TabIndex = 0
        '
        'labDenominazione
        '
        Me.labDenominazione.AutoSize = True
        Me.labDenominazione.BackColor = System.Drawing.Color.Transparent
        Me.labDenominazione.Location = New System.Drawing.Point(11, 23)
        Me.labDenominazione.Name = "labDenominazione"
        Me.labDenominazione.Size = New System.Drawing.Size(86, 17)
        Me.labDenominazione.TabIndex = 92
        Me.labDenominazione.Text = "Denominazione:"
        Me.labDenominazione.UseCompatibleTextRendering = True
        '
        'labCodiceAmministrazione
        '
        Me.labCodiceAmministrazione.AutoSize = True
        Me.labCodiceAmministrazione.BackColor = System.Drawing.Color.Transparent
        Me.labCodiceAmministrazione.Location = New System.Drawing.Point(360, 75)
        Me.labCodiceAmministrazione.Name = "labCodiceAmministrazione"
        Me.labCodiceAmministrazione.Size = New System.Drawing.Size(130, 17)
        Me.labCodiceAmministrazione.TabIndex = 88
        Me.labCodiceAmministrazione.Text = "Codice Amministrazione:"
        Me.labCodiceAmministrazione.UseCompatibleTextRendering = True
        '
        'labIdentificativoSUAP
        '
        Me.labIdentificativoSUAP.AutoSize = True
        Me.labIdentificativoSUAP.BackColor = System.Drawing.Color.Transparent
        Me.labIdentificativoSUAP.Location = New System.Drawing.Point(360, 49)
        Me.labIdentificativoSUAP.Name = "labIdentificativoSUAP"
        Me.labIdentificativoSUAP.Size = New System.Drawing.Size(55, 17)
        Me.labIdentificativoSUAP.TabIndex = 85
        Me.labIdentificativoSUAP.Text = "Mail PEC:"
        Me.labIdentificativoSUAP.UseCompatibleTextRendering = True
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdAnnulla.Location = New System.Drawing.Point(724, 513)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.Size = New System.Drawing.Size(84, 24)
        Me.cmdAnnulla.TabIndex = 11
        Me.cmdAnnulla.Text = "Annulla"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(634, 513)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(84, 24)
        Me.cmdOK.TabIndex = 10
        Me.cmdOK.Text = "Invia"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'frmRichiestaDettaglio
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdAnnulla
        Me.ClientSize = New System.Drawing.Size(1633, 560)
        Me.Controls.Add(Me.Panel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRichiestaDettaglio"
        Me.Text = "Richiesta comunicazione ente"
        CType(Me.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.panRegistrazione2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panRegistrazione2.ResumeLayout(False)
        Me.panRegistrazione2.PerformLayout()
        CType(Me.GridAllegatiRegistrazione, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.panIntegrazione, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panIntegrazione.ResumeLayout(False)
        Me.panIntegrazione.PerformLayout()
        CType(Me.GridAllegatiIntegrazione, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.panEntiDestinatari, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panEntiDestinatari.ResumeLayout(False)
        CType(Me.GridEntiDestinatari, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.panRegistrazione1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panRegistrazione1.ResumeLayout(False)
        Me.panRegistrazione1.PerformLayout()
        CType(Me.panLegale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panLegale.ResumeLayout(False)
        Me.panLegale.PerformLayout()
        CType(Me.panImpresa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panImpresa.ResumeLayout(False)
        Me.panImpresa.PerformLayout()
        CType(Me.panPratica, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panPratica.ResumeLayout(False)
        Me.panPratica.PerformLayout()
        CType(Me.panDatiIdentificativi, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panDatiIdentificativi.ResumeLayout(False)
        Me.panDatiIdentificativi.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
