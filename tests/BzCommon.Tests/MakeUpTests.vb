' Issue 8: price-difference documents, rules, receipts and printing, through the forms against the SQL Server stand-in.

Public Class MakeUpTests
    Public Sub New()
        ' Every test re-initialises the database, so seeded suppliers, products and contracts are
        ' available to each test.
        TestDb.Init()
        Module1.UserID = 2 : Module1.UserName = "张三" ' user 1 would get the report designer
    End Sub

    ''' <summary>Saves a document of supplier 1003 through frmMakeupSet, one line per (PID, Quantity, TaxPrice); returns its FID.</summary>
    Friend Shared Function NewDoc(ParamArray lines As Double()()) As Integer
        ' NewDoc drives the real form up to the save; the client box gets both its display text
        ' and a Tag of 3, and Tag is the value the saved ClientID follows.
        Dim f As New frmMakeupSet With {.MdiParent = Host}
        f.Show()
        f.ClientName.Text = "九州通医药集团" : f.ClientName.Tag = 3
        f.Dgv.AllowUserToAddRows = False ' Mono's grid shows rows added to its table only without the new-row line
        ' Rows go into the DataTable behind the grid's DataView rather than being typed into
        ' cells, so no cell handler runs and every derived field must be filled here.
        Dim t As DataTable = CType(f.Dgv.DataSource, DataView).Table
        For Each l In lines
            Dim r = t.NewRow
            r("PID") = l(0) : r("PName") = "P" & l(0) : r("Quantity") = l(1) : r("TaxPrice") = l(2)
            ' TaxTotal is Quantity times TaxPrice, e.g. {4, 10, 1.5} gives 15; with PuRate 13 the
            ' asserted NoTaxSum values match TaxTotal / 1.13, so 15 gives 13.27.
            r("TaxTotal") = l(1) * l(2) : r("PuRate") = 13 : r("RelatedID") = 0
            t.Rows.Add(r)
        Next
        ' Answer presses submit and returns the message texts; exactly one is expected, the
        ' success prefix followed by the new document number.
        Dim msgs = TestDialogs.Answer(Sub() f.btnSubmit.PerformClick())
        f.Close()
        Assert.StartsWith("补差单申请成功！单据编号", msgs.Single())
        ' Substring(12) drops the 12 characters of the success prefix, leaving the form number,
        ' which is placed into the SQL unquoted and so is compared as a number.
        Return CInt(Scalar("select FID from MakeUp_Form where FormNumber=" & msgs(0).Substring(12)))
    End Function

    ''' <summary>
    ''' The rows are copied into a list so tests can index them and count them.
    ''' </summary>
    Private Shared Function Rows(dgv As DataGridView) As List(Of DataGridViewRow)
        Return dgv.Rows.Cast(Of DataGridViewRow).ToList()
    End Function

    <Fact>
    Public Sub SavedDocumentIsListedWithItsSum()
        ' The line totals 10 × 1.5 = 15 and 4 × 0.5 = 2 make the expected TaxSum 17.
        Dim fid = NewDoc({4, 10, 1.5}, {5, 4, 0.5})
        Assert.Equal(17D, CDec(Scalar("select TaxSum from MakeUp_Form where FID=" & fid)))
        Dim l As New frmMakeupList With {.MdiParent = Host}
        l.Show()
        l.FormNumber.Text = Scalar("select FormNumber from MakeUp_Form where FID=" & fid).ToString
        l.Search.PerformClick()
        ' Searching one form number yields two rows: the document, then a 合计 row whose TaxSum
        ' repeats the total of 17.
        Dim r = Rows(l.Dgv)
        Assert.Equal(2, r.Count)
        Assert.Equal(fid, CInt(r(0).Cells("FID").Value))
        Assert.Equal("九州通医药集团", r(0).Cells("ClientName").Value)
        Assert.Equal("合计", r(1).Cells("ClientName").Value)
        Assert.Equal(17D, CDec(r(1).Cells("TaxSum").Value))
        l.Close()
    End Sub

    <Fact>
    Public Sub MissingPriceIsRefusedAndNothingSaved()
        ' The count is taken first so that the refused submit can be shown to have saved no form.
        Dim n = CInt(Scalar("select count(*) from MakeUp_Form"))
        Dim f As New frmMakeupSet With {.MdiParent = Host}
        f.Show()
        f.ClientName.Tag = 3
        f.Dgv.AllowUserToAddRows = False ' Mono's grid shows rows added to its table only without the new-row line
        Dim t As DataTable = CType(f.Dgv.DataSource, DataView).Table
        ' The row has a product and a quantity but no TaxPrice; the refusal message names the
        ' product before the missing-price text.
        Dim r = t.NewRow : r("PID") = 4 : r("PName") = "感冒灵颗粒" : r("Quantity") = 3 : r("PuRate") = 13 : t.Rows.Add(r)
        Dim msgs = TestDialogs.Answer(Sub() f.btnSubmit.PerformClick())
        f.Close()
        Assert.Contains("感冒灵颗粒-单价未输入", msgs.Single())
        Assert.Equal(n, CInt(Scalar("select count(*) from MakeUp_Form")))
    End Sub

    <Fact>
    Public Sub UnknownCodeTypedOnTheNewLineIsDroppedAndTheNextCodeBecomesLine2()
        Dim f As New frmMakeupSet With {.MdiParent = Host}
        f.Show()
        f.ClientName.Text = "九州通医药集团" : f.ClientName.Tag = 3
        ' EnterCell types into the cells, so the form's own handlers look up the product by code
        ' and fill PName, unlike the rows NewDoc adds directly.
        EnterCell(f.Dgv, 0, "PCode", "1002") : EnterCell(f.Dgv, 0, "Quantity", "20") : EnterCell(f.Dgv, 0, "TaxPrice", "0.8")
        ' An unknown code shows exactly one message, and the line is not kept: the table still
        ' holds one row.
        Assert.Equal({"没有符合条件的商品。"}, TestDialogs.Answer(Sub() EnterCell(f.Dgv, 1, "PCode", "9999")))
        Dim t As DataTable = CType(f.Dgv.DataSource, DataView).Table
        Assert.Equal({"布洛芬缓释胶囊"}, Column(f.Dgv, "PName"))
        Assert.Equal(1, t.Rows.Count)
        Assert.Equal(f.Dgv.NewRowIndex, f.Dgv.CurrentCell.RowIndex)
        EnterCell(f.Dgv, 1, "PCode", "1004")
        EnterCell(f.Dgv, 1, "Quantity", "5") : EnterCell(f.Dgv, 1, "TaxPrice", "0.5")
        Assert.Equal({"布洛芬缓释胶囊", "感冒灵颗粒"}, Column(f.Dgv, "PName"))
        Assert.Equal(2, t.Rows.Count)
        Dim msgs = TestDialogs.Answer(Sub() f.btnSubmit.PerformClick())
        f.Close()
        ' group_concat over lines ordered by DetailID gives the saved PIDs in entry order: codes
        ' 1002 and 1004 are products 2 and 4.
        Assert.Equal("2,4", CStr(Scalar("select group_concat(PID) from (select PID from MakeUp_Detail where FID=(select FID from MakeUp_Form where FormNumber=" & msgs.Single().Substring(12) & ") order by DetailID)")))
    End Sub

    <Fact>
    Public Sub ReversalWritesTheNegativeDocumentAndMarksTheLines()
        ' The document's first line totals 15 (10 × 1.5) and its second line totals 2, which the
        ' reversal sums below refer to.
        Dim fid = NewDoc({4, 10, 1.5}, {5, 4, 0.5})
        Dim l As New frmMakeupList With {.MdiParent = Host}
        l.Show()
        l.FormNumber.Text = Scalar("select FormNumber from MakeUp_Form where FID=" & fid).ToString
        l.Search.PerformClick()
        ' 冲票 before any document is opened does nothing.
        l.tlReverse.PerformClick()
        ' With no document opened, 冲票 leaves the confirm button hidden.
        Assert.False(l.tlReverse2.Visible)
        ' Double-clicking the form number loads that document's lines into DgvDetail, in the order
        ' the names assert checks.
        ClickCell(l.Dgv, 0, "FormNumber", dbl:=True)
        Assert.Equal("感冒灵颗粒|医用外科口罩", String.Join("|", Column(l.DgvDetail, "PName")))
        l.tlReverse.PerformClick()
        ' A connection that cannot be opened (here: already open) shows its error and writes nothing.
        l.DgvDetail.Rows(1).Cells("Reverse").Value = 1
        ' The two messages are the confirmation and the open error; afterwards the connection is
        ' Closed and no reversal form exists, so the failed path closes the connection and writes
        ' nothing.
        Module1.conn.Open()
        Assert.Equal(2, TestDialogs.Answer(Sub() l.tlReverse2.PerformClick(), DialogResult.Yes).Count)
        Assert.Equal(ConnectionState.Closed, Module1.conn.State)
        Assert.Equal(0, CInt(Scalar("select count(*) from MakeUp_Form where RelatedFID=" & fid)))
        l.DgvDetail.Rows(1).Cells("Reverse").Value = 0
        ' The line is ticked and its 金额 is left in edit while the toolbar's 冲票确认 rebinds the grid.
        MouseCell(l.DgvDetail, 0, "Reverse") : MouseCell(l.DgvDetail, 0, "TaxTotal") : MouseCell(l.DgvDetail, 0, "TaxTotal")
        ' DialogResult.Yes answers the confirmation, whose text is the first message; the success
        ' message is second.
        Dim msgs = TestDialogs.Answer(Sub() l.tlReverse2.PerformClick(), DialogResult.Yes)
        Assert.Equal("确定要冲票？", msgs(0))
        Assert.StartsWith("冲票成功", msgs(1))
        Dim rev = BzSQL.GetDataTable("select FID,TaxSum,NoTaxSum from MakeUp_Form where FormTypeID=110 and RelatedFID=" & fid)
        Assert.Equal(1, rev.Rows.Count)
        Assert.Equal(-15D, CDec(rev.Rows(0)("TaxSum")))
        Assert.Equal(-13.27D, CDec(rev.Rows(0)("NoTaxSum")))
        Dim d = BzSQL.GetDataTable("select Quantity,TaxTotal,bReverse,RelatedID from MakeUp_Detail where FID=" & rev.Rows(0)("FID"))
        ' The reversal has a single line whose quantity is the original 10 negated, and it is
        ' itself marked bReverse 1.
        Assert.Equal(-10D, CDec(d.Rows.Cast(Of DataRow).Single()("Quantity")))
        Assert.Equal(-15D, CDec(d.Rows(0)("TaxTotal")))
        Assert.Equal(1, CInt(d.Rows(0)("bReverse")))
        Assert.Equal("1,0", CStr(Scalar("select group_concat(ifnull(bReverse,0)) from (select bReverse from MakeUp_Detail where FID=" & fid & " order by DetailID)")))
        ' The reversed line is greyed and cannot be reversed twice.
        Assert.Equal(Drawing.Color.DarkGray, l.DgvDetail.Rows(0).DefaultCellStyle.BackColor)
        l.DgvDetail.Rows(0).Cells("Reverse").Value = 1
        ' Ticking the already reversed line again produces only the refusal, with no confirmation,
        ' and the count query shows no second reversal document.
        msgs = TestDialogs.Answer(Sub() l.tlReverse2.PerformClick(), DialogResult.Yes)
        Assert.Equal("不能对同一笔数据进行重复冲票！", String.Join("|", msgs))
        Assert.Equal(1, CInt(Scalar("select count(*) from MakeUp_Form where RelatedFID=" & fid)))
        l.Close()
    End Sub

    <Fact>
    Public Sub ZeroOrClearedQuantityLeavesTheLineUsable()
        Dim f As New frmMakeupSet With {.MdiParent = Host}
        f.Show()
        f.ClientName.Text = "九州通医药集团" : f.ClientName.Tag = 3
        ' An amount entered over a zero quantity gives no price; a quantity entered later does.
        EnterCell(f.Dgv, 0, "PCode", "1002") : EnterCell(f.Dgv, 0, "Quantity", "0") : EnterCell(f.Dgv, 0, "TaxTotal", "6")
        ' With a zero quantity, entering an amount leaves the price DBNull instead of dividing by
        ' zero.
        Assert.True(IsDBNull(f.Dgv.Rows(0).Cells("TaxPrice").Value))
        EnterCell(f.Dgv, 0, "Quantity", "3")
        ' A quantity entered later works the price out from the existing amount: 6 / 3 = 2.
        Assert.Equal(2D, CDec(f.Dgv.Rows(0).Cells("TaxPrice").Value))
        ' A second line with an amount and no price: its quantity set to zero.
        EnterCell(f.Dgv, 1, "PCode", "1004") : EnterCell(f.Dgv, 1, "TaxTotal", "5") : EnterCell(f.Dgv, 1, "Quantity", "0")
        ' The order is reversed here, amount first and then a zero quantity, and the price still
        ' stays DBNull.
        Assert.True(IsDBNull(f.Dgv.Rows(1).Cells("TaxPrice").Value))
        ' The first line's quantity cleared (as on Windows, where the cleared cell holds DBNull when its edit ends; Mono's
        ' grid refuses the empty text): its price and amount stay.
        f.Dgv.CurrentCell = f.Dgv.Rows(0).Cells("Quantity")
        f.Dgv.CurrentCell.Value = DBNull.Value
        ' Raise calls the grid's protected OnCellEndEdit directly, so the form's end-edit handler
        ' sees the DBNull cell as though a user had cleared it.
        Raise(f.Dgv, "OnCellEndEdit", New DataGridViewCellEventArgs(f.Dgv.CurrentCell.ColumnIndex, 0))
        ' A cleared quantity leaves both price 2 and amount 6 as they were.
        Assert.Equal("2|6", CDec(f.Dgv.Rows(0).Cells("TaxPrice").Value).ToString("0.##") & "|" & CDec(f.Dgv.Rows(0).Cells("TaxTotal").Value).ToString("0.##"))
        ' The second line's price, then its amount, cleared the same way over a quantity: nothing is worked out from them.
        EnterCell(f.Dgv, 1, "Quantity", "5")
        ' With quantity 5 set, the price and then the amount are cleared, and each is followed by
        ' its own end-edit call.
        For Each c In {"TaxPrice", "TaxTotal"}
            f.Dgv.CurrentCell = f.Dgv.Rows(1).Cells(c)
            f.Dgv.CurrentCell.Value = DBNull.Value
            Raise(f.Dgv, "OnCellEndEdit", New DataGridViewCellEventArgs(f.Dgv.CurrentCell.ColumnIndex, 1))
        Next
        Assert.True(IsDBNull(f.Dgv.Rows(1).Cells("TaxPrice").Value) And IsDBNull(f.Dgv.Rows(1).Cells("TaxTotal").Value))
        f.Close()
    End Sub

    ''' <summary>Runs MakeUp.Add and returns the product codes of the frmMakeupSet it opened, or Nothing.</summary>
    Private Shared Function AddShows(contractID As Long, always As Boolean) As String
        ' The shown value is set only inside onDialog, so it stays Nothing when MakeUp.Add opens
        ' no form.
        Dim shown As String = Nothing
        TestDialogs.Answer(Sub() MakeUp.Add(contractID, always),
            onDialog:=Sub(f)
                          Dim s = CType(f, frmMakeupSet)
                          ' Each line becomes PCode=TaxTotal; "0.##" prints 150 and 0 without
                          ' decimals, and a DBNull amount prints as blank.
                          Dim lines = CType(s.Dgv.DataSource, DataView).ToTable().Rows.Cast(Of DataRow).Select(Function(r) r("PCode") & "=" & If(IsDBNull(r("TaxTotal")), "", CDec(r("TaxTotal")).ToString("0.##")))
                          shown = s.ClientName.Text & ":" & String.Join(",", lines)
                          f.Close()
                      End Sub)
        Return shown
    End Function

    <Fact>
    Public Sub AddOpensTheSetOnlyForARuleType1ContractUnlessAlwaysShow()
        ' Contract 1 (supplier 1001): product 1001 has a RuleType 1 rule of 1.50, product 1003 none.
        Assert.Equal("华润医药有限公司:1001=150", AddShows(1, False))
        ' With always set to True, a product that has no rule is also listed, with an amount of 0.
        Assert.Equal("华润医药有限公司:1001=150,1003=0", AddShows(1, True))
        ' Contract 2 (supplier 1002) has only a RuleType 2 rule.
        Assert.Null(AddShows(2, False))
        Assert.Equal("国药控股股份有限公司:1002=0", AddShows(2, True))
        ' Submitting the contract's document saves its rule line against the contract line and closes the form.
        Dim msgs As List(Of String) = Nothing
        ' The inner Answer runs while the form is open, so it collects the submit's messages
        ' before the outer call returns.
        TestDialogs.Answer(Sub() MakeUp.Add(1, False), onDialog:=Sub(f) msgs = TestDialogs.Answer(Sub() CType(f, frmMakeupSet).btnSubmit.PerformClick()))
        Assert.StartsWith("补差单申请成功！单据编号", msgs.Single())
        Dim d = BzSQL.GetDataTable("select f.ClientID,d.RelatedID,d.PID,d.TaxTotal from MakeUp_Form f join MakeUp_Detail d on d.FID=f.FID where f.FormNumber=" & msgs(0).Substring(12)).Rows(0)
        Assert.Equal("1|1|1|150", String.Join("|", d.ItemArray.Select(Function(x) CDec(x).ToString("0.##"))))
    End Sub

    <Fact>
    Public Sub RuleSetIsFoundBySearchAndUpdatedInPlace()
        Dim f As New frmMakeupruleSet With {.MdiParent = Host}
        f.Show()
        f.ClientName.Text = "1003" : f.PName.Text = "感冒灵"
        f.Search.PerformClick()
        Dim r = Rows(f.Dgv).Single()
        ' A DBNull FID means the supplier and product pair has no saved rule yet; the search lists
        ' it so a rule can be set, and flg 1 marks the row for Submit.
        Assert.True(IsDBNull(r.Cells("FID").Value))
        r.Cells("RuleType").Value = 2 : r.Cells("RulePara").Value = 2.5 : r.Cells("flg").Value = 1
        Assert.Equal("保存成功！", TestDialogs.Answer(Sub() f.Submit.PerformClick()).Single())
        ' With CheckSelect ticked and the product box empty, the search must yield exactly one
        ' row, the rule saved above for code 1004.
        f.CheckSelect.Checked = True : f.ClientName.Text = "九州通"
        f.PName.Text = ""
        f.Search.PerformClick()
        r = Rows(f.Dgv).Single()
        Assert.Equal("1004", r.Cells("PCode").Value)
        Assert.Equal(2.5D, CDec(r.Cells("RulePara").Value))
        Assert.Equal(2, CInt(r.Cells("RuleType").Value))
        ' Saving the found rule again changes it instead of adding a second one.
        r.Cells("RulePara").Value = 3 : r.Cells("flg").Value = 1
        TestDialogs.Answer(Sub() f.Submit.PerformClick())
        ' One scalar checks both facts: a count of 1 means no second rule was added, and a maximum
        ' of 3 means the existing rule was overwritten.
        Assert.Equal("1:3", CStr(Scalar("select count(*) || ':' || max(RulePara) from MakeUp_Rule where ClientID=3 and PID=4")))
        f.Close()
    End Sub

    <Fact>
    Public Sub ReceiptRaisesPaidSumIsListedAndItsReversalLowersIt()
        ' A single line of 10 × 1.5 gives a receivable of 15.
        Dim fid = NewDoc({4, 10, 1.5})
        Dim s As New frmMakeUpReceiveSet With {.MdiParent = Host}
        s.Show()
        s.ClientName.Text = "九州通医药集团" : s.ClientName.Tag = 3
        s.Bind()
        Dim r = Rows(s.Dgv).Single(Function(x) CInt(x.Cells("FID").Value) = fid)
        Assert.Equal(15D, CDec(r.Cells("TaxTotal").Value))
        ' Only 10 of the 15 is received; ticking flg and then moving to SubNote ends the tick's
        ' edit, so the sum label counts it.
        r.Cells("TaxTotal").Value = 10
        MouseCell(s.Dgv, r.Index, "flg") : MouseCell(s.Dgv, r.Index, "SubNote")
        Assert.Equal("10.00", s.lblTaxSum.Text)   ' the tick's CellEndEdit counts it
        Dim msgs = TestDialogs.Answer(Sub() s.btnSubmit.PerformClick())
        s.Close()
        Assert.StartsWith("补差收款成功！单据编号", msgs.Single())
        ' The receipt raises the original document's TaxPaidSum by the amount received.
        Assert.Equal(10D, CDec(Scalar("select TaxPaidSum from MakeUp_Form where FID=" & fid)))

        Dim l As New frmMakeUpReceiveList With {.MdiParent = Host}
        l.Show()
        l.C_FormNumber.Text = Scalar("select FormNumber from MakeUp_Form where FID=" & fid).ToString
        l.Search.PerformClick()
        Dim lr = Rows(l.Dgv)
        Assert.Equal(2, lr.Count)
        ' Substring(11) drops the 11-character receipt success prefix, and the remaining number
        ' must match the first listed row.
        Assert.Equal(msgs(0).Substring(11), lr(0).Cells("FormNumber").Value.ToString)
        Assert.Equal(10D, CDec(lr(0).Cells("TaxSum").Value))
        ClickCell(l.Dgv, 0, "FormNumber", dbl:=True)
        ' DgvDetail.Tag holds the FID of the opened receipt, which the reversal later records as
        ' its RelatedFID.
        Assert.Equal(lr(0).Cells("FID").Value, l.DgvDetail.Tag)
        Assert.Equal({"感冒灵颗粒"}, Column(l.DgvDetail, "PName"))
        Dim viewed As String = Nothing
        ' Double-clicking a receipt line opens the original document read-only, showing its total
        ' of 15.00 and paid amount of 10.00.
        TestDialogs.Answer(Sub() ClickCell(l.DgvDetail, 0, "FormNumber", dbl:=True),
            onDialog:=Sub(f)
                          Dim v = CType(f, frmMakeUpDetail)
                          viewed = v.FormNumber.Text & "|" & v.ClientName.Text & "|" & v.TaxSum.Text & "|" & v.TaxPaidSum.Text & "|" & Column(v.Dgv, "PCode").Single()
                          f.Close()
                      End Sub)
        Assert.Equal(l.C_FormNumber.Text & "|九州通医药集团|15.00|10.00|1004", viewed)
        l.tlReverse.PerformClick()
        Assert.True(l.tlReverse2.Visible)
        l.DgvDetail.Rows(0).Cells("Reverse").Value = 1
        ' A connection that cannot be opened (here: already open) shows its error and writes nothing.
        Module1.conn.Open()
        ' Again an already open connection yields the confirmation and an error, leaves the
        ' connection Closed, and keeps TaxPaidSum at 10.
        Assert.Equal(2, TestDialogs.Answer(Sub() l.tlReverse2.PerformClick(), DialogResult.Yes).Count)
        Assert.Equal(ConnectionState.Closed, Module1.conn.State)
        Assert.Equal(10D, CDec(Scalar("select TaxPaidSum from MakeUp_Form where FID=" & fid)))
        ' With the connection free, the same tick succeeds: TaxPaidSum falls back to 0 and a type
        ' 111 document of -10 points at the receipt.
        msgs = TestDialogs.Answer(Sub() l.tlReverse2.PerformClick(), DialogResult.Yes)
        Assert.StartsWith("冲票成功", msgs(1))
        Assert.Equal(0D, CDec(Scalar("select TaxPaidSum from MakeUp_Form where FID=" & fid)))
        Assert.Equal(-10D, CDec(Scalar("select TaxSum from MakeUp_Form where FormTypeID=111 and RelatedFID=" & l.DgvDetail.Tag)))
        l.DgvDetail.Rows(0).Cells("Reverse").Value = 1
        Assert.Equal("不能对同一笔数据进行重复冲票！", String.Join("|", TestDialogs.Answer(Sub() l.tlReverse2.PerformClick(), DialogResult.Yes)))
        l.Close()
    End Sub

    <Fact>
    Public Sub MsPrintWritesTheDocumentLinesAndNeedsATemplate()
        Dim fid = NewDoc({4, 10, 1.5}, {5, 4, 0.5})
        ' Print type 55 in preview mode shows no message, and its output must contain the template
        ' header, both product names and the form number.
        Assert.Empty(TestDialogs.Answer(Sub() BzPrint.MsPrint(55, fid, "显示打印预览")))
        Dim out = PrintOut(1)
        Assert.StartsWith("Preview", out)
        ' Carriage returns are removed so that the header check holds whichever line ending the
        ' output uses.
        Assert.Contains("stand-in template 1: MakeUp document" & vbLf, out.Replace(vbCr, ""))
        Assert.Contains("感冒灵颗粒", out)
        Assert.Contains("医用外科口罩", out)
        Assert.Contains(Scalar("select FormNumber from MakeUp_Form where FID=" & fid).ToString, out)
        ' A print type with no template gives this single message.
        Assert.Equal("打印模板未设置", TestDialogs.Answer(Sub() BzPrint.MsPrint(99, fid)).Single())
    End Sub

    <Fact>
    Public Sub DesignerOfUser1SavesTheTemplateBackUnchanged()
        ' The stored template bytes are read first; as user 1, MsPrint opens the designer, and the
        ' bytes afterwards must be identical.
        Dim before = CType(Scalar("select Template from RPT_PrintTemplate where TID=2"), Byte())
        Module1.UserID = 1
        Try
            Assert.Empty(TestDialogs.Answer(Sub() BzPrint.MsPrint(56, 2, "直接打印")))
        Finally
            Module1.UserID = 2
        End Try
        Assert.StartsWith("Design", PrintOut(2))
        Assert.Equal(before, CType(Scalar("select Template from RPT_PrintTemplate where TID=2"), Byte()))
    End Sub
End Class
