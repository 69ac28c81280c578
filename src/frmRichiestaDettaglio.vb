' Declares part of a Windows Forms dialog. It disposes the designer component container, exposes
' Janus grid, edit box and label controls to the rest of the class, and holds attachment records
' for each form instance along with two coordinates shared by all instances.
Imports Brividor.IntegrazioneAUA.ModDeclare

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmRichiestaDettaglio
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Managed components are released only on an explicit Dispose (disposing True), and
            ' only if a container exists, which avoids a null reference.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form is disposed even if releasing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses elsewhere in the class bind to these controls' events.
    ''' </summary>
    Friend WithEvents GridAllegatiRegistrazione As Janus.Windows.GridEX.GridEX
    Friend WithEvents labAllegatiRegistrazione As System.Windows.Forms.Label
    Friend WithEvents txtRiepilogoSUE As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents txtDistintaProcedimento As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents labDistintaProcedimento As System.Windows.Forms.Label
    Friend WithEvents txtTracciatoXml As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents labRiepilogoSUE As System.Windows.Forms.Label
    Friend WithEvents labTracciatoXml As System.Windows.Forms.Label
    Friend WithEvents txtEmailPEC As Janus.Windows.GridEX.EditControls.EditBox

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

    End Sub
    Private mVisualStyleManager As Janus.Windows.Common.VisualStyleManager = Nothing

    ''' <summary>
    ''' Each of these four fields starts as its own new instance, so none is Nothing on creation.
    ''' </summary>
    Private mTracciatoXml As New TipoAllegato
    Private mDistintaProcedimento As New TipoAllegato
    Private mRiepilogoPraticaSuap As New TipoAllegato
    Private mRiepilogoSUE As New TipoAllegato
    ''' <summary>
    ''' Starts as Nothing, unlike the fields above, so code must assign it before reading it.
    ''' </summary>
    Private mAllegati As List(Of TipoAllegato) = Nothing

    ''' <summary>
    ''' Starts True on every new instance.
    ''' </summary>
    Private mLoadInCorso As Boolean = True

    ''' <summary>
    ''' Shared, so one value starting at 0 serves every instance of this form.
    ''' </summary>
    Private Shared mLastLeft As Integer = 0
    Private Shared mLastTop As Integer = 0

End Class
