' Modal dialog that shows an error message and the name of the called function, along with an icon
' picked from an image list. The ShowDialog overload fills the content, sizing it to at most 80%
' of the screen's working area and no more than 800 by 600, then opens the form modally. OnLoad
' then widens the panel to fit the labels, centres the dialog and applies the visual style
' manager, which FormClosed disposes. Each handler uses On Error Resume Next, so runtime errors
' are skipped rather than raised.
Imports Brividor.Solo1.Core

Public Class frmServiceError

    Private mVisualStyleManager As Janus.Windows.Common.VisualStyleManager = Nothing

    Public Overloads Sub ShowDialog(ByVal Message As String, ByVal CalledFunction As String, Optional ByVal MessageIcon As MessageBoxIcon = MessageBoxIcon.Exclamation)

        On Error Resume Next

        Dim W As Double
        Dim H As Double

        ' Example: a working area 1280 pixels wide gives 1024, which is capped to 800; one 900
        ' wide gives 720.
        W = My.Computer.Screen.WorkingArea.Width * 0.8
        If W > 800 Then W = 800

        H = My.Computer.Screen.WorkingArea.Height * 0.8
        If H > 600 Then H = 600

        ' The message is lowercased first, so the HTML check ignores case. Only this branch
        ' resizes Panel1 and moves cmdAnnulla 6 pixels below the panel's bottom-right corner.
        If Message.ToLower.Contains("<html>") Then
            Me.WebBrowser1.DocumentText = Message
            Me.WebBrowser1.Visible = True
            Me.labError2.Visible = False
            Me.labError3.Visible = False
            Me.labError4.Visible = False
            Me.Panel1.Size = New Size(W, H)
            Me.cmdAnnulla.Top = Me.Panel1.Top + Me.Panel1.Height + 6
            Me.cmdAnnulla.Left = Me.Panel1.Left + Me.Panel1.Width - Me.cmdAnnulla.Width
        Else
            With Me.labError2
                ' A maximum height of 0 leaves the height unconstrained, while the width stays
                ' between 400 and W, so long text wraps at W.
                .MinimumSize = New Size(400, 0)
                .MaximumSize = New Size(W, 0)
                .Text = Message
            End With
            With Me.labError4
                .MinimumSize = New Size(400, 0)
                .MaximumSize = New Size(W, 0)
                .Text = CalledFunction
            End With
        End If


        ' In .NET, Warning and Exclamation are the same enum value. Question, None and any other
        ' value also get the exclamation image.
        Select Case MessageIcon
            Case MessageBoxIcon.Error
                Me.PictureBox1.Image = Me.ImageList1.Images("Critical")
            Case MessageBoxIcon.Information
                Me.PictureBox1.Image = Me.ImageList1.Images("Information")
            Case MessageBoxIcon.Warning
                Me.PictureBox1.Image = Me.ImageList1.Images("Exclamation")
            Case Else
                Me.PictureBox1.Image = Me.ImageList1.Images("Exclamation")
        End Select

        ' This calls the inherited parameterless ShowDialog and blocks until the form closes. The
        ' labels therefore already hold their text when OnLoad runs.
        Me.ShowDialog()

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        On Error Resume Next

        MyBase.OnLoad(e)

        ' This runs after the base OnLoad, so the label widths already reflect the text set before
        ' the dialog was shown.
        Me.ImpostaForm(False)

        ' Centering happens after the panel width is final, so the widened panel is the one
        ' placed.
        CoreFunctions.FormCenterDialog(Me, Me.Panel1)

        CoreFunctions.ApplyStyleManager(Me, mVisualStyleManager)

    End Sub

    Private Sub frmServiceError_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        On Error Resume Next

        ' The style manager is released when the form closes, and the field is cleared so it is
        ' not disposed twice.
        If Not (mVisualStyleManager Is Nothing) Then
            mVisualStyleManager.Dispose()
            mVisualStyleManager = Nothing
        End If

    End Sub

    Private Sub cmdAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click

        On Error Resume Next

        ' The dialog always returns Cancel, the only result this form sets.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    ''' <summary>
    ''' Widens Panel1 to the largest of its current width and each label's right edge plus a
    ''' 12-pixel margin; it never shrinks the panel. Example: panel 420, labError2 at left 60 and
    ''' width 500 gives 572, labError4 ending at 400 gives 412, so the panel becomes 572.
    ''' </summary>
    Private Sub ImpostaForm(ByVal MostraDettagli As Boolean)

        Dim Larghezza As Integer

        Larghezza = Me.Panel1.Width

        Dim LarghezzaMessaggiEsito As Integer = Me.labError2.Left + Me.labError2.Width + 12
        Dim LarghezzaDettaglio As Integer = Me.labError4.Left + Me.labError4.Width + 12

        Larghezza = CInt(IIf(Larghezza > LarghezzaMessaggiEsito, Larghezza, LarghezzaMessaggiEsito))
        Larghezza = CInt(IIf(Larghezza > LarghezzaDettaglio, Larghezza, LarghezzaDettaglio))

        Me.Panel1.Width = Larghezza

    End Sub

End Class
