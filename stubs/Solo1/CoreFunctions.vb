' Stand-in for the host's helper functions (Brividor.Solo1.Core.CoreFunctions and ValueDescriptionPair):
' file names and searches, values, error box, form placement and cursors.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Janus.Windows.Common

Namespace Brividor.Solo1.Core

    ''' <summary>A combo item: shows Description, stands for Value.</summary>
    Public Class ValueDescriptionPair
        Public Sub New(value As Object, description As String)
            Me.Value = value
            Me.Description = description
        End Sub

        Public ReadOnly Property Value As Object
        Public ReadOnly Property Description As String

        Public Overrides Function ToString() As String
            Return Description
        End Function
    End Class

    Public Module CoreFunctions

        Private ReadOnly Separators() As Char = {"\"c, "/"c}

        ''' <summary>The name after the last folder separator; without its last extension when SenzaEstensione.</summary>
        Public Function GetFileName(Percorso As String, Optional SenzaEstensione As Boolean = False) As String
            Dim name As String = If(Percorso, "")
            name = name.Substring(name.LastIndexOfAny(Separators) + 1)
            If SenzaEstensione AndAlso name.LastIndexOf("."c) > 0 Then name = name.Substring(0, name.LastIndexOf("."c))
            Return name
        End Function

        ''' <summary>The last extension without its dot ("" when there is none).</summary>
        Public Function GetFileExt(Percorso As String) As String
            Dim name As String = GetFileName(Percorso)
            Dim dot As Integer = name.LastIndexOf("."c)
            Return If(dot < 0, "", name.Substring(dot + 1))
        End Function

        ''' <summary>
        ''' The files under Cartella whose names match Modello as Windows matches them: without regard to
        ''' case, and a trailing ".*" also matching a name with no further extension. A missing folder
        ''' gives no files. Each path is Cartella, a separator and the path below it.
        ''' </summary>
        Public Function GetFiles(Cartella As String, Modello As String, Opzione As SearchOption) As String()
            If String.IsNullOrEmpty(Cartella) OrElse Not Directory.Exists(Cartella) Then Return New String() {}
            Dim tail As String = ""
            If Modello.EndsWith(".*") Then
                Modello = Modello.Substring(0, Modello.Length - 2)
                tail = "(\..*)?"
            End If
            Dim pattern As New Regex("^" & Regex.Escape(Modello).Replace("\*", ".*").Replace("\?", ".") & tail & "$", RegexOptions.IgnoreCase)
            Dim root As String = Cartella.TrimEnd(Separators)
            Return Directory.GetFiles(Cartella, "*", Opzione).
                Where(Function(f) pattern.IsMatch(Path.GetFileName(f))).
                Select(Function(f) root & Path.DirectorySeparatorChar & f.Substring(Cartella.Length).TrimStart(Separators)).
                OrderBy(Function(f) f, StringComparer.OrdinalIgnoreCase).ToArray()
        End Function

        Public Function FileExists(Percorso As String) As Boolean
            Return Not String.IsNullOrEmpty(Percorso) AndAlso File.Exists(Percorso)
        End Function

        Public Sub FileDelete(Percorso As String)
            File.Delete(Percorso)
        End Sub

        ''' <summary>The folder without a trailing separator, ready for "\name" to be appended.</summary>
        Public Function CheckBackSlash(Cartella As String) As String
            Return If(Cartella, "").TrimEnd(Separators)
        End Function

        Public Function GetNotNullString(Valore As Object, Predefinito As String) As String
            If Valore Is Nothing OrElse IsDBNull(Valore) Then Return Predefinito
            Return Valore.ToString()
        End Function

        Public Function GetNotNullNumber(Valore As Object, Predefinito As Double) As Double
            If Valore Is Nothing OrElse IsDBNull(Valore) OrElse Not IsNumeric(Valore) Then Return Predefinito
            Return CDbl(Valore)
        End Function

        ''' <summary>A dd/MM/yyyy date as the number yyyyMMdd, as the host stores dates; 0 when it is no date.</summary>
        Public Function DateStringToLong(Data As String) As Long
            Dim d As Date
            If Not Date.TryParseExact(Data, {"dd/MM/yyyy", "d/M/yyyy"}, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then Return 0
            Return CLng(d.ToString("yyyyMMdd"))
        End Function

        ''' <summary>The value of the selected item (its Value for a ValueDescriptionPair); Nothing when none is selected.</summary>
        Public Function ComboSelectedItemValue(Combo As ComboBox) As Object
            Dim item As Object = Combo.SelectedItem
            If TypeOf item Is ValueDescriptionPair Then Return DirectCast(item, ValueDescriptionPair).Value
            Return item
        End Function

        ''' <summary>Shows the error with the place it came from.</summary>
        Public Sub MostraErrore(Errore As Exception, Optional Traccia As StackTrace = Nothing, Optional Titolo As String = "", Optional Stile As MsgBoxStyle = MsgBoxStyle.Exclamation, Optional Nota As String = "")
            Dim text As String = Errore.Message
            If Nota <> "" Then text &= vbCrLf & Nota
            If Traccia IsNot Nothing AndAlso Traccia.FrameCount > 0 AndAlso Traccia.GetFrame(0).GetMethod() IsNot Nothing Then
                Dim method = Traccia.GetFrame(0).GetMethod()
                text &= vbCrLf & vbCrLf & "(" & method.DeclaringType.Name & "." & method.Name & ")"
            End If
            Dim icon As MessageBoxIcon = If((Stile And MsgBoxStyle.Critical) = MsgBoxStyle.Critical, MessageBoxIcon.Error, MessageBoxIcon.Exclamation)
            MessageBox.Show(text, If(Titolo = "", "Errore", Titolo), MessageBoxButtons.OK, icon)
        End Sub

        ''' <summary>Places the form at X,Y when both are given, else centres it on Padre or on the screen.</summary>
        Public Sub FormCenter(Form As Form, Optional Padre As Form = Nothing, Optional X As Integer = -1, Optional Y As Integer = -1)
            Form.StartPosition = FormStartPosition.Manual
            If X >= 0 AndAlso Y >= 0 Then
                Form.Location = New Point(X, Y)
            Else
                Dim area As Rectangle = If(Padre IsNot Nothing, Padre.Bounds, Screen.PrimaryScreen.WorkingArea)
                Form.Location = New Point(area.Left + (area.Width - Form.Width) \ 2, area.Top + (area.Height - Form.Height) \ 2)
            End If
        End Sub

        ''' <summary>Fits the form to the panel and the buttons below it, then centres it on the screen.</summary>
        Public Sub FormCenterDialog(Form As Form, Pannello As Control)
            Dim width As Integer = Pannello.Right
            Dim height As Integer = Pannello.Bottom
            For Each button As Control In Form.Controls.Find("cmdAnnulla", True)
                width = Math.Max(width, button.Right)
                height = Math.Max(height, button.Bottom)
            Next
            Form.ClientSize = New Size(width + 8, height + 8)
            FormCenter(Form)
        End Sub

        ''' <summary>Gives the form its visual style manager, made on first use.</summary>
        Public Sub ApplyStyleManager(Form As Form, ByRef Manager As VisualStyleManager)
            If Manager Is Nothing Then Manager = New VisualStyleManager()
        End Sub

        Public Function SetWaitCursor(Form As Form) As Boolean
            Form.Cursor = Cursors.WaitCursor
            Return True
        End Function

        Public Sub SetDefaultCursor(Form As Form)
            Form.Cursor = Cursors.Default
        End Sub

    End Module

End Namespace
