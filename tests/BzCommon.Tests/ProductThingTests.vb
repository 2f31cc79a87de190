' Issue 10: product notes on the main and the local database, through the screens as the program joins them.

Public Class ProductThingTests
    ''' <summary>
    ''' Each test starts from TestDb.Init, so seed note 2 and local note 1 exist for the searches
    ''' below.
    ''' </summary>
    Public Sub New()
        TestDb.Init()
    End Sub

    ''' <summary>Picks the first client the client picker offers.</summary>
    Friend Shared Sub PickFirst(d As Form)
        ' Late binding through Object sets the picker's Ret to the first row of its dt before it
        ' closes, and the caller reads that row as the chosen client.
        Dim o As Object = d
        o.Ret = o.dt.Rows(0)
        d.Close()
    End Sub

    Private Shared Function Unique(s As String) As String
        ' Eight hex characters of a new GUID make each note's text unique, so RowOf can only find
        ' the note this test saved.
        Return s & Guid.NewGuid.ToString("N").Substring(0, 8)
    End Function

    ' Fills a note form (frmThingInsert or frmThingInsertLocal): product 1002 by code, supplier 1002 when asked, cycle 每周.
    Private Shared Function FillNote(pName As TextBox, clientName As TextBox, warn As ComboBox, isWarn As CheckBox, things As TextBox, text As String, withClient As Boolean) As List(Of String)
        pName.Text = "1002"
        ' Raising OnKeyDown with Enter after typing the code runs the form's lookup, which
        ' replaces the code with the product name.
        Raise(pName, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Dim shown As New List(Of String)
        If withClient Then
            clientName.Text = "1002"
            ' The client lookup opens a picker that PickFirst answers; any messages shown are
            ' returned to the caller.
            shown = TestDialogs.Answer(Sub() Raise(clientName, "OnKeyDown", New KeyEventArgs(Keys.Enter)), onDialog:=AddressOf PickFirst)
        End If
        ' Index 2 is the cycle that is read back as WarnCycle 2 and shown as 每周.
        warn.SelectedIndex = 2
        isWarn.Checked = True
        things.Text = text
        Return shown
    End Function

    <Fact>
    Public Sub NoteSavedThroughThingInsert_IsListedBySearch_AndSetInvalidByTheMenu()
        Dim text = Unique("核对布洛芬返利")
        Dim f As New frmThingInsert
        f.Show()
        FillNote(f.PName, f.ClientName, f.WarnCycle, f.IsWarn, f.Things, text, True)
        Assert.Equal("布洛芬缓释胶囊", f.PName.Text)
        Assert.Equal("李四", f.ExecutorName.Text)   ' the supplier's stock user
        Assert.Equal({"保存成功！"}, TestDialogs.Answer(Sub() f.SubMit.PerformClick()))

        Dim l As New frmProductThing
        l.Show()
        l.PName.Text = "布洛芬"
        l.BTSearch.PerformClick()
        ' RowOf finds the row whose column holds the given text, or returns Nothing; the product
        ' and executor filters each must hide the new note.
        Dim r = RowOf(l.Dgv, "Things", text)
        Assert.NotNull(r)
        Assert.Equal("1002", r.Cells("PCode").Value)
        Assert.Equal(2, CInt(r.Cells("WarnCycle").Value))
        Assert.Equal("国药控股股份有限公司", r.Cells("ClientName").Value)
        l.ExecutorName.Text = "张三"
        l.BTSearch.PerformClick()
        Assert.Null(RowOf(l.Dgv, "Things", text))
        l.ExecutorName.Text = ""
        l.PName.Text = "阿莫西林"
        l.BTSearch.PerformClick()
        Assert.Null(RowOf(l.Dgv, "Things", text))

        ' 修改 opens the note; saving it changes the note in place.
        l.PName.Text = "1002"
        l.BTSearch.PerformClick()
        Dim count = l.Dgv.Rows.Count, opened As String = ""
        text &= "改"
        ' The text gets 改 appended before the click, so TrimEnd recovers the saved text to find
        ' the row; BeginInvoke delays SubMit until onDialog returns, letting Answer catch its
        ' message.
        TestDialogs.Answer(Sub() MouseCell(l.Dgv, RowOf(l.Dgv, "Things", text.TrimEnd("改"c)).Index, "btn"),
            onDialog:=Sub(d)
                          Dim e = DirectCast(d, frmThingInsert)
                          opened = e.PCode.Text & "|" & e.ClientName.Text & "|" & e.WarnCycle.Text
                          e.Things.Text = text
                          e.BeginInvoke(Sub() e.SubMit.PerformClick())
                      End Sub)
        Assert.Equal("1002|国药控股股份有限公司|每周", opened)
        ' An unchanged row count, together with the edited text being found, shows the note was
        ' changed rather than added.
        Assert.Equal(count, l.Dgv.Rows.Count)
        Assert.NotNull(RowOf(l.Dgv, "Things", text))

        l.PName.Text = ""
        l.BTSearch.PerformClick()
        r = RowOf(l.Dgv, "Things", text)
        Dim id = r.Cells("ID").Value
        Assert.Equal({"保存成功！"}, TestDialogs.Answer(Sub() l.设置失效ToolStripMenuItem.PerformClick()))
        Dim row = BzSQL.GetDataTable("Select Status,UpdateID,UpdateDate from Product_Thing where ID=" & id).Rows(0)
        ' The menu item stores the note with Status 99 and today's UpdateDate, and from then on
        ' the default search omits it.
        Assert.Equal(99, CInt(row("Status")))
        Assert.Equal(Today, row("UpdateDate"))   ' the culture-formatted date literal
        l.BTSearch.PerformClick()
        Assert.Null(RowOf(l.Dgv, "Things", text))
        ' Ticking Status brings notes with that status back into the search results.
        l.Status.Checked = True
        l.BTSearch.PerformClick()
        Assert.NotNull(RowOf(l.Dgv, "Things", text))
        l.Close()
    End Sub

    <Fact>
    Public Sub ExecutionRecordAdded_IsListed_AndBecomesTheNotesLastExecution()
        Dim l As New frmProductThing
        l.Show()
        Dim r = RowOf(l.Dgv, "ID", "2")   ' seed note 2 (板蓝根)
        Dim note = Unique("已收款")
        Dim shown = TestDialogs.Answer(Sub() l.添加信息ToolStripMenuItem.PerformClick(),
            onDialog:=Sub(d)
                          Dim a = DirectCast(d, frmProductThing_Detail_Add)
                          a.ExecutType.SelectedValue = 3
                          a.TaxTotal.Value = 88.5D
                          a.TaxNumber.Text = "FP88"
                          a.PayMode.Text = "现金"
                          a.Note.Text = note
                          a.BeginInvoke(Sub() a.Submit.PerformClick())   ' after the handler, so its message box is answered
                      End Sub)
        Assert.Equal({"保存成功！"}, shown)
        l.BTSearch.PerformClick()
        r = RowOf(l.Dgv, "ID", "2")
        ' After a refresh, the note's Last* columns follow the record just added: its amount, its
        ' user and today's date.
        Assert.Equal(88.5D, CDec(r.Cells("LastTaxTotal").Value))
        Assert.Equal("管理员", r.Cells("LastExecutName").Value)
        Assert.Equal(Today, r.Cells("LastExecutDate").Value)

        Dim listed As String() = Nothing, detailID As Long   ' read while the list is open: it is disposed when closed
        ' Clicking the LastTaxTotal cell opens the note's record list, whose grid must be read
        ' before it is closed.
        TestDialogs.Answer(Sub() ClickCell(l.Dgv, r.Index, "LastTaxTotal"),
            onDialog:=Sub(d)
                          Dim row = RowOf(DirectCast(d, frmProductThing_Detail_List).Dgv, "Note", note)
                          listed = {CStr(row.Cells("ExecutType").Value), CStr(row.Cells("TaxNumber").Value), CStr(row.Cells("UserName").Value)}
                          detailID = CLng(row.Cells("DetailID").Value)
                          d.Close()
                      End Sub)
        Assert.Equal({"收款", "FP88", "管理员"}, listed)

        ' Editing the record changes it in place and the note follows it.
        Dim count = BzSQL.GetDataScalar("Select count(*) from Product_Thing_Detail where FID=2")
        ' Built with ID and DetailID, the form loads the existing record, as its TaxNumber shows,
        ' and submitting it updates that record.
        Dim ed As New frmProductThing_Detail_Add With {.ID = 2, .DetailID = detailID}
        ed.Show()
        Assert.Equal("FP88", ed.TaxNumber.Text)
        ed.TaxTotal.Value = 90D
        TestDialogs.Answer(Sub() ed.Submit.PerformClick())
        ' The record count for note 2 stays the same, the type stays 3, and the note's
        ' LastTaxTotal follows the new 90.
        Assert.Equal(count, BzSQL.GetDataScalar("Select count(*) from Product_Thing_Detail where FID=2"))
        Assert.Equal(3, CInt(Scalar("Select ExecutType from Product_Thing_Detail where DetailID=" & detailID)))   ' its type kept
        Assert.Equal(90D, CDec(BzSQL.GetDataScalar("Select LastTaxTotal from Product_Thing where ID=2")))
        l.Close()
    End Sub

    <Fact>
    Public Sub LocalNotes_LandInTheLocalDatabase_AndShowTheMainDatabasesNames()
        ' 新增 on each list opens the note form of its own database; these notes have no client.
        Dim text0 = Unique("主库新增")
        Dim m As New frmProductThing
        m.Show()
        Dim shown = TestDialogs.Answer(Sub() m.NewThing.PerformClick(),
            onDialog:=Sub(d)
                          Dim n = TryCast(d, frmThingInsert)
                          If n Is Nothing Then d.Close() : Exit Sub   ' not the main database's form: nothing is saved
                          FillNote(n.PName, n.ClientName, n.WarnCycle, n.IsWarn, n.Things, text0, False)
                          n.BeginInvoke(Sub() n.SubMit.PerformClick())
                      End Sub)
        Assert.Equal({"保存成功！"}, shown)
        Assert.NotNull(RowOf(m.Dgv, "Things", text0))
        m.Close()
        Dim text1 = Unique("本地无供应商")
        Dim l As New frmProductThingLocal
        l.Show()
        shown = TestDialogs.Answer(Sub() l.NewThing.PerformClick(),
            onDialog:=Sub(d)
                          Dim n = DirectCast(d, frmThingInsertLocal)
                          FillNote(n.PName, n.ClientName, n.WarnCycle, n.IsWarn, n.Things, text1, False)
                          n.BeginInvoke(Sub() n.SubMit.PerformClick())
                      End Sub)
        Assert.Equal({"保存成功！"}, shown)
        Dim text2 = Unique("本地国药")
        Dim f As New frmThingInsertLocal
        f.Show()
        FillNote(f.PName, f.ClientName, f.WarnCycle, f.IsWarn, f.Things, text2, True)
        TestDialogs.Answer(Sub() f.SubMit.PerformClick())
        ' No main-database note starts with 本地, so the local forms write only to the local
        ' database.
        Assert.Equal(0, CInt(BzSQL.GetDataScalar("Select count(*) from Product_Thing where Things like '本地%'")))
        Dim id2 = CLng(BzLocal.GetDataTable("Select ID from Product_Thing where Things='" & text2 & "'").Rows(0)(0))

        Dim a As New frmProductThing_Detail_AddLocal With {.ID = id2}
        a.Show()
        a.ExecutType.SelectedValue = 2
        a.TaxTotal.Value = 12D
        a.Note.Text = "上门"
        Assert.Equal({"保存成功！"}, TestDialogs.Answer(Sub() a.Submit.PerformClick()))

        l.BTSearch.PerformClick()
        ' The local list shows the product name for a note that has no client, as well as for one
        ' that has.
        Assert.Equal("布洛芬缓释胶囊", RowOf(l.Dgv, "Things", text1).Cells("PName").Value)
        Dim r = RowOf(l.Dgv, "Things", text2)
        Assert.Equal("1002", r.Cells("PCode").Value)
        Assert.Equal("管理员", r.Cells("LastExecutName").Value)
        Assert.Equal(12D, CDec(r.Cells("LastTaxTotal").Value))

        Dim e As New frmThingInsertLocal With {.ID = id2}
        e.Show()
        Assert.Equal("国药控股股份有限公司", e.ClientName.Text)
        Assert.Equal(2, e.WarnCycle.SelectedIndex)

        Dim dl As New frmProductThing_Detail_ListLocal With {.ID = id2}
        dl.Show()
        Dim d0 = RowOf(dl.Dgv, "Note", "上门")
        Assert.Equal("上门拜访", d0.Cells("ExecutTypeName").Value)
        Assert.Equal("管理员", d0.Cells("UserName").Value)

        l.Dgv.CurrentCell = RowOf(l.Dgv, "Things", text2).Cells("LastTaxTotal")
        ' On the local list the menu reports 删除成功 and the row leaves the list, yet the note's row
        ' remains in the local database with today's UpdateDate.
        Assert.Equal({"删除成功！"}, TestDialogs.Answer(Sub() l.设置失效ToolStripMenuItem.PerformClick()))
        Assert.Null(RowOf(l.Dgv, "Things", text2))
        Assert.Equal(Today, BzLocal.GetDataTable("Select UpdateDate from Product_Thing where ID=" & id2).Rows(0)(0))
    End Sub

    <Fact>
    Public Sub LocalList_ShowsOnlyTheNotesOfTheProductsTheProductBoxMatches()
        Dim l As New frmProductThingLocal
        l.Show()
        For Each t In {"1002", "布洛芬", "blf"}   ' code, name and initials of seed local note 1's product
            l.PName.Text = t
            l.BTSearch.PerformClick()
            Assert.NotNull(RowOf(l.Dgv, "ID", "1"))
        Next
        l.PName.Text = "1001"
        l.BTSearch.PerformClick()
        Assert.Null(RowOf(l.Dgv, "ID", "1"))
        ' A code of 1001 leaves only rows whose product code is 1001.
        Assert.All(Column(l.Dgv, "PCode"), Sub(c) Assert.Equal("1001", c))
        l.Close()
    End Sub

    <Fact>
    Public Sub NoteSavedWithoutAReminderCycle_IsStoredWithTheBlankCycle()
        Dim text = Unique("无周期")
        Dim f As New frmThingInsert
        f.Show()
        f.PName.Text = "1002"
        Raise(f.PName, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        f.Things.Text = text
        Assert.Equal({"保存成功！"}, TestDialogs.Answer(Sub() f.SubMit.PerformClick()))
        ' When no cycle is picked, WarnCycle is stored as 0.
        Assert.Equal(0, CInt(Scalar("Select WarnCycle from Product_Thing where Things='" & text & "'")))
        Dim n As New frmThingInsertLocal   ' and its local twin
        n.Show()
        n.PName.Text = "1002"
        Raise(n.PName, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        n.Things.Text = text
        Assert.Equal({"保存成功！"}, TestDialogs.Answer(Sub() n.SubMit.PerformClick()))
        ' The local form stores the same 0.
        Assert.Equal(0, CInt(BzLocal.GetDataTable("Select WarnCycle from Product_Thing where Things='" & text & "'").Rows(0)(0)))
    End Sub
End Class
