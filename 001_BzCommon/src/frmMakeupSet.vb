' Builds a supplier price-makeup form. Loading fills the product grid in one of two ways. With a
' ContractID, the rows come from the MakeUp_F_Get procedure and the supplier is fixed. Otherwise
' the grid takes its columns from an empty Products query. The supplier box and the PCode cells
' resolve typed text through popup lookups, and Enter moves focus along PCode, Quantity, TaxPrice
' and then the next row. Editing a price, quantity or amount recomputes the related value, and
' Count refreshes the total label. Submit validates, sums the totals with and without tax, and
' writes one header plus one detail per product in a single transaction, then closes or resets the
' form.
Imports System.Data.SqlClient

''' <summary>
''' 采购补差
''' </summary>
''' <remarks></remarks>
Public Class frmMakeupSet
    ''' <summary>
    ''' Nonzero sends Bind down the contract path and locks the supplier. It also makes Insert close
    ''' the form after a successful save. Zero means a free-standing form that is reset after each
    ''' save.
    ''' </summary>
    Public ContractID As Long = 0 '源单流程的合同ID
    ''' <summary>
    ''' Only passed to MakeUp_F_Get as a bit parameter; nothing else in this form reads it.
    ''' </summary>
    Public AlwaysShow As Boolean = False

    Private Sub frmMakeupSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Bind()
        BindCombox(Me.RuleType, "12")
    End Sub

    '供应商
    Private Sub ClientName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ClientName.KeyDown
        ' On Enter, non-blank text opens the supplier popup. A chosen row sets the name and stores
        ' ClientID in Tag, which the rest of the form treats as the selected supplier, with 0
        ' meaning none. No choice clears both.
        If e.KeyCode = Keys.Enter Then
            If Me.ClientName.Text.Trim = "" Then Exit Sub
            Dim r As DataRow = BzPop.PopClients(Me.ClientName.Text.Trim, ClientTypes.Supplier, False) '弹出供应商
            If r Is Nothing Then
                Me.ClientName.Text = ""
                Me.ClientName.Tag = 0
            Else
                Me.ClientName.Text = r("ClientName")
                Me.ClientName.Tag = r("ClientID")
                SendKeys.Send("{TAB}")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clearing the text by hand also resets the id, so SubmitValidate and the grid's Enter check
    ''' see no supplier.
    ''' </summary>
    Private Sub ClientName_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClientName.LostFocus
        If Me.ClientName.Text.Trim = "" Then
            Me.ClientName.Tag = 0
        End If
    End Sub

    Private Sub Bind()
        '获取商品数据
        Dim dtx As DataTable
        ' Table 0 holds the product rows. Table 1 must have at least one row, because Rows(0)
        ' supplies the supplier. The box is then made read-only so the supplier stays the
        ' contract's.
        If ContractID <> 0 Then '源单流程下来的合同
            Dim listParam As New List(Of SqlParameter)
            listParam.Add(GetSqlParameter("ContractID", SqlDbType.Int, Me.ContractID))
            listParam.Add(GetSqlParameter("AlwaysShow", SqlDbType.Bit, Me.AlwaysShow))
            Dim ds As DataSet = GetDataSetByProcedure("MakeUp_F_Get", listParam)

            dtx = ds.Tables(0)
            Me.ClientName.Text = ds.Tables(1).Rows(0)("ClientName")
            Me.ClientName.Tag = ds.Tables(1).Rows(0)("ClientID")
            Me.ClientName.ReadOnly = True
        Else
            ' PuRate is aliased as Quantity, TaxPrice and TaxTotal, so those columns take its
            ' numeric type. RelatedID is the constant 0, matching what manually entered rows get.
            dtx = GetDataTable("Select Convert(nvarchar(20),PCode) as PCode,PName,Model,FromPlace,BaseUnit,UnitType,PuRate ,PuRate as Quantity,PuRate as TaxPrice,PuRate as TaxTotal,PID,0 as RelatedID From Products p where p.PID=0")
        End If
        With Me.Dgv
            ' AutoGenerateColumns is off, so only the columns added below appear. Clearing first
            ' keeps a rebind from InitForm from duplicating them.
            .Columns.Clear() '刚添加上清空
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToDeleteRows = True
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .DataSource = dtx.DefaultView

            .ColumnHeadersDefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]

            Dim c As New DataGridViewTextBoxColumn
            ' Columns follow the DataTable's order. The nine named ones get headers, widths and
            ' formats. Every other column, such as PuRate, PID and RelatedID, is added hidden but
            ' still bound, so later code can read it by name.
            For i As Integer = 0 To dtx.Columns.Count - 1
                Select Case dtx.Columns(i).ColumnName
                    Case "PCode" : .Columns.Add(NewTextColumn("商品编码", "PCode", 80, False, "", True, True, False))
                    Case "PName" : .Columns.Add(NewTextColumn("商品名称", "PName", 160, True, "", True, True, False))
                    Case "Model" : .Columns.Add(NewTextColumn("规格", "Model", 80, True, "", True, True, False))
                    Case "FromPlace" : .Columns.Add(NewTextColumn("生产厂商", "FromPlace", 120, True, "", True, True, False))
                    Case "BaseUnit" : .Columns.Add(NewTextColumn("单位", "BaseUnit", 40, True, "", True, True, False)) '库存单位
                    Case "UnitType" : .Columns.Add(NewTextColumn("剂型", "UnitType", 80, True, "", True, True, False))
                    Case "Quantity" : .Columns.Add(NewTextColumn("数量", "Quantity", 80, False, "0.####", True, True, False))
                    Case "TaxPrice" : .Columns.Add(NewTextColumn("补差价", "TaxPrice", 80, False, "0.####", True, True, False))
                    Case "TaxTotal" : .Columns.Add(NewTextColumn("金额", "TaxTotal", 80, False, "0.####", True, True, False))
                    Case Else
                        c = New DataGridViewTextBoxColumn
                        c.DataPropertyName = dtx.Columns(i).ColumnName
                        c.Name = dtx.Columns(i).ColumnName
                        c.Visible = False
                        .Columns.Add(c)
                End Select
            Next
        End With

        SetDgvHeadCenter(Me.Dgv) '表头设置为居中

        '计算金额
        Count()
    End Sub


    ''' <summary>
    ''' sender is the editing control, so its Text is the value being typed. No grid entry is
    ''' handled until a supplier id is set.
    ''' </summary>
    Private Sub Dgv_EnterPress(ByVal sender As DataGridViewTextBoxEditingControl) Handles Dgv.EnterPress
        If Me.ClientName.Tag = 0 Then
            BzMsg.ShowMsg("请选输入供应商信息！")
            Exit Sub
        End If

        Select Case Dgv.Columns(Dgv.CurrentCell.ColumnIndex).Name
            Case "PCode" '商品编码
                ' Blank codes are ignored. If the popup returns nothing, the row is removed and
                ' focus moves to the PCode cell of the last row.
                If sender.Text = "" Then Exit Sub
                Dim r As DataRow = BzPop.PopProducts(sender.Text, -1, False, False, False, False) '商品编码
                If r Is Nothing Then
                    Dgv.Rows.RemoveAt(Dgv.CurrentRow.Index)
                    Dgv.CurrentCell = Dgv.Rows(Dgv.Rows.Count - 1).Cells("PCode")
                Else
                    ' The chosen product fills the row. PuRate is copied because GetSum and Insert
                    ' use it as a tax percentage, and RelatedID is set to 0. Focus then advances
                    ' to Quantity.
                    sender.Text = r("PCode")
                    Dgv.CurrentRow.Cells("PName").Value = r("PName")
                    Dgv.CurrentRow.Cells("Model").Value = r("Model")
                    Dgv.CurrentRow.Cells("FromPlace").Value = r("FromPlace")
                    Dgv.CurrentRow.Cells("BaseUnit").Value = r("BaseUnit")
                    Dgv.CurrentRow.Cells("PuRate").Value = r("PuRate")
                    Dgv.CurrentRow.Cells("RelatedID").Value = 0
                    '下面根据具体需求显示 
                    Dgv.CurrentRow.Cells("UnitType").Value = r("UnitType")
                    Dgv.CurrentRow.Cells("PID").Value = r("PID")

                    Me.DgvRowChange(Me.Dgv.CurrentCell.RowIndex, Me.Dgv.CurrentCell.ColumnIndex)
                End If
            Case Else 'TaxPrice,Quantity,TaxTotal
                Me.DgvRowChange(Me.Dgv.CurrentCell.RowIndex, Me.Dgv.CurrentCell.ColumnIndex)

        End Select
    End Sub

    'enter 事件 定位当前行
    Public Sub DgvRowChange(ByVal row As Integer, ByVal col As Integer)
        ' Moves focus from PCode to Quantity and from Quantity to TaxPrice. From TaxPrice or
        ' TaxTotal it goes to the PCode cell of the following row. Other columns leave focus where
        ' it is.
        With Me.Dgv
            Select Case .Columns(col).Name 'TaxPrice,Quantity,TaxTotal
                Case "PCode"
                    .CurrentCell = .Rows(row).Cells("Quantity")
                Case "Quantity"
                    .CurrentCell = .Rows(row).Cells("TaxPrice")
                Case "TaxPrice"
                    .CurrentCell = .Rows(row + 1).Cells("PCode")
                Case "TaxTotal"
                    .CurrentCell = .Rows(row + 1).Cells("PCode")
            End Select
        End With
    End Sub

    '立刻handle  CurrentCellDirtyStateChanged 事件，比较下拉事件，立刻触发change事件，解决试用
    Private Sub Dgv_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Dgv.CurrentCellDirtyStateChanged
        If Dgv.IsCurrentCellDirty Then
            Dgv.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub Dgv_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Dgv.CellEndEdit
        ' Editing the price sets TaxTotal to price × quantity rounded to 2 places, for example 2.5
        ' × 4 = 10.00. A DBNull price or quantity leaves the row unchanged.
        If Dgv.Columns(e.ColumnIndex).Name = "TaxPrice" Then '补差价
            If Not IsDBNull(Dgv.CurrentRow.Cells("Quantity").Value) AndAlso Not IsDBNull(Dgv.CurrentRow.Cells("TaxPrice").Value) Then
                Dgv.CurrentRow.Cells("TaxTotal").Value = Math.Round(Dgv.CurrentRow.Cells("TaxPrice").Value * Dgv.CurrentRow.Cells("Quantity").Value, 2)
                Count()
            End If
        ElseIf Dgv.Columns(e.ColumnIndex).Name = "TaxTotal" Then '金额
            ' Editing the amount back-computes the price to 3 places, for example 10 over quantity
            ' 3 gives 3.333. A zero or empty quantity skips this, so there is no division by zero.
            If CNull2(Dgv.CurrentRow.Cells("Quantity").Value, 0) <> 0 AndAlso Not IsDBNull(Dgv.CurrentRow.Cells("TaxTotal").Value) Then
                Dgv.CurrentRow.Cells("TaxPrice").Value = Math.Round(Dgv.CurrentRow.Cells("TaxTotal").Value / Dgv.CurrentRow.Cells("Quantity").Value, 3)
                Count()
            End If
        ElseIf Dgv.Columns(e.ColumnIndex).Name = "Quantity" Then '数量
            ' With a price, the total is recomputed from it and the price stays as entered. For
            ' example, price 1.2345 with quantity 3 gives total 3.70. Without a price, the price is
            ' computed from the total, but not over a zero quantity.
            If Not IsDBNull(Dgv.CurrentRow.Cells("TaxPrice").Value) AndAlso Not IsDBNull(Dgv.CurrentRow.Cells("Quantity").Value) Then '当数量有值的时候 并单价有值时 以单价计算下金额
                Dgv.CurrentRow.Cells("TaxTotal").Value = Math.Round(Dgv.CurrentRow.Cells("TaxPrice").Value * Dgv.CurrentRow.Cells("Quantity").Value, 2)
                Count()
            ElseIf Not IsDBNull(Dgv.CurrentRow.Cells("TaxTotal").Value) AndAlso CNull2(Dgv.CurrentRow.Cells("Quantity").Value, 0) <> 0 Then '当数量有值的时候 金额有值 以金额计算下单价
                Dgv.CurrentRow.Cells("TaxPrice").Value = Math.Round(Dgv.CurrentRow.Cells("TaxTotal").Value / Dgv.CurrentRow.Cells("Quantity").Value, 3)
                Count()
            End If
        End If
    End Sub

    '金额
    Public Sub Count()
        ' Only rows with a nonzero PID count, so the trailing new row and rows without a product
        ' are left out. Amounts of 5.00 and 3.70 show as 8.70.
        Dim taxSum As Double
        For i As Integer = 0 To Dgv.Rows.Count - 1
            If CNull2(Dgv.Rows(i).Cells("PID").Value, 0) <> 0 Then
                taxSum += CNull2(Dgv.Rows(i).Cells("TaxTotal").Value, 0)
            End If
        Next
        Me.lblTaxSum.Text = Format(taxSum, "0.00")
    End Sub

    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        Insert()
    End Sub

    '提交前校验
    Public Function SubmitValidate() As String
        ' Collects every problem into one newline-separated message instead of stopping at the
        ' first. An empty string means the form may be saved. A zero or empty quantity, price or
        ' amount on a product row each counts as missing.
        Dim s As String = ""
        If Me.ClientName.Tag = 0 Then s = s & "请输入供应商信息。" & vbNewLine

        Dim anyProduct As Integer = 0
        For i As Integer = 0 To Me.Dgv.RowCount - 1
            If CNull2(Dgv.Rows(i).Cells("PID").Value, 0) <> 0 Then
                anyProduct = 1
                If CNull2(Dgv.Rows(i).Cells("Quantity").Value, 0) = 0 Then
                    s = s & "商品：" & Me.Dgv.Rows(i).Cells("PName").Value & "-数量未输入。" & vbNewLine
                End If
                If CNull2(Dgv.Rows(i).Cells("TaxPrice").Value, 0) = 0 Then
                    s = s & "商品：" & Me.Dgv.Rows(i).Cells("PName").Value & "-单价未输入。" & vbNewLine
                End If
                If CNull2(Dgv.Rows(i).Cells("TaxTotal").Value, 0) = 0 Then
                    s = s & "商品：" & Me.Dgv.Rows(i).Cells("PName").Value & "-金额未输入。" & vbNewLine
                End If
            End If
        Next

        ' At least one row with a product is required, whatever the other checks found.
        If anyProduct = 0 Then s = s & "请输入商品内容。" & vbNewLine
        Return s
    End Function

    ''' <summary>
    ''' Filled by GetSum just before saving and sent as the header's TaxSum and NoTaxSum.
    ''' </summary>
    Public TotalTaxSum As Double
    Public NoTotalTaxSum As Double
    Private Sub GetSum()
        TotalTaxSum = 0
        NoTotalTaxSum = 0
        For i As Integer = 0 To Dgv.Rows.Count - 1
            If CNull2(Dgv.Rows(i).Cells("PID").Value, 0) <> 0 Then
                ' PuRate is a percentage. The amount without tax is TaxTotal / (1 + PuRate/100),
                ' rounded per row before summing. For example, TaxTotal 113 with PuRate 13 gives
                ' 100.00.
                NoTotalTaxSum += Math.Round(Dgv.Rows(i).Cells("TaxTotal").Value / (1 + Dgv.Rows(i).Cells("PuRate").Value / 100), 2)
                TotalTaxSum += Math.Round(Dgv.Rows(i).Cells("TaxTotal").Value, 2)
            End If
        Next
    End Sub

    Public Sub Insert()
        Dim s As String = SubmitValidate()
        If s <> "" Then
            Module1.ShowMsg(s) : Exit Sub
        End If

        ' Runs after validation, so every product row summed here has a nonzero amount.
        GetSum()
        Dim fid As Long
        Dim FormNumber As String
        Dim cmd As New SqlCommand
        Dim tran As SqlTransaction = Nothing
        ' The header and all detail inserts share one transaction on the shared connection conn.
        ' Any exception rolls all of them back, shows the message and leaves the form as it was.
        Try
            conn.Open()
            tran = conn.BeginTransaction : cmd.Transaction = tran
            cmd.Connection = conn
            '主表
            With cmd
                .CommandType = CommandType.StoredProcedure
                .CommandText = "MakeUp_Form_Insert"
                .Parameters.Clear()
                .Parameters.Add("@StoreID", SqlDbType.Int).Value = StoreID
                .Parameters.Add("@FormTypeID", SqlDbType.Int).Value = 110
                .Parameters.Add("@ClientID", SqlDbType.Int).Value = Me.ClientName.Tag
                ' SystemDate receives only the date part as yyyy-MM-dd text. The full timestamp
                ' goes to SystemTime.
                .Parameters.Add("@SystemDate", SqlDbType.DateTime).Value = Format(Now.Date, "yyyy-MM-dd")
                .Parameters.Add("@SystemTime", SqlDbType.DateTime).Value = Now
                .Parameters.Add("@CreatorID", SqlDbType.Int).Value = UserID
                .Parameters.Add("@TaxSum", SqlDbType.Money).Value = TotalTaxSum
                .Parameters.Add("@Note", SqlDbType.NVarChar, 500).Value = Note.Text.Trim
                .Parameters.Add("@NoTaxSum", SqlDbType.Money).Value = NoTotalTaxSum
                .Parameters.Add("@RuleType", SqlDbType.Int).Value = RuleType.SelectedValue
                .Parameters.Add("@PurDate", SqlDbType.DateTime).Value = Format(PurDate.Value, "yyyy-MM-dd")
                .Parameters.Add("@FID", SqlDbType.Int).Direction = ParameterDirection.Output
                .Parameters.Add("@FormNumber", SqlDbType.BigInt).Direction = ParameterDirection.Output

                .ExecuteNonQuery()

                ' The procedure returns the new header id, which links every detail row, and the
                ' form number shown in the success message.
                fid = .Parameters("@FID").Value
                FormNumber = .Parameters("@FormNumber").Value.ToString

                '明细表
                .CommandText = "MakeUp_Detail_Insert"
                ' Parameters are cleared and rebuilt for each product row while the same command
                ' and transaction are reused. Rows with PID 0 are skipped, as in validation and
                ' GetSum.
                For i As Integer = 0 To Dgv.Rows.Count - 1
                    If CNull2(Dgv.Rows(i).Cells("PID").Value, 0) <> 0 Then
                        .Parameters.Clear()
                        .Parameters.Add("@DetailID", SqlDbType.Int).Direction = ParameterDirection.Output
                        .Parameters.Add("@FID", SqlDbType.Int).Value = fid
                        .Parameters.Add("@RelatedID", SqlDbType.Int).Value = Dgv.Rows(i).Cells("RelatedID").Value
                        .Parameters.Add("@PID", SqlDbType.Int).Value = Dgv.Rows(i).Cells("PID").Value
                        .Parameters.Add("@Quantity", SqlDbType.Money).Value = Dgv.Rows(i).Cells("Quantity").Value
                        .Parameters.Add("@Quantity2", SqlDbType.Money).Value = 0

                        ' The unit price without tax is passed unrounded, for example 11.3 at
                        ' PuRate 13 gives 10. The two totals are rounded to 2 places, matching
                        ' GetSum.
                        .Parameters.Add("@NoTaxPrice", SqlDbType.Money).Value = Dgv.Rows(i).Cells("TaxPrice").Value / (1 + Dgv.Rows(i).Cells("PuRate").Value / 100)
                        .Parameters.Add("@TaxPrice", SqlDbType.Money).Value = Dgv.Rows(i).Cells("TaxPrice").Value
                        .Parameters.Add("@NoTaxTotal", SqlDbType.Money).Value = Math.Round(Dgv.Rows(i).Cells("TaxTotal").Value / (1 + Dgv.Rows(i).Cells("PuRate").Value / 100), 2)
                        .Parameters.Add("@TaxTotal", SqlDbType.Money).Value = Math.Round(Dgv.Rows(i).Cells("TaxTotal").Value, 2)

                        .ExecuteNonQuery()
                    End If
                Next
            End With

            tran.Commit()
        Catch ex As Exception
            ' tran is still Nothing when Open or BeginTransaction failed, so no rollback is
            ' attempted then.
            If tran IsNot Nothing Then tran.Rollback()
            ShowErr(ex.Message) : Exit Sub
        Finally
            ' Runs on both success and failure, so the connection is closed and the objects
            ' disposed even after the Exit Sub in Catch.
            conn.Close() : cmd.Dispose()
            If tran IsNot Nothing Then tran.Dispose()
        End Try

        ' Reached only after a commit.
        Module1.ShowMsg("补差单申请成功！单据编号" & FormNumber)
        ' A contract-driven form closes after saving, while a free form is reset for the next
        ' entry.
        If ContractID <> 0 Then
            Me.Close() '从源单流程进来的 关闭
        Else
            InitForm() '初始化
        End If
    End Sub

    '初始化
    Private Sub InitForm()
        ' Resets the supplier id, text and read-only flag. Bind then reloads the empty layout,
        ' since ContractID is 0 on this path.
        Me.ClientName.Tag = 0 : Me.ClientName.Text = "" : Me.ClientName.ReadOnly = False
        Me.Note.Text = "" : Me.lblTaxSum.Text = Format(0, "0.00")

        Bind()
    End Sub


    '引入采购订单单据
    Private Sub ImportForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportForm.Click

    End Sub

    '备注document 
    Private Sub Note_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Note.KeyDown
        ' Enter in the note jumps to the first PCode cell when the grid has only one row,
        ' otherwise to the submit button.
        If e.KeyCode = Keys.Enter Then
            If Me.Dgv.Rows.Count = 1 Then
                Me.Dgv.CurrentCell = Me.Dgv.Rows(0).Cells("PCode") : Me.Dgv.Focus()
            Else
                Me.btnSubmit.Focus()
            End If
        End If
    End Sub


End Class
