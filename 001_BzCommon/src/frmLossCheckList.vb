' Lists the loss-check forms for the current store and lets the user open one form's lines and
' reverse chosen lines. Bind runs a stored procedure with the filter fields and rebuilds the
' master grid. Double-clicking a master row stores that row's FID in DgvDetail.Tag, which
' BindDetail, printing and reversal all read as the selected form. Reversal takes two steps.
' tlReverse reveals the tick column and a second button, then tlReverse2 checks the ticks, writes
' a negated copy of the form and its ticked lines in one transaction, and reloads both grids.
Imports System.Data.SqlClient

Public Class frmLossCheckList
    Public Delegate Sub TransfDelegate(ByVal NewF As Form, ByVal FName As String)
    Public Event OpenNew As TransfDelegate

    Private Sub frmLossCheckList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A Tag of 0 means no form has been opened yet; every later detail query and print uses
        ' this Tag as the form ID.
        DgvDetail.Tag = 0
        StartDate.Value = Now.Date
        EndDate.Value = Now.Date
        ' Both dates start at today, so the first load shows only today's forms.
        Bind()
        ' The confirm-reverse button stays hidden until tlReverse has exposed the tick column.
        tlReverse2.Visible = False
        tlPrint.Enabled = True
        tlReverse.Enabled = True
    End Sub

    Private Sub ClientName_KeyDown(sender As Object, e As KeyEventArgs) Handles ClientName.KeyDown
        If e.KeyCode = Keys.Enter Then
            If ClientName.Text.Trim <> String.Empty Then
                ' Enter with non-empty text opens the supplier lookup. If nothing is chosen, the
                ' box is cleared and the Tag reset to 0. If a supplier is chosen, its ID goes to
                ' the Tag and focus moves to the next control.
                Dim OneRow As DataRow = BzPop.PopClients(ClientName.Text.Trim, BzPop.ClientTypes.Supplier, False)
                If OneRow Is Nothing Then
                    ClientName.Text = ""
                    ClientName.Tag = 0
                Else
                    ClientName.Text = CStr(OneRow("ClientName"))
                    ClientName.Tag = OneRow("ClientID")
                    SendKeys.Send("{TAB}")
                End If
            End If
        End If
    End Sub
    Private Sub ClientName_LostFocus(sender As Object, e As EventArgs) Handles ClientName.LostFocus
        ' Keeps the Tag at 0 whenever the box is emptied by hand. Bind itself sends the box's
        ' text, not this Tag.
        If ClientName.Text.Trim = String.Empty Then ClientName.Tag = 0
    End Sub

    Private Sub AddNew_Click(sender As Object, e As EventArgs) Handles AddNew.Click
        ' Opens the entry form in the same MDI parent at the same size, then closes this list.
        Dim FrmNew As New frmLossCheckSet() With {.MdiParent = Me.MdiParent, .Width = Me.Width, .Height = Me.Height}
        FrmNew.Show()
        Me.Close()
    End Sub

    Private Sub Search_Click(sender As Object, e As EventArgs) Handles Search.Click
        Bind()
    End Sub

    ''' <summary>
    ''' Reloads the master grid from LossCheckList_Get. The columns are rebuilt on every call, so
    ''' repeated searches never stack duplicate columns.
    ''' </summary>
    Public Sub Bind()
        Dim myParas As New List(Of SqlParameter)
        myParas.Add(BzSQL.GetSqlParameter("@StartDate", SqlDbType.DateTime, StartDate.Value))
        myParas.Add(BzSQL.GetSqlParameter("@EndDate", SqlDbType.DateTime, EndDate.Value))
        myParas.Add(BzSQL.GetSqlParameter("@StoreID", SqlDbType.Int, Module1.StoreID))
        myParas.Add(BzSQL.GetSqlParameter("@ClientCode", SqlDbType.NVarChar, 50, ClientName.Text.Trim))
        myParas.Add(BzSQL.GetSqlParameter("@FormNumber", SqlDbType.NVarChar, 50, Me.FormNumber.Text.Trim))
        myParas.Add(BzSQL.GetSqlParameter("@PCode", SqlDbType.NVarChar, 50, Me.PName.Text.Trim))
        Dim MyTable = BzSQL.GetDataTableByProcedure("LossCheckList_Get ", myParas)
        ' TaxSum is totalled across every returned row into a new row built from the same schema.
        Dim SumRow As DataRow = MyTable.NewRow
        SumRow("ClientName") = "合计"
        SumRow("TaxSum") = 0
        For iRow As Integer = 0 To MyTable.Rows.Count - 1
            SumRow("TaxSum") += MyTable.Rows(iRow)("TaxSum")
        Next

        With Dgv
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToOrderColumns = False
            .AllowUserToDeleteRows = True
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .DataSource = MyTable.DefaultView
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False
            Dim acolumn As New DataGridViewTextBoxColumn()
            For i As Integer = 0 To MyTable.Columns.Count - 1
                Select Case MyTable.Columns(i).ColumnName
                    Case "ClientCode"
                        .Columns.Add(BzDgv.NewTextColumn("供应商编码", "ClientCode", 80, True, "", True, True, False))
                    Case "ClientName"
                        .Columns.Add(BzDgv.NewTextColumn("供应商名称", "ClientName", 220, True, "", True, True, False))
                    Case "FormNumber"
                        .Columns.Add(BzDgv.NewTextColumn("单据编号", "FormNumber", 80, True, "", True, True, False))
                    Case "UserName"
                        .Columns.Add(BzDgv.NewTextColumn("制单人", "UserName", 80, True, "", True, True, False))
                    Case "SystemDate"
                        .Columns.Add(BzDgv.NewTextColumn("单据日期", "SystemDate", 80, True, "yyyy-MM-dd", True, True, False))
                    Case "PayDate"
                        .Columns.Add(BzDgv.NewTextColumn("付款日期", "PayDate", 80, True, "yyyy-MM-dd", True, True, False))
                    Case "PayTypeName"
                        .Columns.Add(BzDgv.NewTextColumn("收款方式", "PayTypeName", 100, True, "", True, True, False))
                    Case "TaxSum"
                        .Columns.Add(BzDgv.NewTextColumn("金额", "TaxSum", 80, True, "0.00##", True, True, False))

                    ' Any result column not named above is still added, hidden, so code can read
                    ' it by name; the double-click handler needs the hidden FID column.
                    Case Else
                        acolumn = New DataGridViewTextBoxColumn()
                        acolumn.DataPropertyName = MyTable.Columns(i).ColumnName
                        acolumn.Name = MyTable.Columns(i).ColumnName
                        acolumn.Visible = False
                        .Columns.Add(acolumn)
                End Select
            Next
        End With
        BzDgv.SetDgvHeadCenter(Dgv)
    End Sub

    ''' <summary>
    ''' Loads the lines of the form whose FID is in DgvDetail.Tag and resets the reversal UI to its
    ''' initial state. LossTotal is the cost value of the quantity difference, negated. For example,
    ''' Quantity2 10, Quantity 8 and CostPrice 3.5 give 0 - Round(2 * 3.5, 2) = -7.00. bReverse is
    ''' read through IsNull so it is never null, and Reverse is a constant 0 that serves as the
    ''' user's tick column.
    ''' </summary>
    Public Sub BindDetail()
        tlPrint.Enabled = True
        tlReverse.Enabled = True
        tlReverse2.Visible = False
        Dim strSQL As String = "Select fd.RelatedID,s.SystemDate,s.FormNumber,p.PCode,p.PName," & vbCrLf &
            "    p.Model,p.FromPlace,p.BaseUnit,p.UnitType,0-Round((f.Quantity2-f.Quantity)*cp.CostPrice,2) as LossTotal," & vbCrLf &
            "fd.TaxTotal,fd.NoTaxTotal," & vbCrLf &
            "fd.SubNote,IsNull(fd.bReverse,0)as bReverse,0 Reverse,fd.DetailID,fd.PBID" & vbCrLf &
            "from LossCheck_Detail fd " & vbCrLf &
            "            join StockDetail f on fd.RelatedID =f.DetailID  " & vbCrLf &
            "            join CostPrices cp on f.CostID=cp.CostID" & vbCrLf &
            "Join Stock s on f.StockID=s.StockID" & vbCrLf &
            "            join ProductBatches pb on f.PBID=pb.PBID join Products p on pb.PID=p.PID where fd.FID=@FID"
        Dim myParas As New List(Of SqlParameter)
        myParas.Add(BzSQL.GetSqlParameter("@FID", SqlDbType.Int, DgvDetail.Tag))
        Dim myTable = BzSQL.GetDataTableBySQL(strSQL, myParas)
        With DgvDetail
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToOrderColumns = False
            .AllowUserToDeleteRows = True
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .DataSource = myTable.DefaultView
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False
            Dim acolumn As New DataGridViewTextBoxColumn()
            For i As Integer = 0 To myTable.Columns.Count - 1
                Select Case myTable.Columns(i).ColumnName
                    Case "RelatedID"
                        .Columns.Add(BzDgv.NewTextColumn("报损ID", "RelatedID", 80, True, "", True, True, False))
                    Case "FormNumber"
                        .Columns.Add(BzDgv.NewTextColumn("单据编号", "FormNumber", 100, True, "", True, True, False))
                    Case "SystemDate"
                        .Columns.Add(BzDgv.NewTextColumn("单据日期", "SystemDate", 100, True, "yyyy-MM-dd", True, True, False))
                    Case "PCode"
                        .Columns.Add(BzDgv.NewTextColumn("商品编码", "PCode", 70, True, "", True, True, False))
                    Case "PName"
                        .Columns.Add(BzDgv.NewTextColumn("商品名称", "PName", 160, True, "", True, True, False))
                    Case "Model"
                        .Columns.Add(BzDgv.NewTextColumn("规格", "Model", 60, True, "", True, True, False))
                    Case "FromPlace"
                        .Columns.Add(BzDgv.NewTextColumn("生产厂商", "FromPlace", 120, True, "", True, True, False))
                    Case "LossTotal"
                        .Columns.Add(BzDgv.NewTextColumn("报损金额", "LossTotal", 100, True, "0.00##", True, True, False))
                    Case "TaxTotal"
                        .Columns.Add(BzDgv.NewTextColumn("收款金额", "TaxTotal", 100, True, "0.00##", True, True, False))
                    Case "SubNote"
                        .Columns.Add(BzDgv.NewTextColumn("备注", "SubNote", 200, True, "", True, True, False))
                    Case "Reverse"
                        .Columns.Add(BzDgv.NewCheckColumn("冲票", "Reverse", 40, False))
                    ' RelatedID, NoTaxTotal, bReverse, DetailID and PBID fall through to here as
                    ' hidden columns, and tlReverse2 reads each of them by name.
                    Case Else
                        acolumn = New DataGridViewTextBoxColumn()
                        acolumn.DataPropertyName = myTable.Columns(i).ColumnName
                        acolumn.Name = myTable.Columns(i).ColumnName
                        acolumn.Visible = False
                        .Columns.Add(acolumn)
                End Select
            Next
        End With
        BzDgv.SetDgvHeadCenter(DgvDetail)
        ' The tick column stays hidden until the user chooses to reverse.
        DgvDetail.Columns("Reverse").Visible = False
        For i As Integer = 0 To DgvDetail.Rows.Count - 1
            ' Lines already reversed are greyed out so the user can see them; tlReverse2 also
            ' refuses to reverse them again.
            If CBool(DgvDetail.Rows(i).Cells("bReverse").Value) = True Then DgvDetail.Rows(i).DefaultCellStyle.BackColor = Color.DarkGray
        Next
    End Sub

    Private Sub Dgv_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles Dgv.CellMouseDoubleClick
        ' A double-click on a header or row header reports index -1 and is ignored.
        If e.RowIndex = -1 Or e.ColumnIndex = -1 Then Exit Sub
        ' Selecting a master row only sets the Tag and loads its lines; nothing is written.
        DgvDetail.Tag = Dgv.CurrentRow.Cells("FID").Value
        BindDetail()
    End Sub

    Private Sub tlReverse_Click(sender As Object, e As EventArgs) Handles tlReverse.Click
        ' Before a record is double-clicked the detail grid has no columns, so there is nothing to reverse.
        If Not DgvDetail.Columns.Contains("Reverse") Then Exit Sub
        tlReverse2.Visible = True
        DgvDetail.Columns("Reverse").Visible = True
        DgvDetail.Columns("Reverse").ReadOnly = False
    End Sub

    ''' <summary>
    ''' Adds up TaxTotal over the ticked detail rows. For example, ticks on rows with 100 and 50
    ''' return 150, which tlReverse2 sends negated as -150.
    ''' </summary>
    Public Function GetSum() As Object
        Dim TaxSum As Double = 0
        For j As Integer = 0 To DgvDetail.RowCount - 1
            If DgvDetail.Rows(j).Cells("Reverse").Value = 1 Then
                TaxSum += DgvDetail.Rows(j).Cells("TaxTotal").Value
            End If
        Next
        Return TaxSum
    End Function
    Public Function GetNoSum() As Object
        Dim NoTaxSum As Double = 0
        For j As Integer = 0 To DgvDetail.RowCount - 1
            If DgvDetail.Rows(j).Cells("Reverse").Value = 1 Then
                NoTaxSum += DgvDetail.Rows(j).Cells("NoTaxTotal").Value
            End If
        Next
        Return NoTaxSum
    End Function
    ''' <summary>
    ''' Before anything is written, the loop rejects the whole action if any ticked row is already
    ''' reversed. It also records whether at least one row is ticked.
    ''' </summary>
    Private Sub tlReverse2_Click(sender As Object, e As EventArgs) Handles tlReverse2.Click
        Dim anyTicked As Integer
        For gi As Integer = 0 To DgvDetail.RowCount - 1
            If Module1.CNull2(DgvDetail.Rows(gi).Cells("Reverse").Value, 0) = 1 Then anyTicked = 1
            If CBool(DgvDetail.Rows(gi).Cells("bReverse").Value) = True _
                And Module1.CNull2(DgvDetail.Rows(gi).Cells("Reverse").Value, 0) = 1 Then
                Module1.ShowMsg("不能对同一笔数据进行重复冲票！")
                Exit Sub
            End If
        Next
        If anyTicked = 0 Then BzMsg.ShowMsg("请选择要冲票的记录。") : Exit Sub
        ' Nothing reaches the database unless the user confirms.
        If Module1.ShowAsk("确定要冲票？") = False Then Exit Sub
        Dim tbParas As New List(Of SqlParameter)
        tbParas.Add(BzSQL.GetSqlParameter("@FID", SqlDbType.Int, DgvDetail.Tag))
        ' The original form header supplies store, supplier, pay type and pay date to the new
        ' reversal form. Row 0 is read without a count check.
        Dim tb = BzSQL.GetDataTableBySQL("Select * from LossCheck_Form where FID=@FID", tbParas)
        Dim myCom As New SqlCommand
        Dim transact As SqlTransaction = Nothing
        Dim logFormNumber As Long
        Try
            Module1.conn.Open()
            ' The header insert, every line insert and both updates share this transaction, so a
            ' failure anywhere leaves no partial reversal.
            transact = Module1.conn.BeginTransaction
            myCom.Connection = Module1.conn
            myCom.Transaction = transact
            myCom.CommandType = CommandType.StoredProcedure
            myCom.CommandText = "LossCheck_Form_Insert"
            myCom.Parameters.Add("@FormTypeID", SqlDbType.Int).Value = 111
            myCom.Parameters.Add("@RelatedFID", SqlDbType.Int).Value = DgvDetail.Tag
            myCom.Parameters.Add("@StoreID", SqlDbType.Int).Value = tb.Rows(0)("StoreID")
            myCom.Parameters.Add("@ClientID", SqlDbType.Int).Value = tb.Rows(0)("ClientID")
            ' The form date carries no time; the exact moment goes in @SystemTime.
            myCom.Parameters.Add("@SystemDate", SqlDbType.DateTime).Value = Format(Now.Date, "yyyy-MM-dd")
            myCom.Parameters.Add("@SystemTime", SqlDbType.DateTime).Value = Now
            myCom.Parameters.Add("@CreatorID", SqlDbType.Int).Value = Module1.UserID
            myCom.Parameters.Add("@PayTypeID", SqlDbType.Int).Value = tb.Rows(0)("PayTypeID")
            myCom.Parameters.Add("@PayDate", SqlDbType.DateTime).Value = tb.Rows(0)("PayDate")
            ' The reversal header carries the negated totals of the ticked lines.
            myCom.Parameters.Add("@TaxSum", SqlDbType.Money).Value = 0 - GetSum()
            myCom.Parameters.Add("@NoTaxSum", SqlDbType.Money).Value = 0 - GetNoSum()
            myCom.Parameters.Add("@FID", SqlDbType.Int).Direction = ParameterDirection.Output
            myCom.Parameters.Add("@FormNumber", SqlDbType.BigInt).Direction = ParameterDirection.Output
            myCom.ExecuteNonQuery()
            ' The new form's FID and number come back through output parameters, readable only
            ' after ExecuteNonQuery.
            Dim currFID As Integer = CInt(myCom.Parameters("@FID").Value)
            logFormNumber = CLng(myCom.Parameters("@FormNumber").Value)
            For i As Integer = 0 To DgvDetail.Rows.Count - 1
                ' Only ticked rows are processed. Each one gets four steps in order: a negated
                ' line, an adjustment to the stock line, and a flag on the original line.
                If CBool(DgvDetail.Rows(i).Cells("Reverse").Value) Then
                    myCom.CommandType = CommandType.StoredProcedure
                    myCom.CommandText = "LossCheck_Detail_Insert"
                    ' The same command object is reused, so its parameters must be cleared before
                    ' each new statement.
                    myCom.Parameters.Clear()
                    myCom.Parameters.Add("@DetailID", SqlDbType.Int).Direction = ParameterDirection.Output
                    myCom.Parameters.Add("@FID", SqlDbType.Int).Value = currFID
                    myCom.Parameters.Add("@PBID", SqlDbType.Int).Value = DgvDetail.Rows(i).Cells("PBID").Value
                    myCom.Parameters.Add("@RelatedID", SqlDbType.Int).Value = DgvDetail.Rows(i).Cells("RelatedID").Value
                    ' The new line links to the same stock line through RelatedID and PBID, with
                    ' negated amounts and bReverse set to 1.
                    myCom.Parameters.Add("@TaxTotal", SqlDbType.Money).Value = 0 - DgvDetail.Rows(i).Cells("TaxTotal").Value
                    myCom.Parameters.Add("@NoTaxTotal", SqlDbType.Money).Value = 0 - DgvDetail.Rows(i).Cells("NoTaxTotal").Value
                    myCom.Parameters.Add("@SubNote", SqlDbType.NVarChar, 50).Value = ""
                    myCom.Parameters.Add("@bReverse", SqlDbType.TinyInt).Value = 1
                    myCom.ExecuteNonQuery()
                    myCom.CommandType = CommandType.Text
                    ' PaidTaxTotal drops by the reversed amount: a line with TaxTotal 100 adds
                    ' -100. IsNull treats a missing total as 0.
                    myCom.CommandText = "Update StockDetail Set PaidTaxTotal=IsNull(PaidTaxTotal,0)+@PaySum where DetailID=@DetailID "
                    myCom.Parameters.Clear()
                    myCom.Parameters.Add("@DetailID", SqlDbType.Int).Value = DgvDetail.Rows(i).Cells("RelatedID").Value
                    myCom.Parameters.Add("@PaySum", SqlDbType.Money).Value = 0 - DgvDetail.Rows(i).Cells("TaxTotal").Value
                    myCom.ExecuteNonQuery()
                    myCom.CommandType = CommandType.Text
                    ' Flags the original line as reversed, which greys it out on reload and blocks
                    ' a second reversal.
                    myCom.CommandText = "Update LossCheck_Detail Set bReverse=1 where DetailID=@DetailID "
                    myCom.Parameters.Clear()
                    myCom.Parameters.Add("@DetailID", SqlDbType.Int).Value = DgvDetail.Rows(i).Cells("DetailID").Value
                    myCom.ExecuteNonQuery()
                End If
            Next
            transact.Commit()
        Catch ex As Exception
            ' Rollback only runs if the transaction was started; Exit Sub still runs the Finally
            ' block.
            If transact IsNot Nothing Then transact.Rollback()
            Module1.ShowErr(ex.Message)
            Exit Sub
        Finally
            ' The shared connection is closed on both success and failure.
            Module1.conn.Close()
            myCom.Dispose()
            If transact IsNot Nothing Then transact.Dispose()
        End Try
        Module1.ShowMsg("冲票成功，单据编号为：" & logFormNumber)
        ' Both grids are reloaded after the commit, which shows the new form and greys the
        ' reversed lines. BindDetail also hides the tick column and the confirm button again.
        Bind()
        BindDetail()
    End Sub
    Private Sub DgvDetail_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles DgvDetail.CurrentCellDirtyStateChanged
        ' Commits a checkbox change immediately. Otherwise the tick stays pending in the editing
        ' cell, and the loops in tlReverse2, GetSum and GetNoSum would read the old value.
        If DgvDetail.IsCurrentCellDirty Then
            DgvDetail.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub tlPrint_Click(sender As Object, e As EventArgs) Handles tlPrint.Click
        ' Prints the form whose FID is in DgvDetail.Tag, with a print preview.
        BzPrint.MsPrint(57, CLng(DgvDetail.Tag), "显示打印预览")
    End Sub
End Class
