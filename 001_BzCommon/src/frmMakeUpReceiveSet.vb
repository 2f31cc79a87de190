''' <summary>
''' 补差收款：按供应商列出未收完的采购补差单，勾选并输入收款金额后生成收款单
''' </summary>
''' <remarks></remarks>
Public Class frmMakeUpReceiveSet

    Private Sub frmMakeUpReceiveSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Tag holds the chosen supplier's ClientID, and 0 means none. The first Bind then queries
        ' ClientID 0, and SubmitValidate refuses to save.
        Me.ClientName.Tag = 0
        ' Pay types are loaded only here. InitForm leaves PayTypeID alone, so the chosen pay type
        ' carries over to the next receipt.
        BindPayType()
        Bind()
    End Sub

    Private Sub BindPayType()
        Me.PayTypeID.DataSource = GetDataTable("Select PayTypeID,PayTypeName from PayTypes order by PayTypeID")
        Me.PayTypeID.DisplayMember = "PayTypeName"
        Me.PayTypeID.ValueMember = "PayTypeID"
    End Sub

    '供应商
    Private Sub ClientName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ClientName.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Pressing Enter in a blank box does nothing, not even a rebind.
            If Me.ClientName.Text.Trim = "" Then Exit Sub
            Dim r As DataRow = BzPop.PopClients(Me.ClientName.Text.Trim, ClientTypes.Supplier, False) '弹出供应商
            ' Cancelling the picker clears both the name and the ID. Either way, Bind then reloads
            ' the grid for the current Tag.
            If r Is Nothing Then
                Me.ClientName.Text = ""
                Me.ClientName.Tag = 0
            Else
                Me.ClientName.Text = r("ClientName")
                Me.ClientName.Tag = r("ClientID")
                SendKeys.Send("{TAB}")
            End If
            Bind()
        End If
    End Sub

    Private Sub ClientName_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClientName.LostFocus
        ' A name cleared by hand drops its ID, so a stale supplier cannot be saved. The grid keeps
        ' its rows until the next Bind.
        If Me.ClientName.Text.Trim = "" Then Me.ClientName.Tag = 0
    End Sub

    '该供应商未收完的补差单，TaxTotal 为本次收款金额，默认未收金额
    Public Sub Bind()
        ' Lists the current store's type 110 forms of the chosen supplier that still have a
        ' balance, then resets the total through Count.
        Dim p As New List(Of SqlParameter)
        p.Add(GetSqlParameter("@StoreID", SqlDbType.Int, StoreID))
        p.Add(GetSqlParameter("@ClientID", SqlDbType.Int, Me.ClientName.Tag))
        ' The <>0 test keeps negative balances too. TaxTotal is prefilled with the rounded
        ' balance: a TaxSum of 500 and a TaxPaidSum of 120.5 give 379.50. SubNote and flg start
        ' blank and unticked for the user to fill.
        Dim dt As DataTable = GetDataTableBySQL("Select f.FormNumber,f.SystemDate,f.PurDate,f.TaxSum,IsNull(f.TaxPaidSum,0) as TaxPaidSum,Round(f.TaxSum-IsNull(f.TaxPaidSum,0),2) as TaxTotal,'' as SubNote,0 as flg,f.FID 
            from MakeUp_Form f where f.FormTypeID=110 and f.StoreID=@StoreID and f.ClientID=@ClientID and f.TaxSum-IsNull(f.TaxPaidSum,0)<>0 order by f.FID", p)
        With Me.Dgv
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .DataSource = dt.DefaultView
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False

            Dim c As New DataGridViewTextBoxColumn
            For i As Integer = 0 To dt.Columns.Count - 1
                Select Case dt.Columns(i).ColumnName
                    Case "FormNumber" : .Columns.Add(NewTextColumn("补差单号", "FormNumber", 100, True, "", True, True, False))
                    Case "SystemDate" : .Columns.Add(NewTextColumn("单据日期", "SystemDate", 100, True, "yyyy-MM-dd", True, True, False))
                    Case "PurDate" : .Columns.Add(NewTextColumn("购进日期", "PurDate", 100, True, "yyyy-MM-dd", True, True, False))
                    Case "TaxSum" : .Columns.Add(NewTextColumn("补差金额", "TaxSum", 100, True, "0.00##", True, True, False))
                    Case "TaxPaidSum" : .Columns.Add(NewTextColumn("已收金额", "TaxPaidSum", 100, True, "0.00##", True, True, False))
                    Case "TaxTotal" : .Columns.Add(NewTextColumn("收款金额", "TaxTotal", 100, False, "0.00##", True, True, False))
                    Case "SubNote" : .Columns.Add(NewTextColumn("备注", "SubNote", 200, False, "", True, True, False))
                    Case "flg" : .Columns.Add(NewCheckColumn("确认", "flg", 40, False))
                    Case Else
                        c = New DataGridViewTextBoxColumn
                        c.DataPropertyName = dt.Columns(i).ColumnName
                        c.Name = dt.Columns(i).ColumnName
                        c.Visible = False
                        .Columns.Add(c)
                End Select
            Next
        End With
        SetDgvHeadCenter(Me.Dgv)
        Count()
    End Sub

    '勾选行的收款金额合计
    Public Sub Count()
        ' Sums TaxTotal over the ticked rows, each rounded to cents just as Insert rounds each
        ' line. Insert sends this label as the receipt's TaxSum, so the header and the lines
        ' agree. Ticked rows of 379.5 and 20.25 give 399.75.
        Dim taxSum As Double
        For i As Integer = 0 To Dgv.Rows.Count - 1
            If CNull2(Dgv.Rows(i).Cells("flg").Value, 0) = 1 Then taxSum += Math.Round(CDbl(CNull2(Dgv.Rows(i).Cells("TaxTotal").Value, 0)), 2)
        Next
        Me.lblTaxSum.Text = Format(taxSum, "0.00")
    End Sub

    Private Sub Dgv_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Dgv.CellEndEdit
        If e.ColumnIndex = -1 Or e.RowIndex = -1 Then Exit Sub
        ' Edits in the tick column itself are left as the user set them, so unticking by hand is
        ' not undone. The total is recomputed either way.
        If Dgv.Columns(e.ColumnIndex).Name <> "flg" Then Dgv.Rows(e.RowIndex).Cells("flg").Value = 1 '修改则自动勾选确认
        Count()
    End Sub

    Private Sub Dgv_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Dgv.CurrentCellDirtyStateChanged
        ' A check box change otherwise stays in the editing control until the cell is left.
        ' Committing at once puts the new flg value in the cell for Count and SubmitValidate.
        If Dgv.IsCurrentCellDirty Then
            Dgv.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub Dgv_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Dgv.CellMouseDoubleClick
        If e.RowIndex = -1 Or e.ColumnIndex = -1 Then Exit Sub
        If Dgv.Columns(e.ColumnIndex).Name = "FormNumber" Then
            Dim detailForm As New frmMakeUpDetail
            detailForm.FID = Dgv.Rows(e.RowIndex).Cells("FID").Value
            detailForm.StartPosition = FormStartPosition.CenterScreen
            detailForm.ShowDialog()
        End If
    End Sub

    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        Insert()
    End Sub

    '提交前校验
    Public Function SubmitValidate() As String
        ' Collects every problem, one line each, instead of stopping at the first; an empty result
        ' means Insert may save. A ticked amount need only be nonzero and is not compared with the
        ' balance.
        Dim s As String = ""
        If Me.ClientName.Tag = 0 Then s = s & "请输入供应商信息。" & vbNewLine
        Dim n As Integer = 0
        For i As Integer = 0 To Me.Dgv.RowCount - 1
            If CNull2(Dgv.Rows(i).Cells("flg").Value, 0) = 1 Then
                n += 1
                If CNull2(Dgv.Rows(i).Cells("TaxTotal").Value, 0) = 0 Then s = s & "补差单：" & Dgv.Rows(i).Cells("FormNumber").Value & "-收款金额未输入。" & vbNewLine
            End If
        Next
        If n = 0 Then s = s & "请选择要收款的补差单。" & vbNewLine
        Return s
    End Function

    ''' <summary>
    ''' Validates, then writes in one transaction the receipt header and, for each ticked row, a
    ''' line plus a rise in that form's TaxPaidSum. Any failure rolls all of it back.
    ''' </summary>
    Public Sub Insert()
        Dim s As String = SubmitValidate()
        If s <> "" Then
            Module1.ShowMsg(s) : Exit Sub
        End If
        ' Recomputed so the label, which becomes the header TaxSum below, matches exactly the
        ' ticked rows being written.
        Count()
        Dim fid As Long
        Dim FormNumber As String
        Dim cmd As New SqlCommand
        Dim tran As SqlTransaction = Nothing
        Try
            ' conn is opened here and closed in Finally. Open throws if the connection is already
            ' open, and that error reaches the error message.
            conn.Open()
            tran = conn.BeginTransaction : cmd.Transaction = tran
            cmd.Connection = conn
            With cmd
                '收款单主表
                .CommandType = CommandType.StoredProcedure
                .CommandText = "MakeUp_Form_Insert"
                ' Receipts are type 111, while the forms Bind lists are type 110. RelatedFID is 0
                ' because each receipt line, not the header, points to its make-up form.
                .Parameters.Add("@FormTypeID", SqlDbType.Int).Value = 111
                .Parameters.Add("@RelatedFID", SqlDbType.Int).Value = 0
                .Parameters.Add("@StoreID", SqlDbType.Int).Value = StoreID
                .Parameters.Add("@ClientID", SqlDbType.Int).Value = Me.ClientName.Tag
                .Parameters.Add("@SystemDate", SqlDbType.DateTime).Value = Format(Now.Date, "yyyy-MM-dd")
                .Parameters.Add("@SystemTime", SqlDbType.DateTime).Value = Now
                .Parameters.Add("@CreatorID", SqlDbType.Int).Value = UserID
                .Parameters.Add("@PayTypeID", SqlDbType.Int).Value = CNull2(Me.PayTypeID.SelectedValue, 0)
                .Parameters.Add("@TaxSum", SqlDbType.Money).Value = CDbl(Me.lblTaxSum.Text)
                .Parameters.Add("@Note", SqlDbType.NVarChar, 500).Value = Me.Note.Text.Trim
                ' The procedure hands back the new receipt's FID and number here, and both are
                ' read right after the call.
                .Parameters.Add("@FID", SqlDbType.Int).Direction = ParameterDirection.Output
                .Parameters.Add("@FormNumber", SqlDbType.BigInt).Direction = ParameterDirection.Output
                .ExecuteNonQuery()
                fid = .Parameters("@FID").Value
                FormNumber = .Parameters("@FormNumber").Value.ToString

                For i As Integer = 0 To Dgv.Rows.Count - 1
                    If CNull2(Dgv.Rows(i).Cells("flg").Value, 0) = 1 Then
                        '收款明细，RelatedID 为补差单FID
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "MakeUp_Detail_Insert"
                        ' The command is reused, so Parameters.Clear drops the previous
                        ' statement's parameters; otherwise the header's parameters would go to
                        ' the detail procedure.
                        .Parameters.Clear()
                        .Parameters.Add("@DetailID", SqlDbType.Int).Direction = ParameterDirection.Output
                        .Parameters.Add("@FID", SqlDbType.Int).Value = fid
                        .Parameters.Add("@RelatedID", SqlDbType.Int).Value = Dgv.Rows(i).Cells("FID").Value
                        .Parameters.Add("@TaxTotal", SqlDbType.Money).Value = Math.Round(CDbl(Dgv.Rows(i).Cells("TaxTotal").Value), 2)
                        .Parameters.Add("@SubNote", SqlDbType.NVarChar, 50).Value = CNull(Dgv.Rows(i).Cells("SubNote").Value, "")
                        .Parameters.Add("@bReverse", SqlDbType.TinyInt).Value = 0
                        .ExecuteNonQuery()
                        .CommandType = CommandType.Text
                        ' Adds to the paid sum instead of setting it, so receipts accumulate:
                        ' 120.50 already paid plus 379.50 makes 500, the balance reaches 0, and
                        ' Bind stops listing the form.
                        .CommandText = "Update MakeUp_Form Set TaxPaidSum=IsNull(TaxPaidSum,0)+@PaySum where FID=@FID " '已回款
                        .Parameters.Clear()
                        .Parameters.Add("@FID", SqlDbType.Int).Value = Dgv.Rows(i).Cells("FID").Value
                        .Parameters.Add("@PaySum", SqlDbType.Money).Value = Math.Round(CDbl(Dgv.Rows(i).Cells("TaxTotal").Value), 2)
                        .ExecuteNonQuery()
                    End If
                Next
            End With
            tran.Commit()
        Catch ex As Exception
            ' Rollback discards everything written so far. Exit Sub skips the success message, and
            ' Finally still runs.
            If tran IsNot Nothing Then tran.Rollback()
            ShowErr(ex.Message) : Exit Sub
        Finally
            conn.Close() : cmd.Dispose()
            If tran IsNot Nothing Then tran.Dispose()
        End Try

        Module1.ShowMsg("补差收款成功！单据编号" & FormNumber)
        InitForm()
    End Sub

    '初始化
    Private Sub InitForm()
        ' Reloads with ClientID 0, so the forms just paid disappear from the grid.
        Me.ClientName.Tag = 0 : Me.ClientName.Text = ""
        Me.Note.Text = "" : Me.lblTaxSum.Text = Format(0, "0.00")
        Bind()
    End Sub

End Class
