' Issue 12: client pickers, settlement types, sale limits and the vending put-on list against the SQL Server stand-in.
Public Class SaleLimitTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so TestDb.Init() runs before every test and its
    ''' data is in place before any form opens.
    ''' </summary>
    Public Sub New()
        TestDb.Init()
    End Sub


    <Fact>
    Public Sub PopClients_ReturnsTheOneMatchingCustomer_AndRefusesAStoppedOne()
        ' Search text 2001 matches a single customer, so PopClients returns that row without
        ' showing a picker.
        Dim r = BzPop.PopClients("2001", BzPop.ClientTypes.Customer, True)
        Assert.Equal("第一人民医院", r("ClientName"))
        ' TestDialogs.Answer runs the call and collects the text of each message box; for the
        ' stopped 2003 the result is Nothing and the only message is the stop notice.
        Dim msgs = TestDialogs.Answer(Sub() r = BzPop.PopClients("2003", BzPop.ClientTypes.Customer, True))
        Assert.Null(r)
        Assert.Equal({"客户已停售。"}, msgs)
    End Sub

    <Fact>
    Public Sub PopClients_Picker_ReturnsTheChosenClient_AndRefusesAStoppedOneWithShowStop()
        Dim r As DataRow = Nothing, listed As List(Of String) = Nothing
        ' Search text 200 matches three customers, so a picker form opens; Dialog runs the first
        ' lambda and drives the opened form with the second.
        Dialog(Sub() r = BzPop.PopClients("200", BzPop.ClientTypes.Customer, True), Sub(f) Ctl(Of Button)(f, "btnSubmit").PerformClick())
        Assert.Equal("2001", r("ClientCode"))   ' 确定 at once returns the highlighted first row
        Dialog(Sub() r = BzPop.PopClients("200", BzPop.ClientTypes.Customer, True), Sub(f)
            ' Raising ProcessDownKey moves the current row from 2001 down to 2002 before the
            ' confirm.
            Raise(Ctl(Of DataGridView)(f, "Dgv"), "ProcessDownKey", Keys.Down)   ' the arrow key moves from the first row
            Ctl(Of Button)(f, "btnSubmit").PerformClick()
        End Sub)
        Assert.Equal("2002", r("ClientCode"))
        Dim msgs = Dialog(Sub() r = BzPop.PopClients("200", BzPop.ClientTypes.Customer, True), Sub(f)
            Dim g = Ctl(Of DataGridView)(f, "Dgv")
            listed = Column(g, "ClientCode")
            ' Confirming the stopped 2003 shows the stop message and leaves the picker open, so
            ' the second confirm on row 1 is what returns 2002.
            g.CurrentCell = g.Rows(2).Cells("ClientCode")  ' 2003, stopped
            Ctl(Of Button)(f, "btnSubmit").PerformClick()
            g.CurrentCell = g.Rows(1).Cells("ClientCode")
            Ctl(Of Button)(f, "btnSubmit").PerformClick()
        End Sub)
        ' The picker lists stopped clients as well; they are refused only when confirmed.
        Assert.Equal({"2001", "2002", "2003"}, listed)
        Assert.Equal({"客户已停售。"}, msgs)
        Assert.Equal("2002", r("ClientCode"))
    End Sub

    ''' <summary>
    ''' Opens the settlement form inside the host window, types the search into ClientName and runs
    ''' Search, returning the form so a test can read its Dgv.
    ''' </summary>
    Private Shared Function SaleInfo(search As String) As frmSaleInformation
        Dim f As New frmSaleInformation With {.MdiParent = Host}
        f.Show()
        Ctl(Of TextBox)(f, "ClientName").Text = search
        Ctl(Of Button)(f, "Search").PerformClick()
        Return f
    End Function

    <Fact>
    Public Sub SettlementType_SetInSaleInformation_IsReturnedByGetSettlementType()
        Dim f = SaleInfo("3001")
        Dim g = Ctl(Of DataGridView)(f, "Dgv")
        Assert.Equal({"3001"}, Column(g, "ClientCode"))
        ' A client with no settlement type displays 未设置.
        Assert.Equal("未设置", g.Rows(0).Cells("SettlementType").FormattedValue)
        g.CurrentCell = g.Rows(0).Cells("SettlementType")   ' 货到付款 picked from the cell's list
        g.BeginEdit(True)
        ' Setting the editing ComboBox's Text and then calling EndEdit commits the choice into the
        ' cell, as a user's pick would.
        CType(g.EditingControl, ComboBox).Text = "货到付款"
        g.EndEdit()
        Assert.Equal({"保存成功！"}, TestDialogs.Answer(Sub() Ctl(Of Button)(f, "Submit").PerformClick()))
        ' After the save, GetSettlementType(7) reads back 3, so 货到付款 is stored as 3 for that id.
        Assert.Equal(3L, CLng(SaleInformation.GetSettlementType(7)))
        ' A second form searched afresh shows the saved type, so it was written to the database
        ' and not only held in the first grid.
        Assert.Equal("货到付款", Ctl(Of DataGridView)(SaleInfo("3001"), "Dgv").Rows(0).Cells("SettlementType").FormattedValue)
    End Sub

    <Fact>
    Public Sub SaleInformation_SetAll_CopiesTheFirstTickedType_ToTheTickedClients()
        Dim f = SaleInfo("200")
        Dim g = Ctl(Of DataGridView)(f, "Dgv")
        Assert.Equal({"2001", "2002", "2003"}, Column(g, "ClientCode"))
        ' With no row ticked there is no template row, so AllSet shows 请先设置一个模板！ and changes
        ' nothing.
        Assert.Equal({"请先设置一个模板！"}, TestDialogs.Answer(Sub() Ctl(Of Button)(f, "AllSet").PerformClick()))
        Ctl(Of CheckBox)(f, "AllCheck").Checked = True
        ' AllCheck ticks every row, and AllSet then copies the type of the first ticked row that
        ' has one to all ticked rows.
        Ctl(Of Button)(f, "AllSet").PerformClick()  ' 2001 (月结) is the first ticked row with a type
        Assert.Equal({"保存成功！"}, TestDialogs.Answer(Sub() Ctl(Of Button)(f, "Submit").PerformClick()))
        ' Ids 4, 5 and 6 all read back 2 after the save, so 月结 is stored as 2.
        Assert.Equal({2L, 2L, 2L}, From id In {4, 5, 6} Select CLng(SaleInformation.GetSettlementType(id)))
        ' 货到付款 picked in the first row's list; the last row's list still opens on its own 月结.
        g.CurrentCell = g.Rows(0).Cells("SettlementType") : g.BeginEdit(True)
        ' SelectedIndex 3 picks the entry by position; the check on row 2 shows that each row's
        ' list opens on that row's own value, not on the pick made in another row.
        CType(g.EditingControl, ComboBox).SelectedIndex = 3 : g.EndEdit()
        g.CurrentCell = g.Rows(2).Cells("SettlementType") : g.BeginEdit(True)
        Assert.Equal("月结", CType(g.EditingControl, ComboBox).Text)
    End Sub

    <Fact>
    Public Sub SaleInformation_AConfirmUntickedAndLeft_StaysUnticked_AndItsRowIsNotSaved()
        Dim f = SaleInfo("1001")
        Dim g = Ctl(Of DataGridView)(f, "Dgv")
        ' Picking a type ticks the row's flg, which marks it for saving.
        g.CurrentCell = g.Rows(0).Cells("SettlementType")   ' 货到付款 picked: the row is ticked for saving
        g.BeginEdit(True)
        CType(g.EditingControl, ComboBox).Text = "货到付款"
        g.EndEdit()
        Assert.Equal(1, CInt(g.Rows(0).Cells("flg").Value))
        ' MouseCell clicks the check box; moving on to ClientName commits the untick, so flg then
        ' reads 0.
        MouseCell(g, 0, "flg")   ' the user unticks it and leaves the cell
        MouseCell(g, 0, "ClientName")
        Assert.Equal(0, CInt(g.Rows(0).Cells("flg").Value))
        Assert.Equal({"保存成功！"}, TestDialogs.Answer(Sub() Ctl(Of Button)(f, "Submit").PerformClick()))
        ' The save still reports success, but the unticked row is skipped and id 1 keeps 0.
        Assert.Equal(0L, CLng(SaleInformation.GetSettlementType(1)))
    End Sub

    ''' <summary>
    ''' Opens the limit form in the given LimitModel and sets StoreType to 0 before any search; the
    ''' tests tell the modes apart by the button texts, 添加限制销售 for 1 and 解除只限销售 for 2.
    ''' </summary>
    Private Shared Function Limits(model As Integer) As frmSalesPCLimit
        Dim f As New frmSalesPCLimit With {.LimitModel = model, .MdiParent = Host}
        f.Show()
        Ctl(Of ComboBox)(f, "StoreType").SelectedValue = 0
        Return f
    End Function

    <Fact>
    Public Sub SalesPCLimit_AProductLinkedToTwoClients_ListsBoth_AndUnlinkingOneLeavesTheOther()
        Dim f = Limits(1)
        Assert.Equal("添加限制销售", Ctl(Of Button)(f, "AddRelation").Text)
        ' The Sales combo is bound to DataRowView items that carry a UserName column; three users
        ' are listed, in this order.
        Assert.Equal({"张三", "李四", "赵六"}, From r As DataRowView In Ctl(Of ComboBox)(f, "Sales").Items Select CStr(r("UserName")))
        Dim p = Ctl(Of DataGridView)(f, "DgvP"), c = Ctl(Of DataGridView)(f, "DgvC")
        Ctl(Of TextBox)(f, "PCode").Text = "1004"
        Ctl(Of Button)(f, "SearchProduct").PerformClick()
        Assert.Equal({"1004"}, Column(p, "PCode"))
        ' Setting flg directly ticks the product; AddRelation links each ticked product to each
        ' ticked client, here 1004 to 2001 and 2002.
        p.Rows(0).Cells("flg").Value = 1
        Ctl(Of TextBox)(f, "ClientCode").Text = "200"
        Ctl(Of Button)(f, "SearchClient").PerformClick()
        Assert.Equal({"2001", "2002", "2003"}, Column(c, "ClientCode"))
        c.Rows(0).Cells("flg").Value = 1
        c.Rows(1).Cells("flg").Value = 1
        Assert.Equal({"保存成功！"}, TestDialogs.Answer(Sub() Ctl(Of Button)(f, "AddRelation").PerformClick()))
        ' Clicking a product's name replaces DgvC's search results with the clients linked to that
        ' product.
        ClickCell(p, 0, "PName")
        Assert.Equal({"2001", "2002"}, Column(c, "ClientCode"))
        ' Row 1 is now 2002; ticking it and running DeleteRelation removes only that link and
        ' leaves 2001.
        c.Rows(1).Cells("flg").Value = 1
        Assert.Equal({"删除成功！"}, TestDialogs.Answer(Sub() Ctl(Of Button)(f, "DeleteRelation").PerformClick()))
        ClickCell(p, 0, "PName")
        Assert.Equal({"2001"}, Column(c, "ClientCode"))
        ' Clicking a client replaces DgvP's rows with the products linked to that client.
        ClickCell(c, 0, "ClientName")  ' the products linked to 2001: seed product 1001 and 1004
        Assert.Equal({"1001", "1004"}, Column(p, "PCode"))
        ' EnterCell types 1003 into the grid's new line; the code is looked up and its product is
        ' appended as a third row.
        EnterCell(p, p.NewRowIndex, "PCode", "1003")  ' a click on the new line after the first row, and a code typed there
        Assert.Equal({"1001", "1004", "1003"}, Column(p, "PCode"))
    End Sub

    <Fact>
    Public Sub SalesPCLimit_ExclusiveMode_KeepsItsOwnLinks_AndTheAreaPickerFiltersClients()
        Dim f = Limits(2)
        Assert.Equal("解除只限销售", Ctl(Of Button)(f, "DeleteRelation").Text)
        ' SeachAll lists only the links of this mode, so the links that mode 1 saves in another
        ' test do not appear.
        Ctl(Of Button)(f, "SeachAll").PerformClick()
        Assert.Equal({"2002"}, Column(Ctl(Of DataGridView)(f, "DgvC"), "ClientCode"))  ' seed: only 1003 x 2002 is exclusive
        Assert.Equal({"1003"}, Column(Ctl(Of DataGridView)(f, "DgvP"), "PCode"))
        Dim area = Ctl(Of TextBox)(f, "Area"), preTicked As List(Of String) = Nothing
        area.Text = "上海"
        ' With 上海 already in the box, the area picker opens with that area ticked; ticking 杭州 and
        ' confirming writes both back, joined by a comma.
        Dialog(Sub() Ctl(Of Button)(f, "btnArea").PerformClick(), Sub(d)
            Dim g = Ctl(Of DataGridView)(d, "Dgv")
            preTicked = (From r As DataGridViewRow In g.Rows Where CInt(r.Cells("flg").Value) = 1 Select CStr(r.Cells("Area").Value)).ToList()
            For Each r As DataGridViewRow In g.Rows
                If CStr(r.Cells("Area").Value) = "杭州" Then r.Cells("flg").Value = 1
            Next
            Ctl(Of Button)(d, "btnSubmit").PerformClick()
        End Sub)
        Assert.Equal({"上海"}, preTicked)
        Assert.Equal("上海,杭州", area.Text)
        ' SearchClient filters on every area in the box, so clients of either area are listed.
        Ctl(Of Button)(f, "SearchClient").PerformClick()
        Assert.Equal({"2001", "2002"}, Column(Ctl(Of DataGridView)(f, "DgvC"), "ClientCode"))
    End Sub

    <Fact>
    Public Sub PopPutOnList_Confirm_ReturnsOnlyTheTickedRows()
        ' retdt is read after ShowDialog returns, so the form object is kept outside the lambda.
        Dim f As New frmPopPutOnList, listed As List(Of String) = Nothing, differing As List(Of String) = Nothing
        Dialog(Sub() f.ShowDialog(), Sub(d)
            Dim g = Ctl(Of DataGridView)(d, "Dgv")
            listed = Column(g, "tname")
            ' With NoEqual ticked, Seach lists only A02; unticking it and searching again restores
            ' all three rows before the tick is made.
            Ctl(Of CheckBox)(d, "NoEqual").Checked = True
            Ctl(Of Button)(d, "Seach").PerformClick()
            differing = Column(g, "tname")
            Ctl(Of CheckBox)(d, "NoEqual").Checked = False
            Ctl(Of Button)(d, "Seach").PerformClick()
            ' Only row 2 (B01) is ticked, so confirm puts just that row into retdt.
            g.Rows(2).Cells("flg").Value = 1
            Ctl(Of Button)(d, "confirm").PerformClick()
        End Sub)
        Assert.Equal({"A01", "A02", "B01"}, listed)
        Assert.Equal({"A02"}, differing)
        Assert.Equal({"板蓝根颗粒"}, From r As DataRow In f.retdt.Rows Select CStr(r("PName")))
        f = New frmPopPutOnList
        Dialog(Sub() f.ShowDialog(), Sub(d)
            ' AllCheck ticks all rows, so confirm returns all three.
            Ctl(Of CheckBox)(d, "AllCheck").Checked = True
            Ctl(Of Button)(d, "confirm").PerformClick()
        End Sub)
        Assert.Equal(3, f.retdt.Rows.Count)   ' 全选 returns every track
    End Sub

    <Fact>
    Public Sub PopTypes_ReturnsTheTickedIDsAndNames()
        Dim dt As New DataTable
        dt.Columns.Add("ID", GetType(Integer))
        dt.Columns.Add("OpName")
        dt.Rows.Add(3, "医院") : dt.Rows.Add(5, "药店") : dt.Rows.Add(7, "诊所")
        ' popTypes shows the rows of the given dt; after confirm, IDs and OPNames join the ticked
        ' rows' values with commas, in grid order.
        Dim f As New popTypes With {.dt = dt, .OpName = "类型"}
        Dialog(Sub() f.ShowDialog(), Sub(d)
            Dim g = Ctl(Of DataGridView)(d, "Dgv")
            MouseCell(g, 0, "flg")
            ' An odd number of clicks leaves row 2 ticked, so rows 0 and 2 are ticked: IDs 3 and
            ' 7.
            MouseCell(g, 2, "flg") : MouseCell(g, 2, "flg") : MouseCell(g, 2, "flg")   ' three clicks on one box
            ' Moving focus off the grid before the click commits the pending check-box edit, as a
            ' real mouse click on the button would.
            Ctl(Of Button)(d, "btnSubmit").Focus()   ' the click on 确定 leaves the grid
            Ctl(Of Button)(d, "btnSubmit").PerformClick()
        End Sub)
        Assert.Equal("3,7", f.IDs)
        Assert.Equal("医院,诊所", f.OPNames)
    End Sub
End Class
