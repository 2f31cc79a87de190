''' <summary>
''' Edits the assessment points given to users for one task. Bind loads the task's Task_Integral
''' rows into the DataTable dt behind the grid. Pressing Enter in UserName searches active users,
''' shows a picker and adds the chosen user as an unsaved row with DetailID 0. Submit sends every
''' grid row to the Task_Integral_Set procedure. Cancle removes the current row, and it deletes from
''' the database first when the row has a stored DetailID. TaskID must be set before the form loads,
''' because Load calls Bind with it.
''' </summary>
Public Class frmTaskAssessSet2

    Public TaskID As Long
    ''' <summary>
    ''' Data source of the grid, shared by Bind, the picker handler and deletion.
    ''' </summary>
    Dim dt As DataTable
    Private Sub frmTaskAssessSet2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call Bind()
    End Sub
    Public Sub Bind()
        Dim SQLString As String = "SELECT  u.UserName,t.UserID,Integral,Note,t.DetailID
                                FROM    Task_Integral t
                            JOIN dbo.Users u ON t.UserID = u.UserID where TaskID= " & TaskID
        dt = BzSQL.GetDataTable(SQLString)

        With Dgv
            .Columns.Clear()
            .MultiSelect = False
            .AllowUserToOrderColumns = False
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .DataSource = dt
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.[False]

            Dim col As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()

            ' Only UserName, Integral and Note are shown. UserID, DetailID and any other result
            ' column become hidden columns, so Insert and Cancle can still read them by name from
            ' the cells.
            For i = 0 To dt.Columns.Count - 1
                Select Case dt.Columns(i).ColumnName
                    Case "UserName"
                        .Columns.Add(BzDgv.NewTextColumn("考核人", "UserName", 80, True, "", True, True, False))

                    Case "Integral"
                        .Columns.Add(BzDgv.NewTextColumn("考核积分", "Integral", 80, False, "", True, True, False))
                    Case "Note"
                        .Columns.Add(BzDgv.NewTextColumn("备注", "Note", 260, False, "", True, True, False))
                    Case Else
                        col = New DataGridViewTextBoxColumn()
                        col.DataPropertyName = dt.Columns.Item(i).ColumnName
                        col.Name = dt.Columns.Item(i).ColumnName
                        col.Visible = False
                        .Columns.Add(col)
                End Select
            Next
        End With
        Call BzDgv.SetDgvHeadCenter(Dgv)

        ' Selects the first row only when the task already has entries, because Rows(0) does not
        ' exist on an empty table.
        If dt.Rows.Count > 0 Then Dgv.Rows(0).Selected = True
        Dgv.Focus()
    End Sub

    Private Sub UserName_KeyDown(sender As Object, e As KeyEventArgs) Handles UserName.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim usersAlias As String = "u"
            ' UserCode_Search adds a filter on the "u" alias to the query. The typed text is
            ' passed in as the @UserCode parameter.
            Dim SQLString As String = "Select u.LoginID,u.UserName,s.StoreName,UserID  from 
                Users u Join Stores s on u.StoreID=s.StoreID where Status=1" & BzSQL.UserCode_Search(UserName.Text.Trim, usersAlias)

            Dim p As New List(Of System.Data.SqlClient.SqlParameter)
            p.Add(BzSQL.GetSqlParameter("@UserCode", SqlDbType.NVarChar, 50, UserName.Text.Trim))
            Dim users As DataTable = BzSQL.GetDataTableBySQL(SQLString, p)
            Dim picker As popType = New popType()
            With picker
                .frmText = "人员选择"
                .frmWidth = 450
                .dt = users
                .StartPosition = FormStartPosition.CenterScreen
                .ShowDialog()
                ' Ret stays Nothing when the picker closes without a choice, so nothing is added.
                If .Ret Is Nothing Then Exit Sub
                ' The same UserID may appear only once. The new pick is compared against every row
                ' already in dt.
                For i = 0 To dt.Rows.Count - 1
                    If .Ret("UserID") = dt.Rows(i).Item("UserID") Then
                        ShowMsg("该人员已经存在，请不要重复添加。")
                        Exit Sub
                    End If
                Next
                Dim NewRow As DataRow = dt.NewRow
                ' DetailID 0 marks a row that is not yet stored. Cancle uses it to skip the
                ' database delete, and Insert passes it on to the procedure.
                NewRow.Item("DetailID") = 0
                NewRow.Item("UserID") = .Ret("UserID")
                NewRow.Item("UserName") = .Ret("UserName")
                NewRow.Item("Integral") = 0
                NewRow.Item("Note") = ""
                dt.Rows.Add(NewRow)
                ' AcceptChanges marks the added row as unchanged, so the table does not track it
                ' as pending. The binding still shows it in the grid.
                dt.AcceptChanges()
                UserName.Text = ""
            End With
        End If
    End Sub


    Function SubmitValidate() As String
        SubmitValidate = ""
        ' An empty table blocks submitting. Otherwise the result stays empty and Insert goes on.
        If dt.Rows.Count = 0 Then SubmitValidate = SubmitValidate & "请输入考核内容。"
    End Function

    Public Sub Insert()
        Dim err As String
        err = SubmitValidate()
        If err <> "" Then ShowMsg(err) : Exit Sub
        Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand

        Try
            conn.Open()
            cmd.Connection = conn
            With cmd
                .CommandType = CommandType.StoredProcedure
                .CommandText = "Task_Integral_Set"
                ' One procedure call is made per grid row, on one open connection. No transaction
                ' is shown, so an exception part way through leaves the earlier rows already
                ' executed.
                For i = 0 To Dgv.Rows.Count - 1
                    .Parameters.Clear()
                    ' Null DetailID and Integral cells become 0, and a null Note becomes an empty
                    ' string.
                    .Parameters.Add("@DetailID", SqlDbType.Int).Value = CNull2(Dgv.Rows(i).Cells("DetailID").Value, 0)
                    .Parameters.Add("@TaskID", SqlDbType.Int).Value = TaskID
                    .Parameters.Add("@UserID", SqlDbType.Int).Value = Dgv.Rows(i).Cells("UserID").Value
                    .Parameters.Add("@Integral", SqlDbType.Int).Value = CNull2(Dgv.Rows(i).Cells("Integral").Value, 0)
                    .Parameters.Add("@Note", SqlDbType.NVarChar, 500).Value = CNull(Dgv.Rows(i).Cells("Note").Value, "")
                    .Parameters.Add("@CreatorID", SqlDbType.Int).Value = UserID
                    .ExecuteNonQuery()
                Next
            End With

        Catch e As Exception
            ' Exit Sub inside Catch still runs Finally, but it skips the success message and keeps
            ' the form open.
            ShowErr(e.Message) : Exit Sub
        Finally
            conn.Close()
            cmd.Dispose()
        End Try

        ShowMsg("保存成功！")
        Me.Close()
    End Sub

    Private Sub Submit_Click(sender As Object, e As EventArgs) Handles Submit.Click
        Call Insert()
    End Sub

    Private Sub Cancle_Click(sender As Object, e As EventArgs) Handles Cancle.Click
        Try
            If Dgv.CurrentRow Is Nothing Then ShowMsg("未选中任何行！") : Exit Sub
            If ShowAsk("确认要删除【" & Dgv.CurrentRow.Cells("UserName").Value & "】相关考核吗？") = True Then
                ' A row with DetailID 0 was never stored, so it is only removed locally.
                If CNull2(Dgv.CurrentRow.Cells("DetailID").Value, 0) = 0 Then
                    Dim IndexRow As Integer = Dgv.CurrentRow.Index
                    Dgv.Rows.RemoveAt(IndexRow)
                    dt.Rows.RemoveAt(IndexRow)
                    ShowMsg("删除成功！")
                Else
                    ' The local row is removed only after ExecSQL reports that the database delete
                    ' succeeded.
                    If BzSQL.ExecSQL("Delete from Task_Integral  where DetailID=" & CLng(Dgv.CurrentRow.Cells("DetailID").Value)) Then
                        ShowMsg("删除成功！")
                        Dim IndexRow As Integer = Dgv.CurrentRow.Index
                        Dgv.Rows.RemoveAt(IndexRow)
                        dt.Rows.RemoveAt(IndexRow)
                    Else
                        Exit Sub
                    End If
                End If
            End If
        Catch ex As Exception
            ShowMsg(ex.Message)
        End Try
    End Sub

    Private Sub Dgv_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles Dgv.CellEndEdit
        ' The move waits for the grid's own cell change to finish: setting CurrentCell in here is a reentrant call.
        If Dgv.Columns.Item(e.ColumnIndex).Name = "Integral" Then
            ' After Integral is edited, the cursor moves to Note on the same row.
            Dgv.BeginInvoke(New MethodInvoker(Sub() Dgv.CurrentCell = Dgv.Rows(e.RowIndex).Cells("Note")))
        ElseIf Dgv.Columns.Item(e.ColumnIndex).Name = "Note" Then
            ' After Note is edited, the cursor moves to Integral on the next row. On the last row
            ' the cursor stays where it is, because there is no next row.
            If e.RowIndex <> Dgv.Rows.Count - 1 Then
                Dgv.BeginInvoke(New MethodInvoker(Sub() Dgv.CurrentCell = Dgv.Rows(e.RowIndex + 1).Cells("Integral")))
            End If
        End If
    End Sub
End Class
