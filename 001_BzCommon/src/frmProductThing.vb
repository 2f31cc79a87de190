''' <summary>
''' Shows product notes in a grid, filtered by product code, executor name and two check boxes, and
''' opens the dialogs that add, edit or extend them. Every refresh goes through Bind, which runs the
''' Product_Thing_Get procedure, keeps its first table in dt and rebuilds all grid columns from
''' scratch. The second result table fills the WarnCycle combo column. Handlers that change data
''' through the edit or new-note dialogs call Bind afterwards, so the grid and its columns are
''' rebuilt. The hidden ID column is what every row action reads to identify the record.
''' </summary>
Public Class frmProductThing
    ''' <summary>
    ''' First table of the latest Bind result; the grid is bound to its DefaultView, so the grid's
    ''' sorting acts on this view rather than on a copy.
    ''' </summary>
    Dim dt As DataTable
    Private Sub frmProductThing_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call Bind()
    End Sub

    Private Sub BTSearch_Click(sender As Object, e As EventArgs) Handles BTSearch.Click
        Call Bind()
    End Sub

    ''' <summary>
    ''' Columns are cleared and re-added on each call, so any column widths or order the user
    ''' changed are lost on refresh.
    ''' </summary>
    Private Sub Bind()
        Dim sql As String = " Product_Thing_Get "
        ' Single quotes are doubled inside the literal, so typing ab'c sends @PCode='ab''c'. Each
        ' parameter but the last ends with a comma, and @Status closes the list.
        sql += " @PCode='" & PName.Text.Trim.Replace("'", "''") & "',"
        sql += " @ExecutorName='" & ExecutorName.Text.Trim.Replace("'", "''") & "',"

        ' With IsOver checked and Status unchecked, the tail of the command is " @IsOver=1,
        ' @Status=0".
        If IsOver.Checked Then
            sql += " @IsOver=1,"
        Else
            sql += " @IsOver=0,"
        End If

        If Status.Checked Then
            sql += " @Status=99"
        Else
            sql += " @Status=0"
        End If
        ' Table 0 holds the rows; table 1 is used only below, as the OpName/OpValue list for
        ' WarnCycle.
        Dim ds As DataSet = BzSQL.GetDataSet(sql, "ds")
        dt = ds.Tables.Item(0)

        With Dgv
            .Columns.Clear()

            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect

            .DataSource = dt.DefaultView

            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False

            ' Any result column without its own case is still added, hidden, so its value, such as
            ' ID, can be read by name from the row's cells.
            Dim col As New DataGridViewTextBoxColumn
            For i As Integer = 0 To dt.Columns.Count - 1
                Select Case dt.Columns.Item(i).ColumnName
                    Case "PCode"
                        .Columns.Add(BzDgv.NewTextColumn("商品编码", "PCode", 70, True, "", True, True, False))
                    Case "PName"
                        .Columns.Add(BzDgv.NewTextColumn("商品名称", "PName", 220, True, "", True, True, False))
                    Case "Model"
                        .Columns.Add(BzDgv.NewTextColumn("规格", "Model", 60, True, "", True, True, False))
                    Case "FromPlace"
                        .Columns.Add(BzDgv.NewTextColumn("生产厂商", "FromPlace", 120, True, "", True, True, False))
                    Case "Things"
                        .Columns.Add(BzDgv.NewTextColumn("商品记事", "Things", 360, True, "", True, True, False))
                    Case "ExpiryDate"
                        .Columns.Add(BzDgv.NewTextColumn("有效期", "ExpiryDate", 80, True, "yyyy-MM-dd", True, True, False))
                    Case "IsWarn"
                        .Columns.Add(BzDgv.NewCheckColumn("提醒", "IsWarn", 40, True))
                    Case "WarnCycle"
                        .Columns.Add(BzDgv.NewComboBoxColumn("提醒周期", "WarnCycle", 100, ds.Tables.Item(1), "OpName", "OpValue"))
                    Case "IsOver"
                        .Columns.Add(BzDgv.NewCheckColumn("完成", "IsOver", 40, True))
                    Case "ExecutorName"
                        .Columns.Add(BzDgv.NewTextColumn("负责人", "ExecutorName", 80, True, "", True, True, False))
                    Case "LastExecutDate"
                        .Columns.Add(BzDgv.NewTextColumn("执行时间", "LastExecutDate", 80, True, "yyyy-MM-dd", True, True, False))
                    Case "LastExecutName"
                        .Columns.Add(BzDgv.NewTextColumn("记录人", "LastExecutName", 80, True, "", True, True, False))
                    Case "LastTaxTotal"
                        .Columns.Add(BzDgv.NewTextColumn("金额", "LastTaxTotal", 80, True, "0.00##", True, True, False))
                    Case "NoteDate"
                        .Columns.Add(BzDgv.NewTextColumn("最后时间", "NoteDate", 80, True, "yyyy-MM-dd", True, True, False))
                    Case Else
                        col = New DataGridViewTextBoxColumn
                        col.DataPropertyName = dt.Columns.Item(i).ColumnName
                        col.Name = dt.Columns.Item(i).ColumnName
                        col.Visible = False
                        .Columns.Add(col)
                End Select
            Next
            ' Appended after all data columns; its name "btn" is what Dgv_CellClick checks to open
            ' the editor.
            .Columns.Add(BzDgv.NewButtonColumn("", "btn", 40, "修改"))
        End With

        Call BzDgv.SetDgvHeadCenter(Dgv)

        ' Looking up LastTaxTotal by name assumes the procedure returns that column. The blue
        ' underline marks it as clickable, matching Dgv_CellMouseClick.
        Dgv.Columns.Item("LastTaxTotal").DefaultCellStyle.Font = New Font("宋体", 10, FontStyle.Underline)
        Dgv.Columns.Item("LastTaxTotal").DefaultCellStyle.ForeColor = Color.Blue
        Dgv.Columns.Item("LastTaxTotal").ToolTipText = "点击查看相关明细"

    End Sub

    Private Sub PName_LostFocus(sender As Object, e As EventArgs) Handles PName.LostFocus
        If PName.Text.Trim = "" Then
            ' Only resets the Tag when the box is emptied; Bind reads the Text, not the Tag.
            PName.Tag = 0
        End If
    End Sub

    Private Sub Dgv_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles Dgv.CellClick
        ' An index of -1 means a header was clicked, where there is no row to act on.
        If (e.ColumnIndex = -1 Or e.RowIndex = -1) Then Exit Sub
        If Dgv.Columns.Item(e.ColumnIndex).Name = "btn" Then
            Dim fm As New frmThingInsert
            ' Clicking a cell makes its row current, so CurrentRow is the clicked row here.
            fm.ID = Dgv.CurrentRow.Cells.Item("ID").Value
            fm.StartPosition = FormStartPosition.CenterScreen
            fm.ShowDialog()
            fm.Dispose()
            ' Rebinds after the dialog closes so changes appear, at the cost of rebuilding the
            ' columns.
            Call Bind()
        End If
    End Sub

    Private Sub NewThing_Click(sender As Object, e As EventArgs) Handles NewThing.Click
        Dim fm As New frmThingInsert
        ' Passes 0 instead of a row ID, unlike the edit path, which passes the selected row's ID.
        fm.ID = 0
        fm.StartPosition = FormStartPosition.CenterScreen
        fm.ShowDialog()
        fm.Dispose()
        Call Bind()
    End Sub

    Private Sub 设置失效ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 设置失效ToolStripMenuItem.Click
        If Dgv.CurrentRow Is Nothing Then
            BzMsg.ShowMsg("未选择任何行！")
            Exit Sub
        End If
        ' Sets Status to 99, the value the Status filter in Bind asks for. The grid is not
        ' rebound, so the row stays visible until the next search.
        If BzSQL.ExecSQL("Update Product_Thing set Status=99,UpdateID=" & UserID & ",UpdateDate='" & Now.Date & "' where ID=" & Dgv.CurrentRow.Cells.Item("ID").Value) Then
            BzMsg.ShowMsg("保存成功！")
        End If
    End Sub

    Private Sub 添加信息ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 添加信息ToolStripMenuItem.Click
        If Dgv.CurrentRow Is Nothing Then
            BzMsg.ShowMsg("未选择任何行！")
            Exit Sub
        End If
        ' No Bind follows this dialog, so the grid is not refreshed after it closes.
        Dim fm As New frmProductThing_Detail_Add
        fm.ID = Dgv.CurrentRow.Cells.Item("ID").Value
        fm.StartPosition = FormStartPosition.CenterScreen
        fm.ShowDialog()
        fm.Dispose()
    End Sub

    Private Sub Dgv_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles Dgv.CellMouseClick
        If (e.RowIndex = -1 Or e.ColumnIndex = -1) Then Exit Sub
        ' The LastTaxTotal cell acts as a link that opens the detail list for that row's ID.
        If Dgv.Columns.Item(e.ColumnIndex).Name = "LastTaxTotal" Then
            Dim fm As New frmProductThing_Detail_List
            fm.ID = Dgv.CurrentRow.Cells.Item("ID").Value
            fm.StartPosition = FormStartPosition.CenterScreen
            fm.ShowDialog()
            fm.Dispose()
        End If
    End Sub
End Class
