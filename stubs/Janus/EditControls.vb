' Stand-in for the Janus edit controls (Janus.Windows.EditControls and
' Janus.Windows.GridEX.EditControls): the standard WinForms controls with the members the forms use.
Imports System.ComponentModel

Namespace Janus.Windows.EditControls

    Public Enum BackgroundStyle
        [Default]
        Panel
    End Enum

    Public Enum FrameStyle
        [Default]
        None
    End Enum

    Public Enum ComboStyle
        Combo
        DropDownList
    End Enum

    ''' <summary>A group box; FrameStyle None hides its frame and caption.</summary>
    Public Class UIGroupBox
        Inherits GroupBox
        Implements ISupportInitialize

        Public Property BackgroundStyle As BackgroundStyle

        Private mFrameStyle As FrameStyle = FrameStyle.Default
        Public Property FrameStyle As FrameStyle
            Get
                Return mFrameStyle
            End Get
            Set(value As FrameStyle)
                mFrameStyle = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If mFrameStyle = FrameStyle.None Then Return
            MyBase.OnPaint(e)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A button whose ToolTipText shows as a tool tip.</summary>
    Public Class UIButton
        Inherits Button

        Private mToolTip As ToolTip
        Private mToolTipText As String = ""

        Public Property ShowFocusRectangle As Boolean = True

        Public Property ToolTipText As String
            Get
                Return mToolTipText
            End Get
            Set(value As String)
                mToolTipText = value
                If mToolTip Is Nothing Then mToolTip = New ToolTip()
                mToolTip.SetToolTip(Me, value)
            End Set
        End Property

        Protected Overrides ReadOnly Property ShowFocusCues As Boolean
            Get
                Return ShowFocusRectangle AndAlso MyBase.ShowFocusCues
            End Get
        End Property

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso mToolTip IsNot Nothing Then mToolTip.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>A combo box; each item shows its ToString, so a value/description pair shows its description.</summary>
    Public Class UIComboBox
        Inherits ComboBox

        Public Property ComboStyle As ComboStyle
            Get
                Return If(DropDownStyle = ComboBoxStyle.DropDownList, ComboStyle.DropDownList, ComboStyle.Combo)
            End Get
            Set(value As ComboStyle)
                DropDownStyle = If(value = ComboStyle.DropDownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property
    End Class

End Namespace

Namespace Janus.Windows.GridEX.EditControls

    ''' <summary>A text box.</summary>
    Public Class EditBox
        Inherits TextBox
    End Class

End Namespace

Namespace Janus.Windows.Common

    ''' <summary>The visual style manager: a component the forms create and dispose.</summary>
    Public Class VisualStyleManager
        Inherits Component
    End Class

End Namespace
