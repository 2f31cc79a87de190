''' <summary>
''' Shows the progress entries recorded against one task in a grid, and lets the user add, edit,
''' soft-delete and open the attachments of those entries. Bind loads the task's active entries and
''' builds the grid columns, and it runs on load and again after each add or edit dialog closes.
''' Deleting marks an entry with Status 99 so that Bind skips it, and is refused once the task's
''' form has Status 9. When the last active entry is deleted, the task's BeginDate is cleared.
''' TaskID must be set before the form is shown, because every query and dialog uses it.
''' </summary>
Public Class frmTaskProgressDetail
    Public TaskID As Int64 = 0
    ''' <summary>
    ''' A value of 1 or 2 hides Panel2 on load, and any other value leaves it visible.
    ''' </summary>
    Public ModelType As Integer = 0
    Private Sub frmTaskProgressDetail_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Bind()
        If ModelType = 1 Or ModelType = 2 Then
            Panel2.Visible = False
        End If
    End Sub

    Private Sub Bind()
        Dim Col As DataGridViewTextBoxColumn
        Dim i As Integer
        ' Rows with Status 99 are the entries that DeleteTask_Click has soft-deleted, so they
        ' never reach the grid.
        Dim Dt As DataTable = GetDataTable("SELECT  Note,Progress,u.UserName,DetailID,SystemDate,TaskID,td.FileName 
        FROM dbo.Task_Detail td 
            join Users u on td.UserID=u.UserID Where td.Status<>99 and TaskID=" & TaskID)

        With Dgv
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = True

            .SelectionMode = DataGridViewSelectionMode.CellSelect


            .DataSource = Dt.DefaultView
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False
            Col = New DataGridViewTextBoxColumn
            ' Columns are added in query order: the five named fields get captions, widths and a
            ' date format, while every other field (DetailID, TaskID) is still bound but hidden so
            ' the handlers below can read it by name.
            For i = 0 To Dt.Columns.Count - 1
                Select Case Dt.Columns(i).ColumnName
                    Case "UserName"
                        .Columns.Add(NewTextColumn("创建人", "UserName", 80, True, "", True, True, False))
                    Case "Note"
                        .Columns.Add(NewTextColumn("进度内容", "Note", 380, True, "", True, True, False))
                    Case "Progress"
                        .Columns.Add(NewTextColumn("进度", "Progress", 40, True, "", True, True, False))
                    Case "FileName"
                        .Columns.Add(NewTextColumn("附件", "FileName", 80, True, "", True, True, False))
                    Case "SystemDate"
                        .Columns.Add(NewTextColumn("上报时间", "SystemDate", 80, True, "yyyy-MM-dd", True, True, False))
                    Case Else
                        Col = New DataGridViewTextBoxColumn
                        Col.DataPropertyName = Dt.Columns(i).ColumnName
                        Col.Name = Dt.Columns(i).ColumnName
                        Col.Visible = False
                        .Columns.Add(Col)
                End Select
            Next
        End With
        SetDgvHeadCenter(Dgv)
        ' This indexes the column by name, so it depends on the query returning FileName.
        Dgv.Columns("FileName").DefaultCellStyle.Font = New Font("宋体", 9, FontStyle.Underline)
        Dgv.Columns("FileName").DefaultCellStyle.ForeColor = Color.Blue
    End Sub

    Private Sub Dgv_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles Dgv.CellClick
        ' An index of -1 means the click was on the column header or the row header, not on a data
        ' cell.
        If e.ColumnIndex = -1 Or e.RowIndex = -1 Then
            '点击在标题行上
        Else

            If Dgv.Columns(e.ColumnIndex).Name = "FileName" Then
                If Dgv.CurrentRow.Cells("FileName").Value <> "" Then
                    ' This hands the stored path to the shell, which opens it with whatever
                    ' program is associated with the file.
                    Process.Start(Dgv.CurrentRow.Cells("FileName").Value)
                End If
            End If

        End If
    End Sub

    Private Sub NewTask_Click(sender As Object, e As System.EventArgs) Handles NewTask.Click
        Dim Dlg As New frmTaskProgressDetailSet
        Dlg.TaskID = TaskID
        Dlg.StartPosition = FormStartPosition.CenterScreen
        Dlg.ShowDialog()
        ' The grid is reloaded after the dialog closes, whatever its result, so that any saved
        ' entry appears.
        Bind()
    End Sub

    Private Sub EditTask_Click(sender As Object, e As System.EventArgs) Handles EditTask.Click
        Try
            If Dgv.CurrentRow Is Nothing Then
                ShowMsg("未选中任何行！")
                Exit Sub
            End If
            Dim Dlg As New frmTaskProgressDetailSet
            With Dlg
                .TaskID = TaskID
                ' The current row's values are copied into the dialog, and DetailID tells the
                ' dialog which existing entry it is editing.
                .Note.Text = Dgv.CurrentRow.Cells("Note").Value
                .Progress.Value = Dgv.CurrentRow.Cells("Progress").Value
                .DetailID = Dgv.CurrentRow.Cells("DetailID").Value
                .FileLink.Text = Dgv.CurrentRow.Cells("FileName").Value
                .StartPosition = FormStartPosition.CenterScreen
                .ShowDialog()
                Bind() '重新加载数据
            End With
        Catch ex As Exception
            ShowMsg(ex.Message)
        End Try

    End Sub

    Private Sub DeleteTask_Click(sender As Object, e As System.EventArgs) Handles DeleteTask.Click
        Try
            If Dgv.CurrentRow Is Nothing Then
                ShowMsg("未选中任何行！")
                Exit Sub
            End If
            ' A Task_Form row with Status 9 for this task blocks the delete.
            If CInt(GetDataScalar("Select Count(*) FROM dbo.Task_Form where Status=9 and TaskID=" & TaskID)) <> 0 Then
                ShowMsg("该任务已经完结无法修改！")
                Exit Sub
            End If
            If ShowAsk("确认要删除进度明细【" & Dgv.CurrentRow.Cells("Note").Value & "】吗？") Then
                If ExecSQL("Update  Task_Detail set Status=99 where DetailID=" & Dgv.CurrentRow.Cells("DetailID").Value) Then
                    ' After the soft delete, a count of zero active entries means the task has no
                    ' progress left, so its BeginDate is reset to Null.
                    If GetDataScalar("Select Count(*) from Task_Detail where  Status<>99 and TaskID=" & TaskID) = 0 Then
                        ExecSQL("Update Task_Form set BeginDate =Null where TaskID=" & TaskID)
                    End If
                    ShowMsg("删除成功！")
                    ' The row is removed from the grid directly instead of calling Bind again.
                    Dgv.Rows.RemoveAt(Dgv.CurrentRow.Index)
                End If
            End If
        Catch ex As Exception
            ShowMsg(ex.Message)
        End Try

    End Sub
End Class
