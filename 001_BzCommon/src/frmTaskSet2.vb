' Lists the prerequisite tasks stored for one task, lets the user fill grid rows by searching
' tasks by name, and writes the rows back as one transaction. TaskID must be set before the form
' loads, because Bind queries with it and Insert stores it on every row. Enter in the grid either
' opens the task picker or moves focus through DgvRowChange. Save and delete both end by calling
' Bind, which reloads the grid from the database.
Imports System.Data.SqlClient

Public Class frmTaskSet2
    Public TaskID As Long = 0
    ''' <summary>
    ''' Read only at load, where zero hides Panel2.
    ''' </summary>
    Public RelatedID As Long = 0

    ''' <summary>
    ''' Enter in a non-empty TaskName cell searches by name and shows the matches in popType.
    ''' Picking one fills the name, dates and hidden RTaskID, and Insert saves only rows with an
    ''' RTaskID. If nothing is picked, the row is left unchanged. Enter in any other column only
    ''' moves focus.
    ''' </summary>
    Private Sub Dgv_EnterPress(sender As DataGridViewTextBoxEditingControl) Handles Dgv.EnterPress
        If Dgv.Columns(Dgv.CurrentCell.ColumnIndex).Name = "TaskName" Then
            If sender.Text <> "" Then
                ' Single quotes are doubled so the typed text stays inside the quoted literal.
                Dim dt = BzSQL.GetDataTable(" Task_Get @TaskName='" & Replace(sender.Text, "'", "''") & "'")
                Dim pop As New popType
                pop.dt = dt
                pop.frmText = "任务选择"
                pop.StartPosition = FormStartPosition.CenterScreen
                pop.ShowDialog()
                If pop.Ret IsNot Nothing Then
                    sender.Text = pop.Ret("TaskName")
                    Dgv.CurrentRow.Cells("TaskName").Value = pop.Ret("TaskName")
                    Dgv.CurrentRow.Cells("BeginDate").Value = pop.Ret("BeginDate")
                    Dgv.CurrentRow.Cells("EndDate").Value = pop.Ret("EndDate")
                    Dgv.CurrentRow.Cells("RTaskID").Value = pop.Ret("TaskID")
                    DgvRowChange(Dgv.CurrentCell.RowIndex, Dgv.CurrentCell.ColumnIndex)
                End If
            End If
        Else
            DgvRowChange(Dgv.CurrentCell.RowIndex, Dgv.CurrentCell.ColumnIndex)
        End If
    End Sub
    ''' <summary>
    ''' Moves focus from TaskName to Note on the same row, and from Note to TaskName on the next
    ''' row. For example, Note on row 2 goes to TaskName on row 3. Other columns do not move focus.
    ''' </summary>
    Sub DgvRowChange(row As Integer, col As Integer)
        With Dgv
            Select Case .Columns(col).Name
                Case "TaskName"
                    .CurrentCell = .Rows(row).Cells("Note")
                Case "Note"
                    .CurrentCell = .Rows(row + 1).Cells("TaskName")
            End Select
        End With
    End Sub
    Private Sub frmTaskSet2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If RelatedID = 0 Then
            Me.Panel2.Visible = False
        End If
        Bind()
    End Sub
    Private Sub Bind()
        ' Columns are cleared and rebuilt on every call, since Bind also runs after each save and
        ' delete.
        Dim dt = BzSQL.GetDataTable("Task_PreTask_Get @TaskID=" & TaskID)
        With Dgv
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .DataSource = dt.DefaultView
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.[False]
            Dim col As New DataGridViewTextBoxColumn
            ' Only the five known names get visible columns. Every other returned column, such as
            ' DetailID and RTaskID, is added hidden so other methods can still read those cells by
            ' name.
            For i As Integer = 0 To dt.Columns.Count - 1
                Select Case dt.Columns(i).ColumnName
                    Case "TaskName"
                        .Columns.Add(BzDgv.NewTextColumn("任务名称", "TaskName", 260, False, "", True, True, False))
                    Case "BeginDate"
                        .Columns.Add(BzDgv.NewTextColumn("开始时间", "BeginDate", 120, True, "", True, True, False))
                    Case "EndDate"
                        .Columns.Add(BzDgv.NewTextColumn("结束时间", "EndDate", 120, True, "", True, True, False))
                    Case "DelayTime"
                        .Columns.Add(BzDgv.NewTextColumn("延搁时间", "DelayTime", 80, True, "", True, True, False))
                    Case "Note"
                        .Columns.Add(BzDgv.NewTextColumn("备注", "Note", 260, False, "", True, True, False))
                    Case Else
                        col = New DataGridViewTextBoxColumn
                        col.DataPropertyName = dt.Columns(i).ColumnName
                        col.Name = dt.Columns(i).ColumnName
                        col.Visible = False
                        .Columns.Add(col)
                End Select
            Next
        End With
        BzDgv.SetDgvHeadCenter(Dgv)
    End Sub
    Private Sub Submit_Click(sender As Object, e As EventArgs) Handles Submit.Click
        Insert()
    End Sub

    Private Sub DeleteTask_Click(sender As Object, e As EventArgs) Handles DeleteTask.Click
        Try
            If Dgv.CurrentRow Is Nothing Then
                ShowMsg("未选中任何行！")
                Exit Sub
            End If

            If ShowAsk("确认要删除前置任务【" & Dgv.CurrentRow.Cells("TaskName").Value & "】吗？") Then
                ' A zero DetailID means the row only exists in the grid, so it is just removed
                ' there. Otherwise the stored detail row is deleted. The Bind that follows reloads
                ' the grid, so any other unsaved rows are dropped too.
                If CNull2(Dgv.CurrentRow.Cells("DetailID").Value, 0) = 0 Then
                    Dgv.Rows.RemoveAt(Dgv.CurrentRow.Index)
                Else
                    BzSQL.ExecSQL("Delete from Task_PreTaskDetail where DetailID=" & CLng(Dgv.CurrentRow.Cells("DetailID").Value))
                End If
                ShowMsg("删除成功！")
                Bind()
            End If

        Catch ex As Exception
            ShowMsg(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Always returns an empty string, so Insert always continues. A non-empty result would be
    ''' shown to the user and stop the save.
    ''' </summary>
    Function SubmitValidate() As String
        SubmitValidate = ""
    End Function

    Sub Insert()
        Dim msg = SubmitValidate()
        If msg <> "" Then
            ShowMsg(msg)
            Exit Sub
        End If

        Dim cmd As New SqlCommand
        Dim trans As SqlTransaction = Nothing
        Dim i As Integer

        Try
            ' conn is shared and is opened here and closed again in Finally on both paths.
            conn.Open()
            trans = conn.BeginTransaction
            cmd.Transaction = trans
            cmd.Connection = conn
            With cmd
                .CommandType = CommandType.StoredProcedure
                .CommandText = "Task_PreTaskDetail_Set"
                For i = 0 To Dgv.RowCount - 1
                    ' Rows whose RTaskID gives zero, such as rows where no task was picked, are
                    ' skipped.
                    If CNull2(Dgv.Rows(i).Cells("RTaskID").Value, 0) <> 0 Then
                        .Parameters.Clear()
                        ' New rows send zero, and stored rows send their existing DetailID.
                        .Parameters.Add("@DetailID", SqlDbType.Int).Value = CNull2(Dgv.Rows(i).Cells("DetailID").Value, 0)
                        .Parameters.Add("@TaskID", SqlDbType.Int).Value = TaskID
                        .Parameters.Add("@RTaskID", SqlDbType.Int).Value = Dgv.Rows(i).Cells("RTaskID").Value
                        .Parameters.Add("@Note", SqlDbType.NVarChar, 1000).Value = Dgv.Rows(i).Cells("Note").Value
                        .ExecuteNonQuery()
                    End If
                Next
            End With
            trans.Commit()
        Catch ex As Exception
            ' Any failure rolls back every row, so the save is all-or-nothing. Exit Sub then skips
            ' the success message and Bind, so the user's edits stay in the grid.
            If trans IsNot Nothing Then trans.Rollback()
            ShowErr(ex.Message)
            Exit Sub
        Finally
            conn.Close()
            cmd.Dispose()
            If trans IsNot Nothing Then trans.Dispose()
        End Try
        ShowMsg("保存成功！")
        Bind()
    End Sub

    Private Sub AddNowTask_Click(sender As Object, e As EventArgs) Handles AddNowTask.Click

    End Sub
End Class
