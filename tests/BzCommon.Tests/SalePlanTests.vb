' Issue 7: the sale-plan screens and SalePlan_BLL against the SQL Server stand-in, driven as a user drives them.

Public Class SalePlanTests
    ''' <summary>
    ''' A new instance is built for each test, so TestDb.Init() runs before every test.
    ''' </summary>
    Public Sub New()
        TestDb.Init()
    End Sub

    ''' <summary>Saves a type 1 plan on a product through frmSalePlanInsert: 1st unit at the original price,
    ''' 2nd at a rebate of 8 tenths, 3rd at 8.00. Returns the messages shown and the new plan's FID.</summary>
    Private Shared Function SaveSingle(title As String, pcode5 As String, ByRef msgs As List(Of String)) As Long
        Dim f = NewPlan()
        Ctl(Of TextBox)(f, "PlanTitle").Text = title
        Dim pcode = Ctl(Of TextBox)(f, "PCode")
        pcode.Text = pcode5
        ' Raising OnKeyDown with Enter on PCode runs the product lookup, so the plan has a product
        ' before any price tier is added.
        Raise(pcode, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Ctl(Of CheckBox)(f, "OriginalPrice").Checked = True
        ' Each AddPrice adds the next unit's tier from the current inputs; the detail grid later
        ' reads back the three tiers in order.
        Ctl(Of Button)(f, "AddPrice").PerformClick()
        Ctl(Of NumericUpDown)(f, "SaleRebate").Value = 8
        Ctl(Of Button)(f, "AddPrice").PerformClick()
        Ctl(Of NumericUpDown)(f, "SalePrice").Value = 8
        Ctl(Of Button)(f, "AddPrice").PerformClick()
        msgs = TestDialogs.Answer(Sub() Ctl(Of Button)(f, "SubmitSingle").PerformClick())
        ' Scalar gives NULL when no plan has the title, and CNull2 with 0 is expected to turn that
        ' into 0, which Plan1 treats as not yet saved.
        Return CLng(CNull2(Scalar("SELECT max(FID) FROM SalePlan WHERE PlanTitle='" & title & "'"), 0))
    End Function

    ''' <summary>frmSalePlanInsert as the list's New button opens it, in the main window.</summary>
    Private Shared Function NewPlan() As frmSalePlanInsert
        Dim l As New frmSalePlanList With {.MdiParent = Host}
        l.Show()
        ' The children open before AddNew are recorded, so the one new frmSalePlanInsert is the
        ' form under test; Single fails if AddNew opened none or several.
        Dim open = Host.MdiChildren
        Ctl(Of Button)(l, "AddNew").PerformClick()
        Return Host.MdiChildren.Except(open).OfType(Of frmSalePlanInsert).Single()
    End Function

    ''' <summary>The shared type 1 plan on product 1 (code 100001), saved once.</summary>
    Private Shared Function Plan1() As Long
        ' An active plan (Status 0) with this title is reused, so the tests that share it save it
        ' only once.
        Dim fid = CLng(CNull2(Scalar("SELECT max(FID) FROM SalePlan WHERE PlanTitle='阿莫西林阶梯价' AND Status=0"), 0))
        If fid = 0 Then fid = SaveSingle("阿莫西林阶梯价", "100001", Nothing)
        Return fid
    End Function

    Private Shared Function OpenList(title As String) As frmSalePlanList
        Dim l As New frmSalePlanList With {.MdiParent = Host}
        l.Show()
        Ctl(Of TextBox)(l, "PlanTitle").Text = title
        ' Titles are matched by part, as 保存测试 finds 单品保存测试.
        Ctl(Of Button)(l, "Seach").PerformClick()
        Return l
    End Function

    ''' <summary>A sale table as the selling screen hands it over: rows of {PID, Quantity, Price}.</summary>
    Private Shared Function Sale(ParamArray rows As Double()()) As DataTable
        ' Builds the columns that CheckPlan reads; for example, {1, 3, 25.0} gives PID 1, Quantity
        ' 3, Price 25 and TaxTotal 75.
        Dim dt As New DataTable
        dt.Columns.Add("PID", GetType(Integer))
        For Each c In {"PName", "Model", "FromPlace", "BaseUnit", "RPrice", "Medicare", "Batch", "InvPrice", "TaxInPrice", "ExpiryDate"}
            dt.Columns.Add(c)
        Next
        For Each c In {"Quantity", "Price", "TaxTotal"}
            dt.Columns.Add(c, GetType(Double))
        Next
        For Each r In rows
            Dim dr = dt.NewRow
            dr("PID") = r(0) : dr("Quantity") = r(1) : dr("Price") = r(2) : dr("TaxTotal") = r(1) * r(2)
            dt.Rows.Add(dr)
        Next
        Return dt
    End Function

    Private Shared Function Check(dt As DataTable, button As String, Optional bll As SalePlan_BLL = Nothing) As SalePlan_BLL
        ' Unless a BLL is given, a new one uses price type 1 and warehouse 1; CheckPlan shows a
        ' dialog for a matching plan, and the named button answers it.
        If bll Is Nothing Then bll = New SalePlan_BLL With {.PriceTypeID = 1, .WarehouseID = 1}
        bll.Saledt = dt
        Dialog(Sub() bll.CheckPlan(), Sub(f) Ctl(Of Button)(f, button).PerformClick())
        Return bll
    End Function

    Private Shared Function Rows(dt As DataTable) As String
        Return String.Join(";", From r As DataRow In dt.Rows Select $"{r("PID")}x{r("Quantity")}@{CDbl(r("Price")):0.00}/{CNull3(r("FID"), 0)}")
    End Function

    <Fact>
    Public Sub SinglePlan_SavedThroughInsert_IsListedBySearch_AndShowsItsTiers()
        Dim msgs As List(Of String) = Nothing
        Dim fid = SaveSingle("单品保存测试", "100003", msgs)
        Assert.Equal({"保存成功！"}, msgs)
        ' Saving the plan sets OldPCode5 of product 3 to √; deleting the plan or moving its dates
        ' out of range clears it again.
        Assert.Equal("√", Scalar("SELECT OldPCode5 FROM Level5Products WHERE PID=3"))
        Dim l = OpenList("保存测试")
        Dim g = Ctl(Of DataGridView)(l, "Dgv")
        Assert.Equal({"单品保存测试"}, Column(g, "PlanTitle"))
        Assert.Equal({"单品优惠"}, Column(g, "PlanTypeName"))
        ' Double-clicking the title loads the plan's tiers into DgvDetail.
        ClickCell(g, 0, "PlanTitle", dbl:=True)
        Dim d = Ctl(Of DataGridView)(l, "DgvDetail")
        Assert.Equal({"第1件", "第2件", "第3件"}, Column(d, "SaleOrder"))
        Assert.Equal({"100003", "100003", "100003"}, Column(d, "PCode5"))
        ' OriginalPrice equals 1 only for the first tier.
        Assert.Equal({"True", "False", "False"}, (From r As DataGridViewRow In d.Rows Select CStr(CInt(r.Cells("OriginalPrice").Value) = 1)).ToArray())
        Assert.Equal({"0", "8", "0"}, Column(d, "SaleRebate"))
        Assert.Equal({"0", "0", "8"}, Column(d, "SalePrice"))
        ' the type filter: the combination type does not list it
        Ctl(Of ComboBox)(l, "PlanType").SelectedValue = 2
        Ctl(Of Button)(l, "Seach").PerformClick()
        Assert.Empty(Column(g, "PlanTitle"))
    End Sub

    <Fact>
    Public Sub SinglePlan_NeedsAProduct_AndSavesNothingWithout()
        Dim f = NewPlan()
        Ctl(Of TextBox)(f, "PlanTitle").Text = "无商品方案"
        Dim msgs = TestDialogs.Answer(Sub() Ctl(Of Button)(f, "SubmitSingle").PerformClick())
        ' Both checks fail and their messages come joined in a single box: no product and no price
        ' tier, so nothing is saved.
        Assert.Equal({"方案商品不能为空价格方案不能为空"}, msgs)
        Assert.Equal(0L, CLng(Scalar("SELECT count(*) FROM SalePlan WHERE PlanTitle='无商品方案'")))
    End Sub

    <Fact>
    Public Sub CheckPlan_SplitsTheRowsAtThePlansPrices_WhenConfirmed()
        Dim fid = Plan1()
        ' Confirm accepts the plan and sets UsePlan; the three units become single-unit rows, and
        ' only the tiers priced by the plan carry its FID.
        Dim bll = Check(Sale({1, 3, 25.0}), "Confirm")
        Assert.True(bll.UsePlan)
        ' 1st unit at 25 stays, 2nd at 8/10 of 25, 3rd at 8.00
        Assert.Equal($"1x1@25.00/0;1x1@20.00/{fid};1x1@8.00/{fid}", Rows(bll.Saledt))
        ' GetPlanTitle maps the FID stamped on the rows back to the plan's title.
        Assert.Equal("阿莫西林阶梯价", bll.GetPlanTitle(fid))
    End Sub

    <Fact>
    Public Sub CheckPlan_LeavesTheTableAsItWas_WhenDeclined()
        Plan1()
        ' Cancel declines the offer: UsePlan stays False and no row is split.
        Dim bll = Check(Sale({1, 3, 25.0}, {2, 1, 32.5}), "Cancel")
        Assert.False(bll.UsePlan)
        Assert.Equal("1x3@25.00/0;2x1@32.50/0", Rows(bll.Saledt))
    End Sub

    <Fact>
    Public Sub CheckPlan_UndoesADeclinedPlan_AfterAnEarlierPlanWasConfirmedOrDeclined()
        Dim fid = Plan1()
        ' product 1 meets Plan1 and 3 units of product 2 the seed plan 1 (2nd unit at 5/10): confirm the first, decline the second
        Dim buttons As New Queue(Of String)({"Confirm", "Cancel"})
        Dim bll As New SalePlan_BLL With {.PriceTypeID = 1, .WarehouseID = 1, .Saledt = Sale({1, 3, 25.0}, {2, 3, 32.5})}
        ' One dialog is shown for each matching plan and answered in queue order; an empty queue
        ' afterwards proves exactly two dialogs appeared.
        Dialog(Sub() bll.CheckPlan(), Sub(f) Ctl(Of Button)(f, buttons.Dequeue()).PerformClick())
        Assert.Empty(buttons)
        ' The accepted plan's priced units are appended after the other rows; product 2 keeps its
        ' 3 units at 32.50 with FID 0 because its plan was declined.
        Assert.Equal($"1x1@25.00/0;2x3@32.50/0;1x1@20.00/{fid};1x1@8.00/{fid}", Rows(bll.Saledt))
        ' both declined
        Assert.Equal("1x3@25.00/0;2x3@32.50/0", Rows(Check(Sale({1, 3, 25.0}, {2, 3, 32.5}), "Cancel").Saledt))
    End Sub

    ''' <summary>A new plan's combination page with its title and lines typed in, each line {code, quantity}.</summary>
    Private Shared Function Combination(title As String, main As String(,), give As String(,)) As frmSalePlanInsert
        Dim f = NewPlan()
        ' Tab 1 is the combination page, whose DgvMain holds the lines to buy and DgvGive the
        ' gifts.
        Ctl(Of TabControl)(f, "TabSalePlan").SelectedIndex = 1
        Ctl(Of TextBox)(f, "PlanTitle").Text = title
        For Each g In {"DgvMain", "DgvGive"}
            Dim lines = If(g = "DgvMain", main, give)
            For i = 0 To lines.GetLength(0) - 1
                EnterCell(Ctl(Of DataGridView)(f, g), i, "PCode", lines(i, 0)) : EnterCell(Ctl(Of DataGridView)(f, g), i, "Quantity", lines(i, 1), enter:=False)
            Next
        Next
        Return f
    End Function

    ''' <summary>The batch row a popbatch handler hands back: name, model, place, batch, prices, expiry date and stock.</summary>
    Private Shared Function Batch(ParamArray values As Object()) As DataRow
        ' All columns are untyped; Rows.Add returns the added row, so the handler can hand it back
        ' through its ByRef argument.
        Dim b As New DataTable
        For Each c In {"PName", "Model", "FromPlace", "Batch", "InPrice", "TaxInPrice", "ExpiryDate", "Quantity"}
            b.Columns.Add(c)
        Next
        Return b.Rows.Add(values)
    End Function

    ''' <summary>Saves through frmSalePlanInsert a type 2 plan: buy 2 of product 7 and 1 of product 8, get 1 of product 3.</summary>
    Private Shared Function Plan2() As Long
        Dim fid = CLng(CNull2(Scalar("SELECT max(FID) FROM SalePlan WHERE PlanTitle='甘草片配创可贴送板蓝根' AND Status=0"), 0))
        ' An existing active plan with this title is reused, so the form is driven only once.
        If fid <> 0 Then Return fid
        Dim f = NewPlan()
        Ctl(Of TabControl)(f, "TabSalePlan").SelectedIndex = 1
        Ctl(Of TextBox)(f, "PlanTitle").Text = "甘草片配创可贴送板蓝根"
        Dim m = Ctl(Of DataGridView)(f, "DgvMain"), g = Ctl(Of DataGridView)(f, "DgvGive")
        ' Each code is typed into the grid's new line.
        EnterCell(m, 0, "PCode", "100007") : EnterCell(m, 0, "Quantity", "2")
        EnterCell(m, 1, "PCode", "100008") : EnterCell(m, 1, "Quantity", "1", enter:=False)
        EnterCell(g, 0, "PCode", "100003") : EnterCell(g, 0, "Quantity", "1", enter:=False)
        Assert.Equal({"复方甘草片", "创可贴"}, Column(m, "PName"))
        ' Two condition lines give two rows in the bound table; the grid's empty new line is not
        ' among them.
        Assert.Equal(2, CType(m.DataSource, DataTable).Rows.Count)
        Assert.Equal({"保存成功！"}, TestDialogs.Answer(Sub() Ctl(Of Button)(f, "SubmitCom").PerformClick()))
        Return CLng(Scalar("SELECT max(FID) FROM SalePlan WHERE PlanTitle='甘草片配创可贴送板蓝根'"))
    End Function

    <Fact>
    Public Sub CombinationPlan_AddsItsGift_OnlyWhenEveryConditionIsMet()
        Dim fid = Plan2()
        Assert.Equal("√", Scalar("SELECT OldPCode5 FROM Level5Products WHERE PID=7"))
        Dim l = OpenList("甘草片")
        ClickCell(Ctl(Of DataGridView)(l, "Dgv"), 0, "PlanTitle", dbl:=True)
        Dim d = Ctl(Of DataGridView)(l, "DgvDetail")
        Assert.Equal({"买", "买", "送"}, Column(d, "SaleType"))
        Assert.Equal({"2", "1", "1"}, Column(d, "Quantity"))
        Dim asked As New List(Of Long)
        Dim bll As New SalePlan_BLL With {.PriceTypeID = 1, .WarehouseID = 1}
        ' popbatch is raised for each gift product; the handler records the PID asked for and
        ' returns a fixed batch row through dr.
        AddHandler bll.popbatch, Sub(pid As Long, ByRef dr As DataRow, title As String)
                                     asked.Add(pid)
                                     dr = Batch("板蓝根颗粒", "10g*20袋", "广州", "K2604", 10, 11.3, "2027-09-30", 200)
                                 End Sub
        ' 2 of product 7 and 1 of product 8 meet both conditions, so product 3 is asked for once
        ' and one gift row is added.
        Check(Sale({7, 2, 6.5}, {8, 1, 3.0}), "Confirm", bll)
        Assert.Equal({3L}, asked)
        ' The gift row is priced at 0.01 and carries the plan's FID; the condition rows stay
        ' unchanged.
        Assert.Equal($"7x2@6.50/0;8x1@3.00/0;3x1@0.01/{fid}", Rows(bll.Saledt))
        Assert.Equal("K2604", bll.Saledt.Rows(2)("Batch"))
        ' RPrice comes from product 3's price type 1, not from the batch row, so it differs from
        ' every price the handler returned.
        Assert.Equal("15.00", bll.Saledt.Rows(2)("RPrice"))  ' price type 1 of product 3

        ' one condition short (no product 8): no gift, no dialog
        asked.Clear()
        Dim bll2 As New SalePlan_BLL With {.PriceTypeID = 1, .WarehouseID = 1}
        bll2.Saledt = Sale({7, 2, 6.5})
        ' Without product 8 no plan matches, so no dialog opens and the table is left as it was.
        Assert.Empty(TestDialogs.Answer(Sub() bll2.CheckPlan()))
        Assert.Equal("7x2@6.50/0", Rows(bll2.Saledt))
    End Sub

    <Fact>
    Public Sub CombinationPlan_NotMet_LeavesItsMetProductsToTheirOtherPlans()
        ' needs 2 of product 4, then 2 of product 8; product 4 also has the seed plan 2 (buy 2, get 1 of product 5)
        If CLng(Scalar("SELECT count(*) FROM SalePlan WHERE PlanTitle='感冒灵配创可贴送口罩' AND Status=0")) = 0 Then
            Dim f = Combination("感冒灵配创可贴送口罩", {{"100004", "2"}, {"100008", "2"}}, {{"100005", "1"}})
            Assert.Equal({"保存成功！"}, TestDialogs.Answer(Sub() Ctl(Of Button)(f, "SubmitCom").PerformClick()))
        End If
        Dim bll As New SalePlan_BLL With {.PriceTypeID = 1, .WarehouseID = 1}
        AddHandler bll.popbatch, Sub(pid As Long, ByRef dr As DataRow, title As String) dr = Batch("医用外科口罩", "10只/包", "深圳", "M2609", 5, 5.65, "2029-08-31", 500)
        ' 1 of product 8 (short of 2) first, then 2 of product 4
        Check(Sale({8, 1, 3.0}, {4, 2, 12.8}), "Confirm", bll)
        ' 1 of product 8 falls short of 2, so the new plan fails; product 4's 2 units still meet
        ' seed plan 2 (FID 2), which adds 1 of product 5 at 0.01.
        Assert.Equal("8x1@3.00/0;4x2@12.80/0;5x1@0.01/2", Rows(bll.Saledt))
    End Sub

    <Fact>
    Public Sub CombinationPlan_WithACodeNotFound_IsNotSaved()
        Dim f As frmSalePlanInsert = Nothing
        ' Typing 999999 shows the not-found message as soon as it is entered; saving then refuses
        ' with 存在无效的商品编码, and no plan is written.
        Assert.Equal({"没有符合条件的商品。"}, TestDialogs.Answer(Sub() f = Combination("无效编码组合", {{"100007", "2"}, {"999999", "1"}}, {{"100003", "1"}})))
        Assert.Equal({"存在无效的商品编码"}, TestDialogs.Answer(Sub() Ctl(Of Button)(f, "SubmitCom").PerformClick()))
        Assert.Equal(0L, CLng(Scalar("SELECT count(*) FROM SalePlan WHERE PlanTitle='无效编码组合'")))
    End Sub

    <Fact>
    Public Sub Saving_ShowsWhyTheConnectionFailed_WhenItCannotOpen()
        Dim f = Combination("连接失败方案", {{"100007", "2"}}, {{"100003", "1"}})
        ' The single page also gets a product and a tier, so both pages pass their own checks and
        ' only the connection can make the save fail.
        Ctl(Of TabControl)(f, "TabSalePlan").SelectedIndex = 0
        Dim pcode = Ctl(Of TextBox)(f, "PCode")
        pcode.Text = "100003"
        Raise(pcode, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Ctl(Of CheckBox)(f, "OriginalPrice").Checked = True
        Ctl(Of Button)(f, "AddPrice").PerformClick()
        ' the shared connection already open: each save's Open fails before a transaction is begun
        For page = 0 To 1
            Ctl(Of TabControl)(f, "TabSalePlan").SelectedIndex = page
            ' Opening conn beforehand makes the next Open throw InvalidOperationException; its
            ' message is captured, and each page's save must show exactly that text.
            conn.Open()
            Dim err = Assert.Throws(Of InvalidOperationException)(Sub() conn.Open()).Message
            Dim submit = Ctl(Of Button)(f, {"SubmitSingle", "SubmitCom"}(page))
            Assert.Equal({err}, TestDialogs.Answer(Sub() submit.PerformClick()))
        Next
        Assert.Equal(0L, CLng(Scalar("SELECT count(*) FROM SalePlan WHERE PlanTitle='连接失败方案'")))
    End Sub

    <Fact>
    Public Sub DeletingAPlan_DropsItFromTheList_AndClearsTheProductFlag()
        SaveSingle("待删除方案", "100003", Nothing)
        Dim l = OpenList("待删除")
        Dim g = Ctl(Of DataGridView)(l, "Dgv")
        ClickCell(g, 0, "PlanTitle", dbl:=True)
        ' Answering DialogResult.Yes confirms the delete prompt, so two boxes appear: the
        ' question, then the success notice.
        Dim msgs = TestDialogs.Answer(Sub() Ctl(Of BindingNavigator)(l, "BN").Items("DeletePlan").PerformClick(), DialogResult.Yes)
        Assert.Equal({"是否确认删除方案待删除方案？", "方案删除成功！"}, msgs)
        Assert.Empty(Column(g, "PlanTitle"))
        ' Deletion sets Status to 99 instead of removing the row, and the list then hides the
        ' plan.
        Assert.Equal(99L, CLng(Scalar("SELECT max(Status) FROM SalePlan WHERE PlanTitle='待删除方案'")))
        Assert.Equal("", Scalar("SELECT OldPCode5 FROM Level5Products WHERE PID=3"))
    End Sub

    <Fact>
    Public Sub ChangingTheDates_EndsThePlan_AndStartsItAgain()
        SaveSingle("改期方案", "100003", Nothing)
        Dim l = OpenList("改期方案")
        ' Effective limits the list to plans in effect today.
        Ctl(Of CheckBox)(l, "Effective").Checked = True
        Ctl(Of Button)(l, "Seach").PerformClick()
        Dim g = Ctl(Of DataGridView)(l, "Dgv")
        Assert.Equal({"改期方案"}, Column(g, "PlanTitle"))
        ClickCell(g, 0, "PlanTitle", dbl:=True)
        ' change drives the ChangeTime dialog with new begin and end dates and returns the
        ' messages it shows.
        Dim change = Function(b As Date, e As Date) Dialog(Sub() Ctl(Of BindingNavigator)(l, "BN").Items("ChangeTime").PerformClick(),
                                                           Sub(f)
                                                               Ctl(Of DateTimePicker)(f, "BeginDate").Value = b
                                                               Ctl(Of DateTimePicker)(f, "EndDate").Value = e
                                                               Ctl(Of Button)(f, "Update").PerformClick()
                                                           End Sub)
        ' active reports whether the plan is among the rows GetPlanData returns on a fresh BLL.
        Dim active = Function() (From r As DataRow In New SalePlan_BLL().GetPlanData().Rows Select CStr(r("PlanTitle"))).Contains("改期方案")
        ' Dates ending yesterday end the plan: it leaves the effective list, its √ is cleared and
        ' GetPlanData no longer returns it.
        Assert.Equal({"信息修改成功！"}, change(Today.AddDays(-10), Today.AddDays(-1)))
        Assert.Empty(Column(g, "PlanTitle"))  ' no longer effective today
        Assert.Equal("", Scalar("SELECT OldPCode5 FROM Level5Products WHERE PID=3"))
        Assert.False(active())
        ' Dates from today to three days ahead start the plan again: the list shows it, the √
        ' returns and GetPlanData has it once more.
        change(Today, Today.AddDays(3))
        Assert.Equal({"改期方案"}, Column(g, "PlanTitle"))
        Assert.Equal("√", Scalar("SELECT OldPCode5 FROM Level5Products WHERE PID=3"))
        Assert.True(active())
    End Sub
End Class
