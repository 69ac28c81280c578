<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmServiceError
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmServiceError))
        Me.Panel = New Janus.Windows.EditControls.UIGroupBox()
        Me.cmdAnnulla = New Janus.Windows.EditControls.UIButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.labError4 = New System.Windows.Forms.Label()
        Me.labError3 = New System.Windows.Forms.Label()
        Me.labError2 = New System.Windows.Forms.Label()
        Me.labError1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel
        '
        Me.Panel.BackgroundStyle = Janus.Windows.EditControls.BackgroundStyle.Panel
        Me.Panel.Controls.Add(Me.cmdAnnulla)
        Me.Panel.Controls.Add(Me.Panel1)
        Me.Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel.FrameStyle = Janus.Windows.EditControls.FrameStyle.None
        Me.Panel.Location = New System.Drawing.Point(0, 0)
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(657, 160)
        Me.Panel.TabIndex = 3
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdAnnulla.Location = New System.Drawing.Point(520, 97)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.ShowFocusRectangle = False
        Me.cmdAnnulla.Size = New System.Drawing.Size(80, 24)
        Me.cmdAnnulla.TabIndex = 0
        Me.cmdAnnulla.Text = "OK"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.labError4)
        Me.Panel1.Controls.Add(Me.labError3)
        Me.Panel1.Controls.Add(Me.labError2)
        Me.Panel1.Controls.Add(Me.labError1)
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Controls.Add(Me.WebBrowser1)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(600, 91)
        Me.Panel1.TabIndex = 31
        '
        'labError4
        '
        Me.labError4.AutoSize = True
        Me.labError4.BackColor = System.Drawing.Color.Transparent
        Me.labError4.Location = New System.Drawing.Point(56, 66)
        Me.labError4.Name = "labError4"
        Me.labError4.Size = New System.Drawing.Size(49, 13)
        Me.labError4.TabIndex = 33
        Me.labError4.Text = "labError4"
        '
        'labError3
        '
        Me.labError3.AutoSize = True
        Me.labError3.BackColor = System.Drawing.Color.Transparent
        Me.labError3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labError3.Location = New System.Drawing.Point(56, 48)
        Me.labError3.Name = "labError3"
        Me.labError3.Size = New System.Drawing.Size(117, 13)
        Me.labError3.TabIndex = 32
        Me.labError3.Text = "Funzione chiamata:"
        '
        'labError2
        '
        Me.labError2.AutoSize = True
        Me.labError2.BackColor = System.Drawing.Color.Transparent
        Me.labError2.Location = New System.Drawing.Point(56, 30)
        Me.labError2.Name = "labError2"
        Me.labError2.Size = New System.Drawing.Size(49, 13)
        Me.labError2.TabIndex = 31
        Me.labError2.Text = "labError2"
        '
        'labError1
        '
        Me.labError1.AutoSize = True
        Me.labError1.BackColor = System.Drawing.Color.Transparent
        Me.labError1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labError1.Location = New System.Drawing.Point(56, 12)
        Me.labError1.Name = "labError1"
        Me.labError1.Size = New System.Drawing.Size(363, 13)
        Me.labError1.TabIndex = 30
        Me.labError1.Text = "Il servizio web ha risposto con il seguente messaggio di errore:"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.TabIndex = 29
        Me.PictureBox1.TabStop = False
        '
        'WebBrowser1
        '
        Me.WebBrowser1.AllowNavigation = False
        Me.WebBrowser1.AllowWebBrowserDrop = False
        Me.WebBrowser1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.WebBrowser1.Location = New System.Drawing.Point(59, 30)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(541, 61)
        Me.WebBrowser1.TabIndex = 34
        Me.WebBrowser1.Visible = False
        Me.WebBrowser1.WebBrowserShortcutsEnabled = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Information")
        Me.ImageList1.Images.SetKeyName(1, "Exclamation")
        Me.ImageList1.Images.SetKeyName(2, "Critical")
        '
        'frmServiceError
        '
        Me.AcceptButton = Me.cmdAnnulla
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdAnnulla
        Me.ClientSize = New System.Drawing.Size(657, 160)
        Me.Controls.Add(Me.Panel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmServiceError"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Integrazione SURI"
        CType(Me.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents Panel As Janus.Windows.EditControls.UIGroupBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Protected WithEvents cmdAnnulla As Janus.Windows.EditControls.UIButton
    Friend WithEvents labError2 As System.Windows.Forms.Label
    Friend WithEvents labError1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents labError4 As System.Windows.Forms.Label
    Friend WithEvents labError3 As System.Windows.Forms.Label
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
End Class
