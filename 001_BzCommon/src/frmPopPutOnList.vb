' Shows a pick list of on-shelf stock from the PutOn_Track_Get stored procedure, filtered by the
' product code and batch boxes, and hands the rows the user ticks back to the caller. Bind runs on
' load and on each search. It replaces the shared table dt and rebuilds the grid's columns from
' it. The select-all box and the grid's check column both write the flg field through the bound
' view. Confirm filters that view to ticked rows, copies them into retdt and closes the form.
Imports System.Data.SqlClient
Public Class frmPopPutOnList
    ''' <summary>
    ''' Holds the table from the latest Bind. The grid binds to its DefaultView, so ticks in the
    ''' grid land in its flg column.
    ''' </summary>
    Dim dt As DataTable
    ''' <summary>
    ''' The caller reads this after the form closes. It holds only the rows whose flg was 1 at
    ''' confirm, and stays Nothing if confirm never ran on this instance.
    ''' </summary>
    Public retdt As DataTable
    Private Sub frmPopPutOnList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call Bind()
    End Sub
    Private Sub Bind()
        Dim params As List(Of SqlParameter) = New List(Of SqlParameter)
        params.Add(BzSQL.GetSqlParameter("PCode", SqlDbType.NVarChar, 50, PCode.Text))
        params.Add(BzSQL.GetSqlParameter("Batch", SqlDbType.NVarChar, 50, Batch.Text))
        ' NoEqual is sent only when its box is ticked. Otherwise the procedure gets no such
        ' parameter at all, not a zero.
        If NoEqual.Checked Then
            params.Add(BzSQL.GetSqlParameter("NoEqual", SqlDbType.TinyInt, 1))
        End If

        dt = BzSQL.GetDataTableByProcedure("PutOn_Track_Get", params)
        With Dgv
            ' Columns are cleared and rebuilt on every search. AutoGenerateColumns is off, so this
            ' loop alone decides which columns exist, following the order of the result set.
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .DataSource = dt.DefaultView
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False
            Dim hiddenColumn As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
            ' Each known field name gets a visible captioned column. For example, a Quantity of
            ' 2.5000 shows as 2.5 through the "0.####" format.
            For i As Integer = 0 To dt.Columns.Count - 1
                Select Case dt.Columns(i).ColumnName
                    Case "tname"
                        .Columns.Add(NewTextColumn("轨道名称", "tname", 120, True, "", True, True, False))
                    Case "productName"
                        .Columns.Add(NewTextColumn("售药机名称", "productName", 80, True, "", True, True, False))
                    Case "count"
                        .Columns.Add(NewTextColumn("在售数量", "count", 80, True, "", True, True, False))
                    Case "matname"
                        .Columns.Add(NewTextColumn("售药机", "matname", 80, True, "", True, True, False))
                    Case "name"
                        .Columns.Add(NewTextColumn("产品名称", "name", 80, True, "", True, True, False))
                    Case "serial"
                        .Columns.Add(NewTextColumn("产品编号", "serial", 80, True, "", True, True, False))
                    Case "PName"
                        .Columns.Add(NewTextColumn("商品名称", "PName", 160, True, "", True, True, False))
                    Case "Model"
                        .Columns.Add(NewTextColumn("规格", "Model", 80, True, "", True, True, False))
                    Case "FromPlace"
                        .Columns.Add(NewTextColumn("生产厂商", "FromPlace", 120, True, "", True, True, False))
                    Case "Alias"
                        .Columns.Add(NewTextColumn("批准文号", "Alias", 80, True, "", True, True, False))
                    Case "Batch"
                        .Columns.Add(NewTextColumn("批号", "Batch", 80, True, "", True, True, False))
                    Case "ExpiryDate"
                        .Columns.Add(NewTextColumn("有效期", "ExpiryDate", 80, True, "", True, True, False))
                    Case "Quantity"
                        .Columns.Add(NewTextColumn("上架数量", "Quantity", 80, True, "0.####", True, True, False))
                    Case "flg"
                        .Columns.Add(NewCheckColumn("选择", "flg", 40, False))
                    ' Any other field still gets a hidden column, so its value stays reachable by
                    ' name through the row's cells.
                    Case Else
                        hiddenColumn = New DataGridViewTextBoxColumn()
                        hiddenColumn.DataPropertyName = dt.Columns(i).ColumnName
                        hiddenColumn.Name = dt.Columns(i).ColumnName
                        hiddenColumn.Visible = False
                        .Columns.Add(hiddenColumn)
                End Select
            Next i
        End With
        Call SetDgvHeadCenter(Dgv)
    End Sub

    Private Sub Seach_Click(sender As Object, e As EventArgs) Handles Seach.Click
        Call Bind()
    End Sub

    Private Sub AllCheck_CheckedChanged(sender As Object, e As EventArgs) Handles AllCheck.CheckedChanged
        ' Cells("flg") needs the result to contain a flg column. The values written here pass
        ' through the bound view into dt.
        If AllCheck.Checked Then
            For i = 0 To Dgv.Rows.Count - 1
                Dgv.Rows(i).Cells("flg").Value = 1
            Next
        Else
            For i = 0 To Dgv.Rows.Count - 1
                Dgv.Rows(i).Cells("flg").Value = 0
            Next
        End If

    End Sub

    Private Sub confirm_Click(sender As Object, e As EventArgs) Handles confirm.Click
        Dim dv As DataView
        dv = dt.DefaultView
        ' This filters dt's DefaultView, the same view the grid shows. ToTable then copies the
        ' matching rows with every column, hidden ones included.
        dv.RowFilter = "flg=1"
        retdt = dv.ToTable
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without touching retdt.
    ''' </summary>
    Private Sub cancel_Click(sender As Object, e As EventArgs) Handles cancel.Click
        Me.Close()
    End Sub
End Class
