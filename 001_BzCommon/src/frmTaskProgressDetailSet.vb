' A dialog that adds or edits one progress entry of a task. Submit runs Insert, which checks the
' input with SubmitValidate, uploads any attached local file through UploadFile, and then calls
' the Task_Detail_Set procedure inside a transaction on the shared conn. Ticking CompleteTask
' fills Progress with whatever the task's other entries leave short of 100 and locks the box. The
' caller sets TaskID and DetailID before the form loads, with DetailID zero meaning a new entry.
Imports System.Data.SqlClient
Public Class frmTaskProgressDetailSet
    Public TaskID As Long
    Public DetailID As Long = 0
    Private Sub Submit_Click(sender As Object, e As EventArgs) Handles Submit.Click
        Insert()
    End Sub
    ''' <summary>
    ''' Each failed check appends its message, so an empty result means the input passed.
    ''' </summary>
    Public Function SubmitValidate() As String
        Dim strErr As String = ""
        If Me.Note.Text = "" Then
            strErr = strErr & "请输入进度内容！"
        End If
        ' A zero progress is allowed only when completing, because the remainder CompleteTask
        ' computes can itself be zero.
        If Me.Progress.Value = 0 AndAlso Not CompleteTask.Checked Then
            strErr = strErr & "完成进度为1-100之间的数字！"
        End If
        Return strErr
    End Function
    Public Sub Insert()
        Dim strError As String = SubmitValidate()
        If strError <> "" Then
            ShowMsg(strError)
            Exit Sub
        End If
        ' Upload runs before the transaction because it rewrites FileLink.Text to the download
        ' address, which is what @FileName sends below; a failed upload stops the save.
        If Not UploadFile() Then Exit Sub
        Dim cmd As New SqlCommand
        Dim trans As SqlTransaction = Nothing
        Try
            conn.Open()
            ' 打开事务
            trans = conn.BeginTransaction()
            ' 分配事务到命令对象 
            cmd.Transaction = trans
            ' 分配连接到命令对象
            cmd.Connection = conn
            With cmd
                .CommandType = CommandType.StoredProcedure
                .CommandText = "Task_Detail_Set"
                .Parameters.Add("@DetailID", SqlDbType.Int).Value = DetailID
                .Parameters.Add("@TaskID", SqlDbType.Int).Value = TaskID
                .Parameters.Add("@Note", SqlDbType.NVarChar, 4000).Value = Note.Text
                .Parameters.Add("@Progress", SqlDbType.Int).Value = Progress.Value
                .Parameters.Add("@UserID", SqlDbType.Int).Value = UserID
                .Parameters.Add("@FileName", SqlDbType.NVarChar, 255).Value = FileLink.Text
                ' The checkbox is sent to the procedure as a TinyInt of 1 or 0.
                If CompleteTask.Checked = True Then
                    .Parameters.Add("@CompleteTask", SqlDbType.TinyInt).Value = 1
                Else
                    .Parameters.Add("@CompleteTask", SqlDbType.TinyInt).Value = 0
                End If
                ' The procedure reports failure as text in this output parameter instead of
                ' raising an error.
                .Parameters.Add("@ret", SqlDbType.NVarChar, 50).Direction = ParameterDirection.Output
                .ExecuteNonQuery()
                ' Turning a non-empty @ret into an exception sends it through the Catch, so the
                ' transaction rolls back, the message is shown and the dialog stays open.
                If .Parameters("@ret").Value <> "" Then
                    Throw New Exception(.Parameters("@ret").Value)
                End If
            End With
            ' 事务提交
            trans.Commit()

        Catch exp As Exception
            ' trans is still Nothing if Open or BeginTransaction threw, so there is nothing to
            ' roll back then.
            If trans IsNot Nothing Then trans.Rollback()
            ShowErr(exp.Message)
            Return
        Finally
            ' Finally runs even after the Return in Catch, so the shared connection is closed and
            ' can be opened again on the next Submit.
            conn.Close()
            cmd.Dispose()
            If trans IsNot Nothing Then trans.Dispose()
        End Try
        ShowMsg("保存成功！")
        Me.Close()
    End Sub

    Private Sub frmTaskProgressDetailSet_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A new entry starts at 1 to pass the non-zero check; an edited one keeps its own.
        If DetailID = 0 Then Me.Progress.Value = 1
        Call Bind()
    End Sub
    Public Sub Bind()
    End Sub

    Private Sub CompleteTask_CheckedChanged(sender As Object, e As EventArgs) Handles CompleteTask.CheckedChanged
        If Me.CompleteTask.Checked Then
            Dim strSql As String
            ' When editing, the entry's own row is left out of the sum so its old progress doesn't
            ' count against itself; rows with Status 99 are never counted.
            If DetailID <> 0 Then
                strSql = "Select sum(Progress) from Task_Detail where Status<>" & 99 & " and  DetailID<>" & DetailID & " and  TaskID=" & TaskID
            Else
                strSql = "Select sum(Progress) from Task_Detail where Status<>" & 99 & " and  TaskID=" & TaskID
            End If
            ' SUM over no matching rows gives NULL, which falls back to 0 here, so the first entry
            ' of a task gets the full 100.
            Dim dblProgress As Double = CNull2(BzSQL.GetDataScalar(strSql), 0)
            ' If the other details sum to 70, Progress becomes 30. The designer leaves the range
            ' at 0–100, so a sum of 100 or more leaves 0, which a completing entry may submit.
            Me.Progress.Value = Math.Max(0, 100 - dblProgress)
            ' Locking the box makes the computed remainder the value that is saved; unticking
            ' unlocks it but keeps that value.
            Me.Progress.ReadOnly = True
        Else
            Me.Progress.ReadOnly = False
        End If
    End Sub

    Private Sub AddFile_Click(sender As Object, e As EventArgs) Handles AddFile.Click
        Dim strPath As String
        strPath = AskOpenFile("选择附件")
        If strPath <> "" Then
            Me.FileLink.Enabled = True
            Me.FileLink.Links.Clear()
            ' The link spans the whole text and carries the local path, which FileLink_LinkClicked
            ' passes to Process.Start.
            Me.FileLink.Links.Add(0, Len(strPath), strPath)
            Me.FileLink.Text = strPath
        End If
    End Sub
    '选择文件路径
    Public Function AskOpenFile(Title As String) As String
        Dim dlg As New OpenFileDialog()
        dlg.Title = Title
        If (dlg.ShowDialog = DialogResult.OK) Then
            AskOpenFile = dlg.FileName
        Else
            AskOpenFile = ""
        End If
    End Function
    Private Sub FileLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles FileLink.LinkClicked
        Me.FileLink.Links(Me.FileLink.Links.IndexOf(e.Link)).Visited = True
        ' 打开超过链接关联的文件或网页。
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
    End Sub
    '上传附件
    Public Function UploadFile() As Boolean
        Dim up As New BzUpLoadFile
        Try
            Dim filePath As String
            filePath = CNull(Me.FileLink.Text, "")
            ' A value starting with "http" is already a download address, for example after an
            ' earlier save failed once the upload had finished, so it is not uploaded again.
            If filePath <> "" AndAlso Strings.Left(filePath, 4) <> "http" Then
                Dim filename As String = My.Computer.FileSystem.GetName(filePath)
                Dim extension As String = CreateObject("Scripting.FileSystemObject").GetExtensionName(filename)
                ' The stored name is a 14-digit timestamp plus GenerateRandom(8), followed by the
                ' original extension, so report.pdf keeps ".pdf".
                filename = Format(Now, "yyyyMMddHHmmss") & GenerateRandom(8) & "." & extension
                up.UpFile(filePath, filename)
                ' The new name replaces the file name in the local path, and GetDownAddress turns
                ' that path into the address that goes to @FileName.
                filePath = Replace(filePath, My.Computer.FileSystem.GetName(filePath), filename)
                filePath = up.GetDownAddress(filePath)
                Me.FileLink.Text = filePath
            End If
        Catch exp As Exception
            ' An upload error returns False, so Insert stops before the database is touched.
            ShowErr(exp.Message)
            Return False
        End Try
        Return True
    End Function


End Class
