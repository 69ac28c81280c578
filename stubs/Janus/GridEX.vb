' Stand-in for the Janus grid (Janus.Windows.GridEX): a DataGridView whose columns come from the
' layout string of the form's .resx, with rows read and written by index and by column key.
' Layout string format (ours): <GridEXLayoutData><RootTable><Columns>
'   <Column Key="..." Caption="..." Width="..." ReadOnly="true|false" /> ... </Columns></RootTable></GridEXLayoutData>
Imports System.ComponentModel

Namespace Janus.Windows.GridEX

    ''' <summary>
    ''' Builds on a WinForms DataGridView. Setting DesignTimeLayout clears both column sets, parses
    ''' the layout XML and adds one text column per Column element to Columns and to
    ''' RootTable.Columns in the same order, so one index names the same column in each. Rows and
    ''' cells are wrappers made anew on each access over DataGridView rows and cells. A HasValueList
    ''' column shows the list text for a stored value and edits with a drop-down whose picked text
    ''' is parsed back to that value. AllowAddNew, AllowDelete and RowHeaders turn their flag on
    ''' only for True, and AllowEdit makes the grid read-only only for False.
    ''' </summary>
    Public Enum InheritableBoolean
        [Default]
        [True]
        [False]
    End Enum

    Public Enum BoundMode
        Bound
        Unbound
    End Enum

    Public Enum HideSelection
        Highlight
        HighlightInactive
    End Enum

    Public Enum NewRowPosition
        BottomRow
        TopRow
    End Enum

    Public Enum TextAlignment
        Near
        Center
        Far
    End Enum

    Public Enum RowType
        Record
        NewRecord
    End Enum

    Public Class GridEXLayout
        Public Property LayoutString As String = ""
    End Class

    ''' <summary>A format style that writes through to a DataGridView cell style.</summary>
    Public Class GridEXFormatStyle
        Private ReadOnly mStyle As DataGridViewCellStyle

        Friend Sub New(style As DataGridViewCellStyle)
            mStyle = style
        End Sub

        Public Property TextAlignment As TextAlignment
            Get
                Select Case mStyle.Alignment
                    Case DataGridViewContentAlignment.MiddleCenter : Return TextAlignment.Center
                    Case DataGridViewContentAlignment.MiddleRight : Return TextAlignment.Far
                    Case Else : Return TextAlignment.Near
                End Select
            End Get
            Set(value As TextAlignment)
                mStyle.Alignment = If(value = TextAlignment.Center, DataGridViewContentAlignment.MiddleCenter,
                                   If(value = TextAlignment.Far, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.MiddleLeft))
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Return mStyle.BackColor
            End Get
            Set(value As Color)
                mStyle.BackColor = value
            End Set
        End Property
    End Class

    ''' <summary>A value list of a column: stored values and the text shown for each.</summary>
    Public Class GridEXValueListItemCollection
        Private ReadOnly mItems As New List(Of KeyValuePair(Of Object, String))

        Public Sub Add(value As Object, text As Object)
            mItems.Add(New KeyValuePair(Of Object, String)(value, Convert.ToString(text)))
        End Sub

        Public Sub Clear()
            mItems.Clear()
        End Sub

        Friend Function TextOf(value As Object) As String
            For Each item In mItems
                If Object.Equals(Convert.ToString(item.Key), Convert.ToString(value)) Then Return item.Value
            Next
            Return Nothing
        End Function

        Friend ReadOnly Property Texts As Object()
            Get
                Return mItems.Select(Function(item) CObj(item.Value)).ToArray()
            End Get
        End Property

        Friend Function ValueOf(text As String) As Object
            For Each item In mItems
                If String.Equals(item.Value, text, StringComparison.CurrentCultureIgnoreCase) Then Return item.Key
            Next
            Return Nothing
        End Function
    End Class

    Public Class GridEXColumn
        Private ReadOnly mColumn As DataGridViewColumn

        Friend Sub New(column As DataGridViewColumn)
            mColumn = column
        End Sub

        Public ReadOnly Property Key As String
            Get
                Return mColumn.Name
            End Get
        End Property

        ''' <summary>With a value list, a cell shows the list's text for its stored value.</summary>
        Public Property HasValueList As Boolean

        Public ReadOnly Property ValueList As New GridEXValueListItemCollection()
    End Class

    Public Class GridEXColumnCollection
        Private ReadOnly mColumns As New List(Of GridEXColumn)

        Friend Sub Add(column As GridEXColumn)
            mColumns.Add(column)
        End Sub

        Friend Sub Clear()
            mColumns.Clear()
        End Sub

        ''' <summary>The column of that key, compared without regard to case; Nothing when there is none.</summary>
        Default Public ReadOnly Property Item(key As String) As GridEXColumn
            Get
                Return mColumns.FirstOrDefault(Function(c) String.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As GridEXColumn
            Get
                Return mColumns(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return mColumns.Count
            End Get
        End Property
    End Class

    Public Class GridEXTable
        Public ReadOnly Property Columns As New GridEXColumnCollection()
    End Class

    Public Class GridEXCell
        Private ReadOnly mGrid As GridEX
        Private ReadOnly mCell As DataGridViewCell

        Friend Sub New(grid As GridEX, cell As DataGridViewCell)
            mGrid = grid
            mCell = cell
        End Sub

        Public Property Value As Object
            Get
                Return mCell.Value
            End Get
            Set(value As Object)
                mCell.Value = value
            End Set
        End Property

        ''' <summary>The text shown: the value list's text for the value where the column has one.</summary>
        Public ReadOnly Property Text As String
            Get
                Return mGrid.DisplayText(mCell.ColumnIndex, mCell.Value)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A text cell of the grid. In a column with a value list it is edited with a drop-down list of the
    ''' list's texts, and the text picked is stored as its value (the grid commits an edit through
    ''' ParseFormattedValue; Mono raises no CellParsing then).
    ''' </summary>
    Friend Class GridEXTextCell
        Inherits DataGridViewTextBoxCell

        ''' <summary>The column's value list, or Nothing when it has none.</summary>
        Private ReadOnly Property ValueList As GridEXValueListItemCollection
            Get
                Dim column As GridEXColumn = DirectCast(DataGridView, GridEX).RootTable.Columns(ColumnIndex)
                Return If(column.HasValueList, column.ValueList, Nothing)
            End Get
        End Property

        Public Overrides ReadOnly Property EditType As Type
            Get
                Return If(ValueList Is Nothing, MyBase.EditType, GetType(DataGridViewComboBoxEditingControl))
            End Get
        End Property

        Public Overrides Sub InitializeEditingControl(rowIndex As Integer, initialFormattedValue As Object, cellStyle As DataGridViewCellStyle)
            If ValueList Is Nothing Then
                MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, cellStyle)
                Return
            End If
            Dim combo As ComboBox = DirectCast(DataGridView.EditingControl, ComboBox)
            combo.DropDownStyle = ComboBoxStyle.DropDownList
            combo.Items.Clear()
            combo.Items.AddRange(ValueList.Texts)
            combo.SelectedIndex = combo.Items.IndexOf(initialFormattedValue)
        End Sub

        Public Overrides Function ParseFormattedValue(formattedValue As Object, cellStyle As DataGridViewCellStyle, formattedValueTypeConverter As TypeConverter, valueTypeConverter As TypeConverter) As Object
            Dim stored As Object = If(ValueList Is Nothing, Nothing, ValueList.ValueOf(Convert.ToString(formattedValue)))
            Return If(stored, MyBase.ParseFormattedValue(formattedValue, cellStyle, formattedValueTypeConverter, valueTypeConverter))
        End Function
    End Class

    Public Class GridEXCellCollection
        Private ReadOnly mGrid As GridEX
        Private ReadOnly mRow As DataGridViewRow

        Friend Sub New(grid As GridEX, row As DataGridViewRow)
            mGrid = grid
            mRow = row
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As GridEXCell
            Get
                Return New GridEXCell(mGrid, mRow.Cells(index))
            End Get
        End Property

        Default Public ReadOnly Property Item(key As String) As GridEXCell
            Get
                Return New GridEXCell(mGrid, mRow.Cells(mGrid.ColumnIndexOf(key)))
            End Get
        End Property
    End Class

    Public Class GridEXRow
        Private ReadOnly mGrid As GridEX
        Private ReadOnly mRow As DataGridViewRow

        Friend Sub New(grid As GridEX, row As DataGridViewRow)
            mGrid = grid
            mRow = row
        End Sub

        Public ReadOnly Property RowType As RowType
            Get
                Return If(mRow.IsNewRow, RowType.NewRecord, RowType.Record)
            End Get
        End Property

        Public ReadOnly Property Cells As GridEXCellCollection
            Get
                Return New GridEXCellCollection(mGrid, mRow)
            End Get
        End Property

        Public Sub BeginEdit()
        End Sub

        Public Sub EndEdit()
        End Sub

        Public Sub Delete()
            If Not mRow.IsNewRow Then mGrid.Rows.Remove(mRow)
        End Sub
    End Class

    ''' <summary>The grid. RowCount counts data rows only, without the new-row line.</summary>
    Public Class GridEX
        Inherits DataGridView

        Private mLayout As GridEXLayout
        Private mAllowAddNew As InheritableBoolean = InheritableBoolean.Default
        Private mAllowDelete As InheritableBoolean = InheritableBoolean.Default
        Private mAllowEdit As InheritableBoolean = InheritableBoolean.Default
        Private mRowHeaders As InheritableBoolean = InheritableBoolean.Default

        Public Sub New()
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            RowHeadersVisible = False
            SelectionMode = DataGridViewSelectionMode.FullRowSelect
            MultiSelect = False
            HeaderFormatStyle = New GridEXFormatStyle(ColumnHeadersDefaultCellStyle)
            RowFormatStyle = New GridEXFormatStyle(DefaultCellStyle)
        End Sub

        Public ReadOnly Property RootTable As New GridEXTable()
        Public ReadOnly Property HeaderFormatStyle As GridEXFormatStyle
        Public ReadOnly Property RowFormatStyle As GridEXFormatStyle
        Public Property BoundMode As BoundMode = BoundMode.Unbound
        Public Property GroupByBoxVisible As Boolean = True
        Public Property HideSelection As HideSelection = HideSelection.Highlight
        Public Property NewRowPosition As NewRowPosition = NewRowPosition.BottomRow
        Public Property KeepRowSettings As Boolean
        Public Property AutomaticSort As Boolean = True

        Public Property ColumnAutoResize As Boolean
            Get
                Return AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            End Get
            Set(value As Boolean)
                AutoSizeColumnsMode = If(value, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
            End Set
        End Property

        Public Property AllowAddNew As InheritableBoolean
            Get
                Return mAllowAddNew
            End Get
            Set(value As InheritableBoolean)
                mAllowAddNew = value
                AllowUserToAddRows = (value = InheritableBoolean.True)
            End Set
        End Property

        Public Property AllowDelete As InheritableBoolean
            Get
                Return mAllowDelete
            End Get
            Set(value As InheritableBoolean)
                mAllowDelete = value
                AllowUserToDeleteRows = (value = InheritableBoolean.True)
            End Set
        End Property

        Public Property AllowEdit As InheritableBoolean
            Get
                Return mAllowEdit
            End Get
            Set(value As InheritableBoolean)
                mAllowEdit = value
                [ReadOnly] = (value = InheritableBoolean.False)
            End Set
        End Property

        Public Property RowHeaders As InheritableBoolean
            Get
                Return mRowHeaders
            End Get
            Set(value As InheritableBoolean)
                mRowHeaders = value
                RowHeadersVisible = (value = InheritableBoolean.True)
            End Set
        End Property

        ''' <summary>Setting the layout builds the columns it names.</summary>
        Public Property DesignTimeLayout As GridEXLayout
            Get
                Return mLayout
            End Get
            Set(value As GridEXLayout)
                mLayout = value
                BuildColumns(If(value Is Nothing, "", value.LayoutString))
            End Set
        End Property

        Private Sub BuildColumns(layoutString As String)
            Columns.Clear()
            RootTable.Columns.Clear()
            If String.IsNullOrWhiteSpace(layoutString) Then Return
            Dim doc As New XmlDocument()
            doc.LoadXml(layoutString)
            For Each node As XmlElement In doc.SelectNodes("//RootTable/Columns/Column")
                Dim column As New DataGridViewTextBoxColumn() With {.CellTemplate = New GridEXTextCell()}
                column.Name = node.GetAttribute("Key")
                column.HeaderText = node.GetAttribute("Caption")
                If node.HasAttribute("Width") Then column.Width = Integer.Parse(node.GetAttribute("Width"))
                column.ReadOnly = String.Equals(node.GetAttribute("ReadOnly"), "true", StringComparison.OrdinalIgnoreCase)
                If Not AutomaticSort Then column.SortMode = DataGridViewColumnSortMode.NotSortable
                Columns.Add(column)
                RootTable.Columns.Add(New GridEXColumn(column))
            Next
        End Sub

        Friend Function ColumnIndexOf(key As String) As Integer
            For Each column As DataGridViewColumn In Columns
                If String.Equals(column.Name, key, StringComparison.OrdinalIgnoreCase) Then Return column.Index
            Next
            Throw New ArgumentException("Colonna inesistente: " & key)
        End Function

        Friend Function DisplayText(columnIndex As Integer, value As Object) As String
            Dim column As GridEXColumn = RootTable.Columns(columnIndex)
            If column.HasValueList Then
                Dim text As String = column.ValueList.TextOf(value)
                If text IsNot Nothing Then Return text
            End If
            Return Convert.ToString(value)
        End Function

        Protected Overrides Sub OnCellFormatting(e As DataGridViewCellFormattingEventArgs)
            If e.ColumnIndex >= 0 AndAlso e.ColumnIndex < RootTable.Columns.Count AndAlso RootTable.Columns(e.ColumnIndex).HasValueList Then
                e.Value = DisplayText(e.ColumnIndex, e.Value)
                e.FormattingApplied = True
            End If
            MyBase.OnCellFormatting(e)
        End Sub

        Public Shadows ReadOnly Property RowCount As Integer
            Get
                Return Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not r.IsNewRow)
            End Get
        End Property

        ''' <summary>The current data row, or Nothing when no row or the new-row line is current.</summary>
        Public Shadows ReadOnly Property CurrentRow As GridEXRow
            Get
                Dim row As DataGridViewRow = MyBase.CurrentRow
                If row Is Nothing OrElse row.IsNewRow Then Return Nothing
                Return New GridEXRow(Me, row)
            End Get
        End Property

        Public Function GetRow(index As Integer) As GridEXRow
            If index < 0 OrElse index >= Rows.Count Then Return Nothing
            Return New GridEXRow(Me, Rows(index))
        End Function

        ''' <summary>Adds a row with the given cell values in column order and returns it.</summary>
        Public Function AddItem(ParamArray values() As Object) As GridEXRow
            Dim index As Integer = Rows.Add()
            For i As Integer = 0 To Math.Min(values.Length, Columns.Count) - 1
                Rows(index).Cells(i).Value = values(i)
            Next
            Return New GridEXRow(Me, Rows(index))
        End Function

        Public Sub ClearItems()
            Rows.Clear()
        End Sub

        Public Sub MoveFirst()
            MoveTo(0)
        End Sub

        Public Sub MoveLast()
            MoveTo(RowCount - 1)
        End Sub

        Private Sub MoveTo(index As Integer)
            If index < 0 OrElse index >= Rows.Count OrElse Columns.Count = 0 Then Return
            Dim column As DataGridViewColumn = Columns.GetFirstColumn(DataGridViewElementStates.Visible)
            If column Is Nothing Then Return
            CurrentCell = Rows(index).Cells(column.Index)
        End Sub

        ''' <summary>Commits the cell being edited.</summary>
        Public Sub UpdateData()
            If IsCurrentCellInEditMode Then EndEdit()
        End Sub

    End Class

End Namespace
