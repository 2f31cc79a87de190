' Issue 11: tasks, their steps, pre-tasks, assessment and progress with attachments, through the screens as the program joins them.

Public Class TaskTests
    ''' <summary>
    ''' Runs before every test, because each test gets a fresh instance and several tests below
    ''' point the connection string or the upload address elsewhere; Init puts them back before the
    ''' next test starts.
    ''' </summary>
    Public Sub New()
        TestDb.Init()
    End Sub

    <Fact>
    Public Sub StepSavedThroughTaskSet1_IsListedByTaskSet3OfItsParent_EditedAndDeleted()
        ' A random suffix keeps the name unique across runs against the same database, so the
        ' count of rows with this name is 1 only if editing updated the step instead of inserting
        ' a second one.
        Dim name = "步骤" & Guid.NewGuid.ToString("N").Substring(0, 8)
        ' TaskID 4 is the parent whose steps TaskSet3 lists; the new step must be stored with
        ' RelatedID 4.
        Dim s3 As New frmTaskSet3 With {.TaskID = 4}
        s3.Show()
        ' Submit is posted with BeginInvoke so it runs inside the dialog's modal loop; the success
        ' box it raises is then caught by the same timer.
        Dim shown = TestDialogs.Answer(Sub() s3.NewTask.PerformClick(),
            onDialog:=Sub(d)
                          Dim f = DirectCast(d, frmTaskSet1)
                          f.TaskCode.Text = "T002-1"
                          f.TaskName.Text = name
                          f.TaskType.SelectedValue = 2
                          f.EndDate.Value = #2027-02-10#
                          f.DelayTime.Value = 3
                          f.BeginInvoke(Sub() f.Submit.PerformClick())
                      End Sub)
        Assert.Equal({"保存成功！"}, shown)
        Dim r = RowOf(s3.Dgv, "TaskName", name)
        Assert.Equal("销售任务", r.Cells("TaskTypeName").Value)
        Assert.Equal(#2027-02-10#, r.Cells("EndDate").Value)
        Assert.Equal(3, CInt(r.Cells("DelayTime").Value))
        Assert.Equal(DBNull.Value, r.Cells("BeginDate").Value)   ' not started
        Dim id = CLng(r.Cells("TaskID").Value)
        Assert.Equal(4L, CLng(BzSQL.GetDataScalar("Select RelatedID from Task_Form where TaskID=" & id)))

        Dim loaded As String = ""
        ' Any cell of the row makes it current; the Note cell checks that 编辑 reads the row, not
        ' the column.
        s3.Dgv.CurrentCell = r.Cells("Note")   ' the user clicked the row's note
        TestDialogs.Answer(Sub() s3.EditTask.PerformClick(),
            onDialog:=Sub(d)
                          Dim f = DirectCast(d, frmTaskSet1)
                          loaded = f.TaskName.Text & "|" & f.TaskType.Text & "|" & f.DelayTime.Value
                          f.Note.Text = "改期"
                          f.BeginInvoke(Sub() f.Submit.PerformClick())
                      End Sub)
        Assert.Equal(name & "|销售任务|3", loaded)
        Assert.Equal("改期", RowOf(s3.Dgv, "TaskID", id).Cells("Note").Value)
        Assert.Equal(1, CInt(BzSQL.GetDataScalar("Select count(*) from Task_Form where TaskName='" & name & "'")))

        ' Called only to make the row current, since 删除 acts on the current row.
        RowOf(s3.Dgv, "TaskID", id)
        ' Yes answers the confirmation box, and the success box that follows gets the same reply.
        shown = TestDialogs.Answer(Sub() s3.DeleteTask.PerformClick(), DialogResult.Yes)
        Assert.Equal({"确认要删除步骤【" & name & "】吗？", "删除成功！"}, shown)
        Assert.Null(RowOf(s3.Dgv, "TaskID", id))
        s3.Close()
        ' A fresh form reads the steps from the database again, so this proves the delete was
        ' stored and not only removed from the grid.
        s3 = New frmTaskSet3 With {.TaskID = 4}
        s3.Show()
        Assert.Null(RowOf(s3.Dgv, "TaskID", id))
        s3.Close()
    End Sub

    <Fact>
    Public Sub StepsEntryOfTheMainWindow_OpensTaskSet3OnThePickedTask()
        Dim main As New IxdaFen.MainForm
        main.Show()
        ' The entry is looked up by its text in the drop-down of the first top-level menu.
        Dim entry = CType(main.MainMenuStrip.Items(0), ToolStripMenuItem).DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = "任务步骤")
        Dialog(Sub() entry.PerformClick(), Sub(d)
                                               Dim pop = DirectCast(d, popType)
                                               ' Sorted by a header click, 确定 returns the row the grid shows.
                                               pop.Dgv.Sort(pop.Dgv.Columns("TaskCode"), ComponentModel.ListSortDirection.Descending)
                                               ' After the descending sort, RowOf makes the T001
                                               ' row current, so 确定 must return the row at its
                                               ' sorted position.
                                               RowOf(pop.Dgv, "TaskCode", "T001")
                                               pop.btnSubmit.PerformClick()
                                           End Sub)
        Dim s3 = DirectCast(Assert.Single(main.MdiChildren), frmTaskSet3)
        ' Task 1 has two steps, and they are listed in this order.
        Assert.Equal(1L, s3.TaskID)
        Assert.Equal({"药品区盘点", "器械区盘点"}, Column(s3.Dgv, "TaskName"))
        main.Close()
    End Sub

    <Fact>
    Public Sub PreTaskPickedInTaskSet2_IsSavedAndListed()
        Dim s2 As New frmTaskSet2 With {.TaskID = 2, .RelatedID = 1}
        s2.Show()
        Dim g = s2.Dgv
        ' The grid's last row is the new row, where a pre-task is typed.
        g.CurrentCell = g.Rows(g.Rows.Count - 1).Cells("TaskName")   ' the new row
        g.BeginEdit(True)
        g.EditingControl.Text = "春季"
        Dim offered As Integer
        ' Enter reaches the grid through ProcessDialogKey. The grid then offers the tasks whose
        ' names match the typed text.
        TestDialogs.Answer(Sub() Raise(g, "ProcessDialogKey", Keys.Enter),
            onDialog:=Sub(d)
                          Dim p = DirectCast(d, popType)
                          offered = p.dt.Rows.Count
                          p.btnSubmit.PerformClick()
                      End Sub)
        Assert.Equal(1, offered)   ' only 春季采购计划 matches
        ' The picked task's ID lands in RTaskID; Note is filled next so the saved row can be found
        ' after reopening.
        Assert.Equal(4, CInt(g.CurrentRow.Cells("RTaskID").Value))
        g.CurrentRow.Cells("Note").Value = "先做采购计划"
        g.EndEdit()
        Assert.Equal({"保存成功！"}, TestDialogs.Answer(Sub() s2.Submit.PerformClick()))
        s2.Close()

        s2 = New frmTaskSet2 With {.TaskID = 2, .RelatedID = 1}
        s2.Show()
        Dim r = RowOf(s2.Dgv, "Note", "先做采购计划")
        Assert.Equal("春季采购计划", r.Cells("TaskName").Value)
        Assert.Equal(4, CInt(r.Cells("RTaskID").Value))
        ' The end date is not typed here; it comes from the picked task.
        Assert.Equal(#2027-02-28#, r.Cells("EndDate").Value)
        s2.Close()
    End Sub

    <Fact>
    Public Sub PointsSavedThroughTaskAssessSet2_AreListedWhenItReopens()
        Dim a As New frmTaskAssessSet2 With {.TaskID = 3}
        a.Show()
        a.UserName.Text = "wang"
        Dim offered As String = ""
        ' Enter in UserName opens a pick list filtered by the typed text. The handler records each
        ' offered user with their store, then confirms the first.
        TestDialogs.Answer(Sub() Raise(a.UserName, "OnKeyDown", New KeyEventArgs(Keys.Enter)),
            onDialog:=Sub(d)
                          Dim p = DirectCast(d, popType)
                          For Each x As DataRow In p.dt.Rows
                              offered &= x("UserName") & "/" & x("StoreName") & ";"
                          Next
                          p.btnSubmit.PerformClick()
                      End Sub)
        Assert.Equal("王五/东城分店;", offered)
        Dim r = RowOf(a.Dgv, "UserName", "王五")
        r.Cells("Integral").Value = 15
        r.Cells("Note").Value = "配合盘点"
        Assert.Equal({"保存成功！"}, TestDialogs.Answer(Sub() a.Submit.PerformClick()))

        a = New frmTaskAssessSet2 With {.TaskID = 3}
        a.Show()
        r = RowOf(a.Dgv, "UserName", "王五")
        Assert.Equal(15, CInt(r.Cells("Integral").Value))
        Assert.Equal("配合盘点", r.Cells("Note").Value)
        ' Saving again changes the saved row instead of adding one.
        r.Cells("Integral").Value = 20
        TestDialogs.Answer(Sub() a.Submit.PerformClick())
        ' Reading the table directly shows one row for this task and user, now holding 20.
        Dim dt = BzSQL.GetDataTable("Select Integral from Task_Integral where TaskID=3 and UserID=4")
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal(20, CInt(dt.Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub ProgressWithAttachment_IsListedWithItsDownload_AndCompletingFinishesTheTask()
        ' A unique temp name, plus a GUID in the contents, means the downloaded bytes can only
        ' match this upload.
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "盘点表" & Guid.NewGuid.ToString("N").Substring(0, 6) & ".txt")
        Dim bytes = Text.Encoding.UTF8.GetBytes("药品区 120 项" & vbCrLf & Guid.NewGuid.ToString)
        IO.File.WriteAllBytes(file, bytes)
        Dim p As New frmTaskProgressDetail With {.TaskID = 2}
        p.Show()
        Dim shown = TestDialogs.Answer(Sub() p.NewTask.PerformClick(),
            onDialog:=Sub(d)
                          Dim s = DirectCast(d, frmTaskProgressDetailSet)
                          s.Note.Text = "器械区附件"
                          s.Progress.Value = 30
                          s.FileLink.Text = file   ' as AddFile sets it after its file dialog
                          s.BeginInvoke(Sub() s.Submit.PerformClick())
                      End Sub)
        Assert.Equal({"保存成功！"}, shown)
        Dim r = RowOf(p.Dgv, "Note", "器械区附件")
        Dim url = CStr(r.Cells("FileName").Value)
        ' The stored FileName is a full download URL: the download base address followed by the
        ' saved file's name.
        Assert.StartsWith(Module1.DlWebServerURL, url)
        Assert.EndsWith(".txt", url)
        ' The download must return the exact bytes written above.
        Assert.Equal(bytes, New Net.WebClient().DownloadData(url))

        ' 编辑 opens the record with its own progress, and saving keeps it.
        Dim opened As Decimal
        RowOf(p.Dgv, "Note", "器械区附件")
        TestDialogs.Answer(Sub() p.EditTask.PerformClick(),
            onDialog:=Sub(d)
                          Dim s = DirectCast(d, frmTaskProgressDetailSet)
                          opened = s.Progress.Value
                          s.BeginInvoke(Sub() s.Submit.PerformClick())
                      End Sub)
        Assert.Equal(30D, opened)
        Assert.Equal(30, CInt(RowOf(p.Dgv, "Note", "器械区附件").Cells("Progress").Value))

        Dim progress As Decimal
        shown = TestDialogs.Answer(Sub() p.NewTask.PerformClick(),
            onDialog:=Sub(d)
                          Dim s = DirectCast(d, frmTaskProgressDetailSet)
                          s.Note.Text = "全部完成"
                          ' Progress is read after 完成 is ticked, because ticking it sets the value
                          ' the form shows: 100 − 40 − 30 = 30.
                          s.CompleteTask.Checked = True
                          progress = s.Progress.Value
                          s.BeginInvoke(Sub() s.Submit.PerformClick())
                      End Sub)
        Assert.Equal({"保存成功！"}, shown)
        Assert.Equal(30D, progress)   ' what the seed's 40 and the 30 above leave
        ' A record saved with no file has an empty FileName, not a URL.
        Assert.Equal("", RowOf(p.Dgv, "Note", "全部完成").Cells("FileName").Value)
        ' Completing sets the task's Status to 9. After that, deleting any of its progress records
        ' is refused.
        Assert.Equal(9, CInt(BzSQL.GetDataScalar("Select Status from Task_Form where TaskID=2")))
        RowOf(p.Dgv, "Note", "全部完成")
        Assert.Equal({"该任务已经完结无法修改！"}, TestDialogs.Answer(Sub() p.DeleteTask.PerformClick()))
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub TaskAssessSet2_AScoreLeftByAClickElsewhere_IsKeptAndItsNoteIsNext()
        ' Host is a shown MDI container, so the child form is visible and handles real mouse
        ' input.
        Dim a As New frmTaskAssessSet2 With {.TaskID = 1, .MdiParent = Host}
        a.Show()
        MouseCell(a.Dgv, 0, "Integral")
        a.Dgv.BeginEdit(True)
        a.Dgv.EditingControl.Text = "12"
        MouseCell(a.Dgv, 0, "UserName")   ' the click ends the edit: the note is next, once the click is done
        ' DoEvents runs the messages the click posted, including the move to the Note cell.
        Application.DoEvents()
        Assert.Equal(12, CInt(a.Dgv.Rows(0).Cells("Integral").Value))
        Assert.Equal("Note", a.Dgv.CurrentCell.OwningColumn.Name)
        a.Close()
    End Sub

    <Fact>
    Public Sub TaskSet2_SavingWhileTheDatabaseCannotBeReached_ShowsItsError()
        Dim s2 As New frmTaskSet2 With {.TaskID = 3}
        s2.Show()
        ' Points at an address where no database answers, with a 3-second connect timeout so the
        ' failure comes quickly; the Finally restores the connection.
        WeltaTro.BzSQL.connectionString = "Data Source=127.0.0.1,1;Initial Catalog=BzMain;User ID=sa;Password=sa;Connect Timeout=3"
        Dim shown As List(Of String)
        Try
            shown = TestDialogs.Answer(Sub() s2.Submit.PerformClick())
        Finally
            TestDb.Init()
        End Try
        ' Single also checks that no success box follows the error.
        Assert.NotEqual("保存成功！", Assert.Single(shown))   ' the connection's own error
        s2.Close()
    End Sub

    ''' <summary>新增 on p's list: the note, then the progress or, for 0, 完成 ticked; submitted when asked, else closed.
    ''' Returns the messages; the progress the form showed is added to shownProgress.</summary>
    Private Shared Function NewProgress(p As frmTaskProgressDetail, note As String, progress As Integer, submit As Boolean,
                                        shownProgress As List(Of Decimal), Optional file As String = "") As List(Of String)
        ' The handler runs through Dialog, from the dialog's own message loop. A validation
        ' message from Submit is therefore answered instead of blocking.
        Return Dialog(Sub() p.NewTask.PerformClick(), Sub(d)
                                                          Dim s = DirectCast(d, frmTaskProgressDetailSet)
                                                          s.Note.Text = note
                                                          s.FileLink.Text = file
                                                          ' Progress 0 means tick 完成 and leave the value to
                                                          ' the form.
                                                          If progress > 0 Then s.Progress.Value = progress Else s.CompleteTask.Checked = True
                                                          shownProgress.Add(s.Progress.Value)
                                                          If submit Then s.Submit.PerformClick()
                                                          ' If Submit did not close the form, because
                                                          ' validation failed or submit was False, it is
                                                          ' closed here so Answer returns.
                                                          If s.Visible Then s.Close()
                                                      End Sub)
    End Function

    <Fact>
    Public Sub CompletingWhenTheOthersMake100OrMore_IsSavedWithNoProgressOfItsOwn()
        Dim p As New frmTaskProgressDetail With {.TaskID = 3}
        p.Show()
        Dim shown As New List(Of Decimal), valid As String = Nothing
        ' Two saved records of 60 and 40 make the others' total 100 before completing.
        NewProgress(p, "货架一", 60, True, shown) : NewProgress(p, "货架二", 40, True, shown)
        Dialog(Sub() p.NewTask.PerformClick(), Sub(d)   ' the others make 100
                                                   Dim s = DirectCast(d, frmTaskProgressDetailSet)
                                                   s.Note.Text = "完成"
                                                   s.CompleteTask.Checked = True
                                                   shown.Add(s.Progress.Value)
                                                   ' SubmitValidate returns an empty string when the
                                                   ' input passes. The form is then closed without
                                                   ' saving, so this completion leaves no record.
                                                   valid = s.SubmitValidate()
                                                   s.Close()
                                               End Sub)
        Assert.Equal("", valid)
        NewProgress(p, "补盘", 10, True, shown)
        ' After the 10, the others total 110; completing must still save.
        Assert.Equal({"保存成功！"}, NewProgress(p, "完成", 0, True, shown))   ' the others make 110
        ' When 完成 is ticked, the form shows 0 whenever the others reach 100 or more, whether they
        ' total 100 or 110.
        Assert.Equal({60D, 40D, 0D, 10D, 0D}, shown)
        Assert.Equal(9, CInt(BzSQL.GetDataScalar("Select Status from Task_Form where TaskID=3")))
        p.Close()
    End Sub

    <Fact>
    Public Sub ProgressWhoseAttachmentCannotBeUploaded_IsNotSaved()
        ' GetTempFileName creates an empty file, so there is an attachment to upload.
        Dim file = IO.Path.GetTempFileName()
        Dim p As New frmTaskProgressDetail With {.TaskID = 1}
        p.Show()
        Module1.UpWebServerURL = "http://127.0.0.1:1/upload"   ' the file server cannot be reached
        Dim shown = NewProgress(p, "附件未传", 20, True, New List(Of Decimal), file)
        ' Restores the upload address before asserting, so a failed assertion cannot leave it
        ' broken for the next test.
        TestDb.Init()
        Assert.NotEqual("保存成功！", Assert.Single(shown))   ' the upload's error only
        ' The progress record is not listed, so the failed upload stopped the save.
        Assert.Null(RowOf(p.Dgv, "Note", "附件未传"))
        IO.File.Delete(file)
        p.Close()
    End Sub
End Class
