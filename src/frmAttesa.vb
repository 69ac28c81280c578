''' <summary>
''' The wait window shown while a request is sent to the MUTA service. Titolo is the text it shows.
''' </summary>
Public Class frmAttesa
    Inherits System.Windows.Forms.Form

    Private ReadOnly labTitolo As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        ControlBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(420, 80)
        Text = "Integrazione AUA"
        Controls.Add(labTitolo)
    End Sub

    ''' <summary>The text shown; it is drawn at once, since the caller keeps working meanwhile.</summary>
    Public Property Titolo As String
        Get
            Return labTitolo.Text
        End Get
        Set(value As String)
            labTitolo.Text = value
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Closes the window and disposes it. Mono's Form.Close ignores a modeless form while another
    ''' form is the active modal one, as the detail dialog is during a send; Dispose takes it away.
    ''' </summary>
    Public Shadows Sub Close()
        MyBase.Close()
        Dispose()
    End Sub

End Class
