''' <summary>
''' One step of a task: RelatedID is the parent task, TaskID the step to edit (0 = a new step).
''' </summary>
Public Class frmTaskSet1
    ''' <summary>
    ''' Saved only by the insert, so editing an existing step never changes which task it belongs
    ''' to.
    ''' </summary>
    Public RelatedID As Long = 0
    ''' <summary>
    ''' Must be set before the form is shown, since Load reads it. A nonzero value loads that step
    ''' and makes Insert update it; 0 makes Insert add a new row.
    ''' </summary>
    Public TaskID As Long = 0

    Private Sub frmTaskSet1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Types are bound before Bind so that setting SelectedValue there finds a matching item.
        TaskType.DataSource = BzSQL.GetDataTable("Select TaskTypeID,TaskTypeName from TaskTypes")
        TaskType.DisplayMember = "TaskTypeName"
        TaskType.ValueMember = "TaskTypeID"
        ' An unticked begin date is a step not started yet; its first progress record starts it.
        BeginDate.Checked = False
        If TaskID <> 0 Then Bind()
    End Sub

    Sub Bind()
        Dim p As New List(Of SqlParameter)
        p.Add(BzSQL.GetSqlParameter("@TaskID", SqlDbType.Int, TaskID))
        ' The step must exist: if no row has this TaskID, Rows(0) throws.
        Dim dr As DataRow = BzSQL.GetDataTableBySQL("Select TaskCode,TaskName,TaskTypeID,BeginDate,EndDate,DelayTime,Note from Task_Form where TaskID=@TaskID", p).Rows(0)
        TaskCode.Text = CNull(dr("TaskCode"), "")
        TaskName.Text = CNull(dr("TaskName"), "")
        TaskType.SelectedValue = dr("TaskTypeID")
        ' A NULL begin date leaves the box unticked, so saving keeps the step not started.
        If Not IsDBNull(dr("BeginDate")) Then
            BeginDate.Value = dr("BeginDate")
            BeginDate.Checked = True
        End If
        ' A NULL end date leaves the picker at its default value, and Insert writes that value
        ' back as the end date.
        If Not IsDBNull(dr("EndDate")) Then EndDate.Value = dr("EndDate")
        DelayTime.Value = CNull2(dr("DelayTime"), 0)
        Note.Text = CNull(dr("Note"), "")
    End Sub

    Function SubmitValidate() As String
        ' Only the name is required, and an empty result means the input is valid.
        SubmitValidate = ""
        If TaskName.Text.Trim = "" Then SubmitValidate = SubmitValidate & "请输入任务名称！"
    End Function

    Sub Insert()
        Dim err As String = SubmitValidate()
        If err <> "" Then ShowMsg(err) : Exit Sub
        Dim sql As String
        ' New rows start with Status 0. The Update leaves Status and RelatedID as they are.
        If TaskID = 0 Then
            sql = "Insert into Task_Form (TaskCode,TaskName,TaskTypeID,BeginDate,EndDate,DelayTime,Note,RelatedID,Status) 
                values (@TaskCode,@TaskName,@TaskTypeID,@BeginDate,@EndDate,@DelayTime,@Note,@RelatedID,0)"
        Else
            sql = "Update Task_Form set TaskCode=@TaskCode,TaskName=@TaskName,TaskTypeID=@TaskTypeID,BeginDate=@BeginDate,
                EndDate=@EndDate,DelayTime=@DelayTime,Note=@Note where TaskID=@TaskID"
        End If
        Dim p As New List(Of SqlParameter)
        p.Add(BzSQL.GetSqlParameter("@TaskCode", SqlDbType.NVarChar, 50, TaskCode.Text.Trim))
        p.Add(BzSQL.GetSqlParameter("@TaskName", SqlDbType.NVarChar, 100, TaskName.Text.Trim))
        p.Add(BzSQL.GetSqlParameter("@TaskTypeID", SqlDbType.Int, CNull2(TaskType.SelectedValue, 0)))
        If BeginDate.Checked Then
            p.Add(BzSQL.GetSqlParameter("@BeginDate", SqlDbType.DateTime, BeginDate.Value.Date))
        Else
            p.Add(BzSQL.GetSqlParameter("@BeginDate", SqlDbType.DateTime, DBNull.Value))
        End If
        ' Only the date part is saved, so 15:30 on the picker is stored as midnight of that day.
        p.Add(BzSQL.GetSqlParameter("@EndDate", SqlDbType.DateTime, EndDate.Value.Date))
        p.Add(BzSQL.GetSqlParameter("@DelayTime", SqlDbType.Int, CInt(DelayTime.Value)))
        p.Add(BzSQL.GetSqlParameter("@Note", SqlDbType.NVarChar, 1000, Note.Text))
        p.Add(BzSQL.GetSqlParameter("@RelatedID", SqlDbType.Int, RelatedID))
        p.Add(BzSQL.GetSqlParameter("@TaskID", SqlDbType.Int, TaskID))
        Try
            ' On failure the message is shown and the form stays open with the entries; only a
            ' successful save closes it.
            BzSQL.ExecBySQL(sql, p)
        Catch ex As Exception
            ShowErr(ex.Message)
            Exit Sub
        End Try
        ShowMsg("保存成功！")
        Me.Close()
    End Sub

    Private Sub Submit_Click(sender As Object, e As EventArgs) Handles Submit.Click
        Insert()
    End Sub

    Private Sub Cancle_Click(sender As Object, e As EventArgs) Handles Cancle.Click
        Me.Close()
    End Sub
End Class
