' Issue 9: loss-check documents through frmLossCheckList and frmLossCheckSet against the SQL Server stand-in.

Public Class LossCheckTests
    Public Sub New()
        TestDb.Init()
        Module1.UserID = 2
    End Sub

    Private Shared Function Paid() As Decimal
        Return CDec(If(Scalar("select ifnull(PaidTaxTotal,0) from StockDetail where DetailID=4"), 0))
    End Function

    ''' <summary>Opens frmLossCheckSet from the list's New button and saves amount against stock line 4 of supplier 1003; returns the new FID.</summary>
    Private Shared Function NewLossCheck(amount As Decimal) As Integer
        Dim l As New frmLossCheckList With {.MdiParent = Host}
        l.Show()
        l.AddNew.PerformClick()
        Dim s = Host.MdiChildren.OfType(Of frmLossCheckSet).Single()
        s.ClientName.Text = "九州通医药集团" : s.ClientName.Tag = 3
        s.Bind()
        Dim r = s.Dgv.Rows.Cast(Of DataGridViewRow).Single()
        Assert.Equal(4, CInt(r.Cells("RelatedID").Value))
        Assert.Equal(-36D, CDec(r.Cells("LossTotal").Value))
        Assert.Equal(36D - Paid(), CDec(r.Cells("TaxTotal").Value))
        r.Cells("TaxTotal").Value = amount
        ' Ticked, unticked and ticked again as the current cell; the total follows when the tick is left.
        MouseCell(s.Dgv, 0, "flg") : MouseCell(s.Dgv, 0, "flg") : MouseCell(s.Dgv, 0, "flg")
        MouseCell(s.Dgv, 0, "SubNote")
        Assert.Equal(Format(amount, "0.00"), s.lblTaxSum.Text)
        Dim msgs = TestDialogs.Answer(Sub() s.btnSubmit.PerformClick())
        s.Close()
        Assert.StartsWith("报损勾兑成功，单据编号为：", msgs.Single())
        Return CInt(Scalar("select FID from LossCheck_Form where FormNumber=" & msgs(0).Substring(13)))
    End Function

    <Fact>
    Public Sub SavedLossCheckRaisesPaidAndIsListedByProduct()
        Dim before = Paid()
        Dim fid = NewLossCheck(20)
        Assert.Equal(before + 20, Paid())
        Dim f = BzSQL.GetDataTable("select TaxSum,NoTaxSum,ClientID,PayTypeID from LossCheck_Form where FID=" & fid).Rows(0)
        Assert.Equal("20.00|17.70|3|1", Format(f("TaxSum"), "0.00") & "|" & Format(f("NoTaxSum"), "0.00") & "|" & f("ClientID") & "|" & f("PayTypeID"))
        Dim l As New frmLossCheckList With {.MdiParent = Host}
        l.Show()
        l.PName.Text = "感冒灵" : l.ClientName.Text = "1003"
        l.Search.PerformClick()
        Dim r = l.Dgv.Rows.Cast(Of DataGridViewRow).Single(Function(x) CInt(x.Cells("FID").Value) = fid)
        Assert.Equal(20D, CDec(r.Cells("TaxSum").Value))
        Assert.Equal("现金", r.Cells("PayTypeName").Value)
        l.PName.Text = "阿莫西林"
        l.Search.PerformClick()
        Assert.DoesNotContain(l.Dgv.Rows.Cast(Of DataGridViewRow), Function(x) CInt(x.Cells("FID").Value) = fid)
        l.Close()
    End Sub

    <Fact>
    Public Sub NothingTickedIsRefused()
        Dim n = CInt(Scalar("select count(*) from LossCheck_Form"))
        Dim s As New frmLossCheckSet With {.MdiParent = Host}
        s.Show()
        s.ClientName.Tag = 3 : s.Bind()
        Dim msgs = TestDialogs.Answer(Sub() s.btnSubmit.PerformClick())
        s.Close()
        Assert.Equal("请选择要勾兑的报损记录。", msgs.Single().Trim())
        Assert.Equal(n, CInt(Scalar("select count(*) from LossCheck_Form")))
    End Sub

    <Fact>
    Public Sub ReversalLowersPaidAndMarksTheLine()
        Dim fid = NewLossCheck(6)
        Dim before = Paid()
        Dim l As New frmLossCheckList With {.MdiParent = Host}
        l.Show()
        l.FormNumber.Text = Scalar("select FormNumber from LossCheck_Form where FID=" & fid).ToString
        l.Search.PerformClick()
        ' 冲票 before any record is opened does nothing.
        l.tlReverse.PerformClick()
        Assert.False(l.tlReverse2.Visible)
        ClickCell(l.Dgv, 0, "FormNumber", dbl:=True)
        l.tlReverse.PerformClick()
        ' The user ticks the line, unticks and ticks it again: the tick, past the first columns, is still in edit
        ' while both grids are rebound.
        MouseCell(l.DgvDetail, 0, "Reverse") : MouseCell(l.DgvDetail, 0, "Reverse") : MouseCell(l.DgvDetail, 0, "Reverse")
        Dim msgs = TestDialogs.Answer(Sub() l.tlReverse2.PerformClick(), DialogResult.Yes)
        Assert.StartsWith("冲票成功", msgs(1))
        Assert.Equal(before - 6, Paid())
        Assert.Equal(1, CInt(Scalar("select bReverse from LossCheck_Detail where FID=" & fid)))
        Assert.Equal(-6D, CDec(Scalar("select TaxSum from LossCheck_Form where RelatedFID=" & fid)))
        Assert.Equal(Drawing.Color.DarkGray, l.DgvDetail.Rows(0).DefaultCellStyle.BackColor)
        ' The reversed line (bReverse 1) ticked again is refused.
        l.DgvDetail.Rows(0).Cells("Reverse").Value = 1
        Assert.Equal("不能对同一笔数据进行重复冲票！", String.Join("|", TestDialogs.Answer(Sub() l.tlReverse2.PerformClick(), DialogResult.Yes)))
        Assert.Equal(1, CInt(Scalar("select count(*) from LossCheck_Form where RelatedFID=" & fid)))
        ' Print type 57 hands the document's lines to the report engine.
        TestDialogs.Answer(Sub() l.tlPrint.PerformClick())
        Assert.Contains("感冒灵颗粒", PrintOut(3))
        l.Close()
    End Sub
End Class
