''' <summary>
''' 报损勾兑-新建：按供应商列出有报损的入库明细，勾选并输入收款金额后生成报损勾兑单
''' </summary>
''' <remarks></remarks>
Public Class frmLossCheckSet

    Private Sub frmLossCheckSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Tag holds the chosen supplier's ClientID, and 0 means none is chosen; SubmitValidate
        ' refuses to save while it is 0, and Bind then asks for ClientID 0.
        Me.ClientName.Tag = 0
        Me.PayDate.Value = Now.Date
        ' The pay type combo shows PayTypeName and gives PayTypeID as SelectedValue, which Insert
        ' passes as @PayTypeID.
        Me.PayTypeID.DataSource = BzSQL.GetDataTable("Select PayTypeID,PayTypeName from PayTypes order by PayTypeID")
        Me.PayTypeID.DisplayMember = "PayTypeName"
        Me.PayTypeID.ValueMember = "PayTypeID"
        ' The grid is built once at load so its columns exist before any supplier is picked.
        Bind()
    End Sub

    '供应商
    Private Sub ClientName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ClientName.KeyDown
        If e.KeyCode = Keys.Enter Then
            If Me.ClientName.Text.Trim = "" Then Exit Sub
            ' PopClients resolves the typed text to one supplier row, or Nothing when none is
            ' taken.
            Dim r As DataRow = BzPop.PopClients(Me.ClientName.Text.Trim, BzPop.ClientTypes.Supplier, False)
            If r Is Nothing Then
                ' A failed lookup clears both the text and the Tag, so a stale ClientID can't
                ' outlive the name.
                Me.ClientName.Text = ""
                Me.ClientName.Tag = 0
            Else
                Me.ClientName.Text = r("ClientName")
                Me.ClientName.Tag = r("ClientID")
                ' Tab moves focus on from the name box once a supplier is set.
                SendKeys.Send("{TAB}")
            End If
            ' The grid is rebound on each Enter, found or not, so it always lists the details of
            ' the current Tag.
            Bind()
        End If
    End Sub

    Private Sub ClientName_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClientName.LostFocus
        ' Emptying the box by hand also drops the ClientID, so validation sees that no supplier is
        ' chosen.
        If Me.ClientName.Text.Trim = "" Then Me.ClientName.Tag = 0
    End Sub

    '该供应商有报损（Quantity2<>Quantity）且未收完的入库明细；TaxTotal 为本次收款金额，默认未收金额
    Public Sub Bind()
        Dim p As New List(Of SqlParameter)
        p.Add(BzSQL.GetSqlParameter("@StoreID", SqlDbType.Int, Module1.StoreID))
        p.Add(BzSQL.GetSqlParameter("@ClientID", SqlDbType.Int, Me.ClientName.Tag))
        ' Both amounts come from the same rounded loss, (Quantity2-Quantity)*CostPrice. For
        ' example, Quantity2 10, Quantity 8 and CostPrice 3.5 give a loss of 7.00, so LossTotal
        ' shows -7.00. With 2.00 already paid, TaxTotal starts at 5.00, the part still unpaid.
        ' Rows whose remainder is 0 are left out, so fully paid details drop from the list.
        Dim dt As DataTable = BzSQL.GetDataTableBySQL("Select f.DetailID as RelatedID,s.SystemDate,s.FormNumber,p.PCode,p.PName,p.Model,p.FromPlace,p.BaseUnit,p.UnitType," & vbCrLf &
            "0-Round((f.Quantity2-f.Quantity)*cp.CostPrice,2) as LossTotal,IsNull(f.PaidTaxTotal,0) as PaidTaxTotal," & vbCrLf &
            "Round((f.Quantity2-f.Quantity)*cp.CostPrice,2)-IsNull(f.PaidTaxTotal,0) as TaxTotal,'' as SubNote,0 as flg,f.PBID,p.PuRate" & vbCrLf &
            "from StockDetail f join CostPrices cp on f.CostID=cp.CostID join Stock s on f.StockID=s.StockID" & vbCrLf &
            "join ProductBatches pb on f.PBID=pb.PBID join Products p on pb.PID=p.PID" & vbCrLf &
            "where s.StoreID=@StoreID and s.ClientID=@ClientID and f.Quantity2<>f.Quantity" & vbCrLf &
            "and Round((f.Quantity2-f.Quantity)*cp.CostPrice,2)-IsNull(f.PaidTaxTotal,0)<>0 order by f.DetailID", p)
        With Dgv
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            ' With AutoGenerateColumns off, each column added below binds by its name to the query
            ' column of that name.
            .DataSource = dt.DefaultView
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False
            Dim acolumn As New DataGridViewTextBoxColumn()
            ' Columns follow the query's column order. Columns without a case of their own, such
            ' as PBID and PuRate, are added hidden because Insert reads them by cell name.
            For i As Integer = 0 To dt.Columns.Count - 1
                Select Case dt.Columns(i).ColumnName
                    Case "RelatedID" : .Columns.Add(BzDgv.NewTextColumn("报损ID", "RelatedID", 80, True, "", True, True, False))
                    Case "FormNumber" : .Columns.Add(BzDgv.NewTextColumn("单据编号", "FormNumber", 100, True, "", True, True, False))
                    Case "SystemDate" : .Columns.Add(BzDgv.NewTextColumn("单据日期", "SystemDate", 100, True, "yyyy-MM-dd", True, True, False))
                    Case "PCode" : .Columns.Add(BzDgv.NewTextColumn("商品编码", "PCode", 70, True, "", True, True, False))
                    Case "PName" : .Columns.Add(BzDgv.NewTextColumn("商品名称", "PName", 160, True, "", True, True, False))
                    Case "Model" : .Columns.Add(BzDgv.NewTextColumn("规格", "Model", 60, True, "", True, True, False))
                    Case "FromPlace" : .Columns.Add(BzDgv.NewTextColumn("生产厂商", "FromPlace", 120, True, "", True, True, False))
                    Case "LossTotal" : .Columns.Add(BzDgv.NewTextColumn("报损金额", "LossTotal", 100, True, "0.00##", True, True, False))
                    Case "PaidTaxTotal" : .Columns.Add(BzDgv.NewTextColumn("已收金额", "PaidTaxTotal", 100, True, "0.00##", True, True, False))
                    ' TaxTotal, SubNote and flg are the only columns left editable.
                    Case "TaxTotal" : .Columns.Add(BzDgv.NewTextColumn("收款金额", "TaxTotal", 100, False, "0.00##", True, True, False))
                    Case "SubNote" : .Columns.Add(BzDgv.NewTextColumn("备注", "SubNote", 200, False, "", True, True, False))
                    Case "flg" : .Columns.Add(BzDgv.NewCheckColumn("确认", "flg", 40, False))
                    Case Else
                        acolumn = New DataGridViewTextBoxColumn()
                        acolumn.DataPropertyName = dt.Columns(i).ColumnName
                        acolumn.Name = dt.Columns(i).ColumnName
                        acolumn.Visible = False
                        .Columns.Add(acolumn)
                End Select
            Next
        End With
        BzDgv.SetDgvHeadCenter(Dgv)
        ' Every row comes back unticked (flg 0), so the total is reset to 0.00 after each rebind.
        Count()
    End Sub

    '勾选行的收款金额合计
    Public Sub Count()
        Dim taxSum As Double
        For i As Integer = 0 To Dgv.Rows.Count - 1
            ' A tick is stored as 1 by the check column. CNull2 turns a blank or non-numeric cell
            ' into 0, so such a row adds nothing.
            If Module1.CNull2(Dgv.Rows(i).Cells("flg").Value, 0) = 1 Then taxSum += Module1.CNull2(Dgv.Rows(i).Cells("TaxTotal").Value, 0)
        Next
        Me.lblTaxSum.Text = Format(taxSum, "0.00")
    End Sub

    Private Sub Dgv_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles Dgv.CellEndEdit
        ' A header cell gives index -1 and has no row to tick.
        If e.ColumnIndex = -1 Or e.RowIndex = -1 Then Exit Sub
        ' Editing an amount or note ticks the row, so the entered value is counted and saved
        ' without a separate click.
        If Dgv.Columns(e.ColumnIndex).Name <> "flg" Then Dgv.Rows(e.RowIndex).Cells("flg").Value = 1 '修改则自动勾选确认
        Count()
    End Sub

    ''' <summary>
    ''' Committing at once pushes a click or keystroke into the bound row, so Count and Insert read
    ''' the new value instead of the one in the editor.
    ''' </summary>
    Private Sub Dgv_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles Dgv.CurrentCellDirtyStateChanged
        If Dgv.IsCurrentCellDirty Then
            Dgv.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub btnSubmit_Click(sender As Object, e As EventArgs) Handles btnSubmit.Click
        Insert()
    End Sub

    '提交前校验
    Public Function SubmitValidate() As String
        ' Each problem found adds its own line. An empty result means the form may be saved.
        Dim s As String = ""
        If Me.ClientName.Tag = 0 Then s = s & "请输入供应商信息。" & vbNewLine
        Dim n As Integer = 0
        For i As Integer = 0 To Dgv.RowCount - 1
            If Module1.CNull2(Dgv.Rows(i).Cells("flg").Value, 0) = 1 Then
                n += 1
                ' A ticked row with a zero or non-numeric amount is refused, since it would write
                ' a detail with no payment.
                If Module1.CNull2(Dgv.Rows(i).Cells("TaxTotal").Value, 0) = 0 Then s = s & "商品：" & Dgv.Rows(i).Cells("PName").Value & "-收款金额未输入。" & vbNewLine
            End If
        Next
        If n = 0 Then s = s & "请选择要勾兑的报损记录。" & vbNewLine
        Return s
    End Function

    Public Sub Insert()
        Dim s As String = SubmitValidate()
        If s <> "" Then Module1.ShowMsg(s) : Exit Sub
        Dim TaxSum As Double = 0, NoTaxSum As Double = 0
        For i As Integer = 0 To Dgv.RowCount - 1
            If Module1.CNull2(Dgv.Rows(i).Cells("flg").Value, 0) = 1 Then
                ' Each row is rounded before summing, the same way as its detail row below, so the
                ' header totals equal the sum of the saved details.
                TaxSum += Math.Round(CDbl(Dgv.Rows(i).Cells("TaxTotal").Value), 2)
                ' The net amount strips the row's PuRate percentage. For example, 113.00 at PuRate
                ' 13 gives 113/1.13 = 100.00.
                NoTaxSum += Math.Round(Dgv.Rows(i).Cells("TaxTotal").Value / (1 + Dgv.Rows(i).Cells("PuRate").Value / 100), 2)
            End If
        Next
        Dim myCom As New SqlCommand
        Dim transact As SqlTransaction = Nothing
        Dim logFormNumber As Long
        Try
            ' All inserts and updates share one transaction on the shared connection, so a failure
            ' in any row rolls back the whole form.
            Module1.conn.Open()
            transact = Module1.conn.BeginTransaction
            myCom.Connection = Module1.conn
            myCom.Transaction = transact
            myCom.CommandType = CommandType.StoredProcedure
            myCom.CommandText = "LossCheck_Form_Insert"
            myCom.Parameters.Add("@FormTypeID", SqlDbType.Int).Value = 111
            myCom.Parameters.Add("@RelatedFID", SqlDbType.Int).Value = 0
            myCom.Parameters.Add("@StoreID", SqlDbType.Int).Value = Module1.StoreID
            myCom.Parameters.Add("@ClientID", SqlDbType.Int).Value = Me.ClientName.Tag
            myCom.Parameters.Add("@SystemDate", SqlDbType.DateTime).Value = Format(Now.Date, "yyyy-MM-dd")
            myCom.Parameters.Add("@SystemTime", SqlDbType.DateTime).Value = Now
            myCom.Parameters.Add("@CreatorID", SqlDbType.Int).Value = Module1.UserID
            myCom.Parameters.Add("@PayTypeID", SqlDbType.Int).Value = Module1.CNull2(Me.PayTypeID.SelectedValue, 0)
            myCom.Parameters.Add("@PayDate", SqlDbType.DateTime).Value = Me.PayDate.Value.Date
            myCom.Parameters.Add("@TaxSum", SqlDbType.Money).Value = TaxSum
            myCom.Parameters.Add("@NoTaxSum", SqlDbType.Money).Value = NoTaxSum
            myCom.Parameters.Add("@FID", SqlDbType.Int).Direction = ParameterDirection.Output
            myCom.Parameters.Add("@FormNumber", SqlDbType.BigInt).Direction = ParameterDirection.Output
            ' The procedure returns the new form's FID, which ties the details to the form, and
            ' its FormNumber, which is shown to the user.
            myCom.ExecuteNonQuery()
            Dim currFID As Integer = CInt(myCom.Parameters("@FID").Value)
            logFormNumber = CLng(myCom.Parameters("@FormNumber").Value)
            For i As Integer = 0 To Dgv.Rows.Count - 1
                If Module1.CNull2(Dgv.Rows(i).Cells("flg").Value, 0) = 1 Then
                    myCom.CommandType = CommandType.StoredProcedure
                    myCom.CommandText = "LossCheck_Detail_Insert"
                    ' The same command object is reused for each statement, so its parameters are
                    ' cleared before each new set.
                    myCom.Parameters.Clear()
                    myCom.Parameters.Add("@DetailID", SqlDbType.Int).Direction = ParameterDirection.Output
                    myCom.Parameters.Add("@FID", SqlDbType.Int).Value = currFID
                    myCom.Parameters.Add("@PBID", SqlDbType.Int).Value = Dgv.Rows(i).Cells("PBID").Value
                    myCom.Parameters.Add("@RelatedID", SqlDbType.Int).Value = Dgv.Rows(i).Cells("RelatedID").Value
                    myCom.Parameters.Add("@TaxTotal", SqlDbType.Money).Value = Math.Round(CDbl(Dgv.Rows(i).Cells("TaxTotal").Value), 2)
                    myCom.Parameters.Add("@NoTaxTotal", SqlDbType.Money).Value = Math.Round(Dgv.Rows(i).Cells("TaxTotal").Value / (1 + Dgv.Rows(i).Cells("PuRate").Value / 100), 2)
                    myCom.Parameters.Add("@SubNote", SqlDbType.NVarChar, 50).Value = Module1.CNull(Dgv.Rows(i).Cells("SubNote").Value, "")
                    myCom.Parameters.Add("@bReverse", SqlDbType.TinyInt).Value = 0
                    myCom.ExecuteNonQuery()
                    '入库明细已收金额
                    myCom.CommandType = CommandType.Text
                    ' The amount received is added to the stock detail's PaidTaxTotal. A later
                    ' Bind then shows a smaller remainder, or drops the row once nothing is left.
                    myCom.CommandText = "Update StockDetail Set PaidTaxTotal=IsNull(PaidTaxTotal,0)+@PaySum where DetailID=@DetailID "
                    myCom.Parameters.Clear()
                    myCom.Parameters.Add("@DetailID", SqlDbType.Int).Value = Dgv.Rows(i).Cells("RelatedID").Value
                    myCom.Parameters.Add("@PaySum", SqlDbType.Money).Value = Math.Round(CDbl(Dgv.Rows(i).Cells("TaxTotal").Value), 2)
                    myCom.ExecuteNonQuery()
                End If
            Next
            transact.Commit()
        Catch ex As Exception
            ' On error, nothing from this save is kept. Exit Sub still runs Finally, which closes
            ' the shared connection.
            If transact IsNot Nothing Then transact.Rollback()
            Module1.ShowErr(ex.Message)
            Exit Sub
        Finally
            Module1.conn.Close()
            myCom.Dispose()
            If transact IsNot Nothing Then transact.Dispose()
        End Try
        Module1.ShowMsg("报损勾兑成功，单据编号为：" & logFormNumber)
        ' After a save the supplier is cleared, and Bind lists an empty grid for ClientID 0.
        Me.ClientName.Tag = 0 : Me.ClientName.Text = ""
        Bind()
    End Sub
End Class
