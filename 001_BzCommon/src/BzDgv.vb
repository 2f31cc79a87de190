''' <summary>
''' Grid column factory. A column's name is also its DataPropertyName, so grids with
''' AutoGenerateColumns = False bind it to the result column of that name.
''' </summary>
Public NotInheritable Class BzDgv
    Public Shared Function NewTextColumn(header As String, name As String, width As Integer, isReadOnly As Boolean, format As String,
                                         visible As Boolean, sortable As Boolean, frozen As Boolean) As DataGridViewTextBoxColumn
        Dim c As New DataGridViewTextBoxColumn With {.CellTemplate = New TextCell, .HeaderText = header, .Name = name, .DataPropertyName = name, .Width = width,
            .ReadOnly = isReadOnly, .Visible = visible, .Frozen = frozen,
            .SortMode = If(sortable, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)}
        c.DefaultCellStyle.Format = format
        Return c
    End Function

    ''' <summary>A check box column whose ticked value is 1 and unticked 0.</summary>
    Public Shared Function NewCheckColumn(header As String, name As String, width As Integer, isReadOnly As Boolean) As DataGridViewCheckBoxColumn
        Return New DataGridViewCheckBoxColumn With {.CellTemplate = New TickCell, .HeaderText = header, .Name = name, .DataPropertyName = name, .Width = width,
            .ReadOnly = isReadOnly, .TrueValue = 1, .FalseValue = 0}
    End Function

    Public Shared Function NewComboBoxColumn(header As String, name As String, width As Integer, dataSource As DataTable,
                                             displayMember As String, valueMember As String) As DataGridViewComboBoxColumn
        Return New DataGridViewComboBoxColumn With {.CellTemplate = New OptionCell, .HeaderText = header, .Name = name, .DataPropertyName = name, .Width = width,
            .DataSource = dataSource, .DisplayMember = displayMember, .ValueMember = valueMember}
    End Function

    Public Shared Function NewButtonColumn(header As String, name As String, width As Integer, text As String) As DataGridViewButtonColumn
        Return New DataGridViewButtonColumn With {.CellTemplate = New PressCell, .HeaderText = header, .Name = name, .Width = width, .Text = text,
            .UseColumnTextForButtonValue = True}
    End Function

    ''' <summary>Centres the grid's column headers.</summary>
    Public Shared Sub SetDgvHeadCenter(dgv As DataGridView)
        dgv.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        For Each c As DataGridViewColumn In dgv.Columns
            c.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            If Not c.Visible Then c.Width = c.MinimumWidth ' Mono counts hidden columns in the scroll width, hiding visible ones
        Next
        ' Every Bind clears the columns and calls this; under Mono a grid keeps its horizontal scroll then, and paints
        ' columns it no longer has, so the scroll goes back to the first column when the columns are cleared.
        RemoveHandler dgv.Columns.CollectionChanged, AddressOf ColumnsChanged
        AddHandler dgv.Columns.CollectionChanged, AddressOf ColumnsChanged
        Dim bar = HorizontalBar(dgv)
        RemoveHandler bar.Scroll, AddressOf Scrolled
        AddHandler bar.Scroll, AddressOf Scrolled
    End Sub

    Friend Const Hidden = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
    Private Shared ReadOnly FirstColumn As Reflection.FieldInfo = GetType(DataGridView).GetField("first_col_index", Hidden)

    Private Shared Function HorizontalBar(dgv As Object) As ScrollBar
        Return CType(GetType(DataGridView).GetProperty("HorizontalScrollBar", Hidden).GetValue(dgv), ScrollBar)
    End Function

    ''' <summary>Mono scrolls a grid by whole columns, starting at the column under the bar's offset, so at the end of
    ''' the bar the last columns can stay out of view; there the grid scrolls on until they are all drawn.</summary>
    Private Shared Sub Scrolled(sender As Object, e As ScrollEventArgs)
        Dim bar = CType(sender, ScrollBar), dgv = CType(bar.Parent, DataGridView)
        If e.NewValue + bar.LargeChange <= bar.Maximum Then Return
        Do While FirstColumn.GetValue(dgv) + dgv.DisplayedColumnCount(False) < dgv.ColumnCount AndAlso FirstColumn.GetValue(dgv) < dgv.ColumnCount - 1
            FirstColumn.SetValue(dgv, FirstColumn.GetValue(dgv) + 1)
        Loop
        dgv.Invalidate()
    End Sub

    Private Shared Sub ColumnsChanged(sender As Object, e As ComponentModel.CollectionChangeEventArgs)
        If CType(sender, DataGridViewColumnCollection).Count = 0 Then
            Dim dgv = GetType(DataGridViewColumnCollection).GetProperty("DataGridView", Hidden).GetValue(sender)
            FirstColumn.SetValue(dgv, 0)
            HorizontalBar(dgv).Value = 0
        End If
    End Sub
End Class

''' <summary>
''' The check box cell of NewCheckColumn. Mono ticks a cell only for a Boolean value, starts its edit unticked and tells
''' no one of a click; this one is ticked when its value (or, in an edit that holds a click, the click) is TrueValue, and a
''' click is an edit of the cell as on Windows: the grid's CurrentCellDirtyStateChanged is raised, so a screen that commits
''' there gets CellValueChanged, and leaving the cell ends the edit with CellEndEdit. The value reaches the bound row at once.
''' </summary>
Friend Class TickCell
    Inherits DataGridViewCheckBoxCell

    Private Function Ticked(rowIndex As Integer) As Boolean
        Dim v = If(IsInEditMode AndAlso EditingCellValueChanged, EditingCellFormattedValue, GetValue(rowIndex))
        Return If(TypeOf v Is Boolean, CBool(v), Convert.ToString(v) = Convert.ToString(TrueValue))
    End Function

    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer,
                                  elementState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String,
                                  cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle,
                     paintParts And Not DataGridViewPaintParts.ContentForeground)
        CheckBoxRenderer.DrawCheckBox(graphics, New Point(cellBounds.X + (cellBounds.Width - 13) \ 2, cellBounds.Y + (cellBounds.Height - 13) \ 2),
                                      If(Ticked(rowIndex), VisualStyles.CheckBoxState.CheckedNormal, VisualStyles.CheckBoxState.UncheckedNormal))
    End Sub

    Public Overrides Sub PrepareEditingCellForEdit(selectAll As Boolean)
        EditingCellValueChanged = False
        EditingCellFormattedValue = Ticked(RowIndex)
    End Sub

    Protected Overrides Sub OnContentClick(e As DataGridViewCellEventArgs)
        If [ReadOnly] OrElse e.RowIndex = DataGridView.NewRowIndex Then Return ' the new line has no row to tick
        If Not IsInEditMode Then DataGridView.BeginEdit(False)
        EditingCellFormattedValue = Not Ticked(e.RowIndex)
        EditingCellValueChanged = True
        DataGridView.InvalidateCell(Me)
        Dim dirty = GetType(DataGridView).GetField("isCurrentCellDirty", BzDgv.Hidden)
        dirty.SetValue(DataGridView, True)
        GetType(DataGridView).GetMethod("OnCurrentCellDirtyStateChanged", BzDgv.Hidden).Invoke(DataGridView, {EventArgs.Empty})
        dirty.SetValue(DataGridView, False)
    End Sub

    Public Overrides Function ParseFormattedValue(formattedValue As Object, cellStyle As DataGridViewCellStyle,
                                                  formattedValueTypeConverter As ComponentModel.TypeConverter, valueTypeConverter As ComponentModel.TypeConverter) As Object
        Return If(CBool(formattedValue), TrueValue, FalseValue)
    End Function

    Protected Overrides Function SetValue(rowIndex As Integer, value As Object) As Boolean
        If DataGridView.ColumnCount = 0 Then Return False ' Mono ends an edit only after a rebind has cleared the columns
        SetValue = MyBase.SetValue(rowIndex, value)
        TryCast(DataGridView.Rows(rowIndex).DataBoundItem, DataRowView)?.EndEdit()
    End Function
End Class

''' <summary>The text cell of NewTextColumn. Mono ends an edit of it only after a rebind has cleared the grid's
''' columns, when its value has nowhere to go.</summary>
Friend Class TextCell
    Inherits DataGridViewTextBoxCell

    Protected Overrides Function SetValue(rowIndex As Integer, value As Object) As Boolean
        Return DataGridView.ColumnCount > 0 AndAlso MyBase.SetValue(rowIndex, value)
    End Function
End Class

''' <summary>The button cell of NewButtonColumn. Mono redraws a pressed button when it is left, also when the grid is
''' rebound from its click and has no columns left to draw.</summary>
Friend Class PressCell
    Inherits DataGridViewButtonCell

    Protected Overrides Sub OnLeave(rowIndex As Integer, throughMouseClick As Boolean)
        If DataGridView.ColumnCount > 0 Then MyBase.OnLeave(rowIndex, throughMouseClick)
    End Sub
End Class

''' <summary>
''' The combo box cell of NewComboBoxColumn. Mono shows a combo cell's raw value and stores the name picked; this one
''' shows the name of the option its value stands for, and stores the value of the option picked.
''' </summary>
Friend Class OptionCell
    Inherits DataGridViewComboBoxCell

    Private Function Look(v As Object, fromMember As String, toMember As String) As Object
        For Each r As DataRow In CType(DataSource, DataTable).Rows
            If Convert.ToString(r(fromMember)) = Convert.ToString(v) Then Return r(toMember)
        Next
        Return Nothing
    End Function

    Protected Overrides Function GetFormattedValue(value As Object, rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle,
                                                   valueTypeConverter As ComponentModel.TypeConverter, formattedValueTypeConverter As ComponentModel.TypeConverter,
                                                   context As DataGridViewDataErrorContexts) As Object
        Return If(Look(value, ValueMember, DisplayMember), MyBase.GetFormattedValue(value, rowIndex, cellStyle, valueTypeConverter, formattedValueTypeConverter, context))
    End Function

    ''' <summary>Mono's list keeps the option picked last in any row; it opens on this cell's own.</summary>
    Public Overrides Sub InitializeEditingControl(rowIndex As Integer, initialFormattedValue As Object, dataGridViewCellStyle As DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        Dim list = CType(DataGridView.EditingControl, ComboBox)
        list.SelectedIndex = list.FindStringExact(Convert.ToString(initialFormattedValue))
    End Sub

    Public Overrides Function ParseFormattedValue(formattedValue As Object, cellStyle As DataGridViewCellStyle,
                                                  formattedValueTypeConverter As ComponentModel.TypeConverter, valueTypeConverter As ComponentModel.TypeConverter) As Object
        Return If(Look(formattedValue, DisplayMember, ValueMember), DBNull.Value)
    End Function
End Class

''' <summary>Option texts (Option_Text) for lists and combo boxes.</summary>
Public NotInheritable Class BzWin
    ''' <summary>OpName and OpValue of the options whose OpTypeID is in the comma-separated list.</summary>
    Public Shared Function GetOptionData(opTypeIDs As String) As DataTable
        Dim ps As New List(Of SqlClient.SqlParameter)
        For Each id In opTypeIDs.Split(","c)
            ps.Add(BzSQL.GetSqlParameter("@T" & ps.Count, SqlDbType.Int, CInt(id)))
        Next
        Return BzSQL.GetDataTableBySQL("Select OpValue,OpName from Option_Text where OpTypeID in (" &
                                       String.Join(",", ps.ConvertAll(Function(p) p.ParameterName)) & ")", ps)
    End Function

    Public Shared Sub BindCombox(cbo As ComboBox, opTypeIDs As String)
        cbo.DataSource = GetOptionData(opTypeIDs)
        cbo.DisplayMember = "OpName"
        cbo.ValueMember = "OpValue"
    End Sub
End Class

''' <summary>
''' A DataGridView that raises EnterPress, instead of moving down, when Enter is pressed while a text
''' cell is being edited; the handler reads or sets the editor's text and moves the current cell itself.
''' </summary>
Public Class DataGridViewEX
    Inherits DataGridView

    Public Event EnterPress(sender As DataGridViewTextBoxEditingControl)

    Protected Overrides Function ProcessDialogKey(keyData As Keys) As Boolean
        If keyData = Keys.Enter AndAlso TypeOf EditingControl Is DataGridViewTextBoxEditingControl Then
            If CurrentRow.IsNewRow AndAlso DataSource IsNot Nothing Then
                ' The text was typed into the new line: it becomes a row of the data source here, as on Windows
                ' at the first keystroke, and the text moves into that row's editor.
                Dim col = CurrentCell.ColumnIndex, text = EditingControl.Text
                CancelEdit()
                Dim view = CType(CType(BindingContext(DataSource, DataMember), CurrencyManager).List, DataView)
                view.Table.Rows.Add(view.Table.NewRow())
                CurrentCell = Rows(NewRowIndex - 1).Cells(col)
                BeginEdit(True)
                EditingControl.Text = text
            End If
            RaiseEvent EnterPress(EditingControl)
            Return True
        End If
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    ''' <summary>Mono moves the list's position to the new line, which the list takes as its last row, and the grid
    ''' follows it there; the position is on the last row first, so the new line stays current.</summary>
    Protected Overrides Function SetCurrentCellAddressCore(columnIndex As Integer, rowIndex As Integer, setAnchorCellAddress As Boolean,
                                                           validateCurrentCell As Boolean, throughMouseClick As Boolean) As Boolean
        If rowIndex > 0 AndAlso rowIndex = NewRowIndex AndAlso DataSource IsNot Nothing Then BindingContext(DataSource, DataMember).Position = rowIndex - 1
        Return MyBase.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick)
    End Function

    Protected Overrides Function CreateRowsInstance() As DataGridViewRowCollection
        Return New ListRows(Me)
    End Function

    ''' <summary>Mono's RemoveAt takes a bound row from the grid alone, and the grid and its list then disagree; here the
    ''' row goes from the list, which takes it from the grid, as on Windows.</summary>
    Private Class ListRows
        Inherits DataGridViewRowCollection

        Public Sub New(dgv As DataGridView)
            MyBase.New(dgv)
        End Sub

        Public Overrides Sub Remove(row As DataGridViewRow)
            If DataGridView.DataSource Is Nothing OrElse row.IsNewRow Then MyBase.Remove(row) : Return
            If DataGridView.CurrentCellAddress.Y = row.Index Then DataGridView.CancelEdit() ' an edit goes with its row
            DataGridView.BindingContext(DataGridView.DataSource, DataGridView.DataMember).RemoveAt(row.Index)
        End Sub
    End Class

    ''' <summary>Mono adds rows to the data source when the new line is entered (two at a click, and after a rebind
    ''' the new line is gone); here the new line stays the grid's own until Enter.</summary>
    Protected Overrides Sub OnUserAddedRow(e As DataGridViewRowEventArgs)
    End Sub
End Class
