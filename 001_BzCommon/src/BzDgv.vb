''' <summary>
''' Grid column factory. A column's name is also its DataPropertyName, so grids with
''' AutoGenerateColumns = False bind it to the result column of that name.
''' </summary>
Public NotInheritable Class BzDgv
    Public Shared Function NewTextColumn(header As String, name As String, width As Integer, isReadOnly As Boolean, format As String,
                                         visible As Boolean, sortable As Boolean, frozen As Boolean) As DataGridViewTextBoxColumn
        Dim c As New DataGridViewTextBoxColumn With {.HeaderText = header, .Name = name, .DataPropertyName = name, .Width = width,
            .ReadOnly = isReadOnly, .Visible = visible, .Frozen = frozen,
            .SortMode = If(sortable, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)}
        c.DefaultCellStyle.Format = format
        Return c
    End Function

    ''' <summary>A check box column whose ticked value is 1 and unticked 0.</summary>
    Public Shared Function NewChekColumn(header As String, name As String, width As Integer, isReadOnly As Boolean) As DataGridViewCheckBoxColumn
        Return New DataGridViewCheckBoxColumn With {.HeaderText = header, .Name = name, .DataPropertyName = name, .Width = width,
            .ReadOnly = isReadOnly, .TrueValue = 1, .FalseValue = 0}
    End Function

    Public Shared Function NewComboBoxColumn(header As String, name As String, width As Integer, dataSource As DataTable,
                                             displayMember As String, valueMember As String) As DataGridViewComboBoxColumn
        Return New DataGridViewComboBoxColumn With {.HeaderText = header, .Name = name, .DataPropertyName = name, .Width = width,
            .DataSource = dataSource, .DisplayMember = displayMember, .ValueMember = valueMember}
    End Function

    Public Shared Function NewButtonColumn(header As String, name As String, width As Integer, text As String) As DataGridViewButtonColumn
        Return New DataGridViewButtonColumn With {.HeaderText = header, .Name = name, .Width = width, .Text = text,
            .UseColumnTextForButtonValue = True}
    End Function

    ''' <summary>Centres the grid's column headers.</summary>
    Public Shared Sub SetDgvHeadCenter(dgv As DataGridView)
        dgv.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        For Each c As DataGridViewColumn In dgv.Columns
            c.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        Next
    End Sub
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
            RaiseEvent EnterPress(EditingControl)
            Return True
        End If
        Return MyBase.ProcessDialogKey(keyData)
    End Function
End Class
