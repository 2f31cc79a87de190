' Shows and edits the step tasks that belong to one parent task. Bind loads rows for TaskID
' through BzSQL, then builds the grid columns from the names in the result. Named columns get
' captions and widths, and every other column is kept hidden so it can still be read by name. The
' New, Edit and predecessor buttons open dialogs that receive this form's TaskID as RelatedID and
' reload the grid once the dialog closes. Delete removes the record and takes the row out of the
' grid in place.
Imports System.Data
Imports System.Data.SqlClient

Public Class frmTaskSet3
    ''' <summary>
    ''' Id of the parent task. It must be set before the form loads, because Load queries with it at
    ''' once.
    ''' </summary>
    Public TaskID As Long


    Private Sub frmTaskSet3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Bind()
    End Sub
    Private Sub Bind()
        Dim DT As DataTable = BzSQL.GetDataTable("Task_StepTask_Get @TaskID=" & TaskID)
        With Dgv
            ' Bind runs again after every dialog, so the old columns are cleared first to stop
            ' them from piling up.
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .DataSource = DT.DefaultView
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False
            Dim Col As New DataGridViewTextBoxColumn
            For i As Integer = 0 To DT.Columns.Count - 1
                Select Case DT.Columns(i).ColumnName
                    Case "TaskName"
                        .Columns.Add(BzDgv.NewTextColumn("任务名称", "TaskName", 260, True, "", True, True, False))
                    Case "TaskTypeName"
                        .Columns.Add(BzDgv.NewTextColumn("任务类别", "TaskTypeName", 260, True, "", True, True, False))
                    Case "BeginDate"
                        .Columns.Add(BzDgv.NewTextColumn("开始时间", "BeginDate", 120, True, "", True, True, False))
                    Case "EndDate"
                        .Columns.Add(BzDgv.NewTextColumn("结束时间", "EndDate", 120, True, "", True, True, False))
                    Case "DelayTime"
                        .Columns.Add(BzDgv.NewTextColumn("延搁时间", "DelayTime", 80, True, "", True, True, False))
                    Case "Note"
                        .Columns.Add(BzDgv.NewTextColumn("备注", "Note", 260, True, "", True, True, False))
                    ' Columns without a caption, such as TaskID, are added but hidden, so that
                    ' Cells("TaskID") in the handlers below can find them.
                    Case Else
                        Col = New DataGridViewTextBoxColumn
                        Col.DataPropertyName = DT.Columns(i).ColumnName
                        Col.Name = DT.Columns(i).ColumnName
                        Col.Visible = False
                        .Columns.Add(Col)
                End Select
            Next
        End With
        BzDgv.SetDgvHeadCenter(Dgv)
    End Sub

    
    Private Sub NewTask_Click(sender As Object, e As EventArgs) Handles NewTask.Click
        Dim frm As New frmTaskSet1
        frm.RelatedID = TaskID
        frm.StartPosition = FormStartPosition.CenterScreen
        frm.ShowDialog()
        ' ShowDialog blocks until the dialog closes, and the grid then reloads whatever the
        ' dialog's outcome was.
        Bind()
    End Sub

    Private Sub EditTask_Click(sender As Object, e As EventArgs) Handles EditTask.Click
        Try
            If Dgv.CurrentRow Is Nothing Then
                ShowMsg("未选中任何行！")
                Exit Sub
            End If
            Dim frm As New frmTaskSet1
            frm.RelatedID = TaskID
            ' If the query result has no TaskID column, this indexer throws, and the Catch block
            ' shows the message instead.
            frm.TaskID = Dgv.CurrentRow.Cells("TaskID").Value()
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.ShowDialog()
            Bind()
        Catch ex As Exception
            ShowMsg(ex.Message)
        End Try


    End Sub

    Private Sub DeleteTask_Click(sender As Object, e As EventArgs) Handles DeleteTask.Click
        Try
            If Dgv.CurrentRow Is Nothing Then
                ShowMsg("未选中任何行！")
                Exit Sub
            End If
            If ShowAsk("确认要删除步骤【" & Dgv.CurrentRow.Cells("TaskName").Value() & "】吗？") Then
                ' ExecSQL returns a boolean, and the grid row is only removed when it reports
                ' success.
                If BzSQL.ExecSQL("Delete from Task_Form where TaskID=" & CLng(Dgv.CurrentRow.Cells("TaskID").Value)) Then
                    ShowMsg("删除成功！")
                    ' Removing the row updates the grid without another query to the database.
                    Dgv.Rows.RemoveAt(Dgv.CurrentRow.Index)
                End If
            End If
        Catch ex As Exception
            ShowMsg(ex.Message)
        End Try
    End Sub

    Private Sub PreTask_Click(sender As Object, e As EventArgs) Handles PreTask.Click
        Try
            If Dgv.CurrentRow Is Nothing Then
                ShowMsg("未选中任何行！")
                Exit Sub
            End If
            Dim frm As New frmTaskSet2
            ' The selected step becomes TaskID for frmTaskSet2, and the parent becomes its
            ' RelatedID.
            frm.TaskID = Dgv.CurrentRow.Cells("TaskID").Value()
            frm.RelatedID = TaskID
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.ShowDialog()
            Bind()
        Catch ex As Exception
            ShowMsg(ex.Message)
        End Try
    End Sub
End Class
