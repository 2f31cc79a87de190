' Builds a sales plan in one of two forms and saves it to SalePlan and SalePlanDetail inside one
' SQL transaction. Load binds three empty DataTables to grids: dts holds the ordered price lines
' of a single-product plan, while dtmain and dtgive hold the main and gift products of a
' combination plan. PlanTypeID decides which tab stays visible. Product codes are resolved through
' BzPop.PopOldProducts, whose row supplies the PID kept in PCode.Tag or in each grid row's hidden
' PID cell. Insert and Insert2 each run their validator first, write a header row and take its FID
' from the OUTPUT clause, then write one detail row per table row and set OldPCode5 on products.
Imports System.Data.SqlClient

Public Class frmSalePlanInsert
    ''' <summary>
    ''' Zero means a new plan, and Load calls InitForm only in that case; both save paths always
    ''' insert a new header row whatever this holds.
    ''' </summary>
    Public FID As Int64 = 0
    ''' <summary>
    ''' 1 keeps only the single-product tab and 2 keeps only the combination tab; any other value
    ''' leaves both tabs in place.
    ''' </summary>
    Public PlanTypeID As Integer = 0
    ''' <summary>
    ''' Filled by BindS and bound to DgvS; AddPrice appends to it and Insert writes each of its rows
    ''' as a detail line.
    ''' </summary>
    Public dts As DataTable '单品种方案价格列表
    ''' <summary>
    ''' Main products of a combination plan, bound to DgvMain; Insert2 saves each row with SalePrice
    ''' 1 and sets OldPCode5 on its product.
    ''' </summary>
    Dim dtmain As DataTable
    ''' <summary>
    ''' Gift products, bound to DgvGive; saved with SalePrice 0, which is the only value that tells
    ''' them apart from main rows in SalePlanDetail, since SaleOrder is 0 for both.
    ''' </summary>
    Dim dtgive As DataTable
    Private Sub frmSalePlanInsert_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' SaleOrder.Tag is the order number of the next price line and starts at 1; PCode.Tag
        ' holds the chosen product's PID, with 0 meaning none.
        SaleOrder.Tag = 1
        PCode.Tag = 0
        ' The tables must be bound here before any handler or save runs, because AddPrice, the
        ' validators and both inserts read them directly.
        BindS()
        BindMain()
        BindGive()
        If FID = 0 Then
            '新增
            InitForm()
        End If
        If PlanTypeID = 1 Then
            TabSalePlan.TabPages.Remove(CombinationPage)
        ElseIf PlanTypeID = 2 Then
            TabSalePlan.TabPages.Remove(SinglePage)
        End If
    End Sub
    Private Sub InitForm()

    End Sub
#Region " 单品种方案 "
    Private Sub PCode_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles PCode.KeyDown
        If e.KeyCode = Keys.Enter Then
            If PCode.Text.Trim <> "" Then
                Dim dr As DataRow
                ' A Nothing result means the code was not found; the box is cleared and the tag
                ' reset to 0 so SubmitValidate rejects the plan.
                dr = BzPop.PopOldProducts(PCode.Text.Trim, -1, False, False, False, False) '更改限制条件时大客户销售方案需要修改
                If dr Is Nothing Then
                    PCode.Tag = 0
                    PCode.Text = ""
                Else
                    PCode.Tag = dr("PID")
                    PCode.Text = CStr(dr("PCode5"))
                    PName.Text = CStr(dr("PName"))
                    Model.Text = CStr(dr("Model"))
                    FromPlace.Text = CStr(dr("FromPlace"))
                    Me.Label11.Text = CStr(dr("Alias"))
                    ' A rate of 1 shows the base unit in both unit labels; any other rate shows
                    ' the retail unit instead.
                    If dr("RetailUnitRate") = 1 Then
                        BaseUnit.Text = CStr(dr("BaseUnit"))
                        Label16.Text = CStr(dr("BaseUnit"))
                    Else
                        BaseUnit.Text = CStr(dr("RetailUnit"))
                        Label16.Text = CStr(dr("RetailUnit"))
                    End If
                    ' Focus moves on only after a product is resolved; a failed lookup leaves
                    ' focus in the code box.
                    SendKeys.Send("{TAB}")
                End If
            End If
        End If
    End Sub
    Private Sub PCode_LostFocus(sender As System.Object, e As System.EventArgs) Handles PCode.LostFocus
        ' Only an emptied box resets the tag; text changed without pressing Enter keeps the PID of
        ' the last successful lookup.
        If PCode.Text.Trim = "" Then
            Me.PCode.Tag = 0
        End If
    End Sub

    Private Sub AddPrice_Click(sender As System.Object, e As System.EventArgs) Handles AddPrice.Click
        ' The checks run in order and the first failure stops the add without touching dts.
        If Me.PCode.Tag = 0 Then
            ShowErr("请先选择销售方案的商品！")
            Exit Sub
        End If
        If Me.Quantity.Value = 0 Then
            ShowErr("数量不能为0！")
            Exit Sub
        End If
        ' Passes if any one of the three price inputs is set.
        If OriginalPrice.Checked = False And SalePrice.Value = 0 And SaleRebate.Value = 0 Then
            ShowErr("请选择一种销售价格方案！")
            Exit Sub
        End If
        Dim priceRow As DataRow = dts.NewRow
        priceRow("OrderName") = SaleOrder.Text
        priceRow("SaleOrder") = SaleOrder.Tag
        ' At most one price value is kept: the original-price box wins, then a nonzero SalePrice,
        ' then SaleRebate. For example SalePrice 12.5 with SaleRebate 0.9 stores 12.5 and 0.
        ' Insert does not write OriginalPrice, so an original-price line reaches the database with
        ' both values 0.
        If OriginalPrice.Checked Then
            priceRow("OriginalPrice") = 1
            priceRow("SalePrice") = 0
            priceRow("SaleRebate") = 0
        Else
            priceRow("OriginalPrice") = 0
            If SalePrice.Value <> 0 Then
                priceRow("SalePrice") = SalePrice.Value
                priceRow("SaleRebate") = 0
            Else
                priceRow("SalePrice") = 0
                priceRow("SaleRebate") = SaleRebate.Value
            End If
        End If

        priceRow("Quantity") = Quantity.Value

        dts.Rows.Add(priceRow)
        Me.PCode.ReadOnly = True    '添加了方案，产品不能改
        ' The inputs are reset for the next line, with quantity defaulting to 1.
        OriginalPrice.Checked = False
        SalePrice.Value = 0
        SaleRebate.Value = 0
        Quantity.Value = 1
        ' DgvS is bound to dts and allows no add-row, so its count equals the number of price
        ' lines; after the first add it is 1, and the next line becomes order 2, shown as 第2个.
        Dim rowCount As Integer = DgvS.Rows.Count
        SaleOrder.Text = "第" & (rowCount + 1) & "个"
        SaleOrder.Tag = rowCount + 1
    End Sub
    Private Sub BindS()
        Dim selsql As String
        ' The grid's columns are built from this select list; OrderName and OriginalPrice are
        ' constants here and get their real values per line in AddPrice.
        selsql = "SELECT '' OrderName,Quantity,0 as OriginalPrice,SaleOrder,SalePrice,SaleRebate,SaleOrder FROM SalePlanDetail d  WHERE d.DetailID=-1 "
        dts = BzSQL.GetDataTable(selsql)
        With DgvS
            .Columns.Clear()
            .MultiSelect = False '是否可以多选
            .AutoGenerateColumns = False  '是否自动生成列
            .AllowUserToAddRows = False '最后是否可以加行
            .AllowUserToDeleteRows = False '是否可以删除行
            .AllowUserToOrderColumns = True '可否排序其列
            .SelectionMode = DataGridViewSelectionMode.CellSelect '选择模式
            .DataSource = dts

            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.[False]
            Dim dc As New DataGridViewTextBoxColumn
            ' Each known column gets a visible, formatted column; anything else, such as
            ' SaleOrder, is added hidden so its value still binds.
            For i As Integer = 0 To dts.Columns.Count - 1
                Select Case dts.Columns(i).ColumnName
                    Case "OrderName"
                        .Columns.Add(BzDgv.NewTextColumn("销售顺序", "OrderName", 160, True, "0.####", True, True, False))
                    Case "Quantity"
                        .Columns.Add(BzDgv.NewTextColumn("数量", "Quantity", 80, True, "0.####", True, True, False))
                    Case "OriginalPrice"
                        .Columns.Add(BzDgv.NewCheckColumn("原价", "OriginalPrice", 40, True))
                    Case "SalePrice"
                        .Columns.Add(BzDgv.NewTextColumn("销售单价", "SalePrice", 80, True, "0.00##", True, True, False))
                    Case "SaleRebate"
                        .Columns.Add(BzDgv.NewTextColumn("销售折扣", "SaleRebate", 80, True, "0.####", True, True, False))
                    Case Else
                        dc = New DataGridViewTextBoxColumn()
                        dc.DataPropertyName = dts.Columns(i).ColumnName
                        dc.Name = dts.Columns(i).ColumnName
                        dc.Visible = False
                        .Columns.Add(dc)
                End Select
            Next
        End With
        BzDgv.SetDgvHeadCenter(DgvS)
    End Sub


    Private Sub SubmitSingle_Click(sender As System.Object, e As System.EventArgs) Handles SubmitSingle.Click
        Insert()
    End Sub
    ''' <summary>
    ''' Messages are appended in order, so an empty result means every check passed; Insert treats
    ''' any other result as a failure.
    ''' </summary>
    Public Function SubmitValidate() As String
        Dim Msg As String = ""
        If PCode.Tag = 0 Then
            Msg = Msg & "方案商品不能为空"
        End If
        If PlanTitle.Text = "" Then
            Msg = Msg & "请输入方案标题"
        End If
        If dts.Rows.Count = 0 Then
            Msg = Msg & "价格方案不能为空"
        End If
        Return Msg
    End Function
    Public Sub Insert()
        Dim validateMsg As String
        validateMsg = SubmitValidate()
        If validateMsg <> "" Then
            ShowMsg(validateMsg)
            Exit Sub
        End If
        ' Everything below runs in one transaction on conn, so a failure in any statement leaves
        ' no header, detail row or product mark behind.
        Dim myCmd As New SqlCommand
        Dim trans As SqlTransaction = Nothing
        Dim NewFID As Int64
        Try
            conn.Open()
            trans = conn.BeginTransaction  '创建事物
            myCmd.Transaction = trans   '将事物分配给SqlCommand对象
            myCmd.Connection = conn  '将连接分配给SqlCommand对象
            With myCmd
                .CommandType = CommandType.Text
                ' The OUTPUT clause returns the new key, which ExecuteScalar reads into NewFID for
                ' the detail rows.
                .CommandText = "Insert into SalePlan(StoreID,TypeID,PlanTitle,BeginDate,EndDate,Status,CreatorID,SystemDate,PID) 
                  output inserted.FID  values (@StoreID,@TypeID,@PlanTitle,@BeginDate,@EndDate,@Status,@CreatorID,getdate(),@PID)"
                ' TypeID 1 marks a single-product plan; Insert2 writes 2.
                .Parameters.Add("@TypeID", SqlDbType.TinyInt).Value = 1
                .Parameters.Add("@PlanTitle", SqlDbType.NVarChar, 50).Value = PlanTitle.Text
                ' The dates are sent as yyyy-MM-dd text, so any time of day on the pickers is
                ' dropped.
                .Parameters.Add("@BeginDate", SqlDbType.DateTime).Value = Format(BeginDate.Value, "yyyy-MM-dd")
                .Parameters.Add("@EndDate", SqlDbType.DateTime).Value = Format(EndDate.Value, "yyyy-MM-dd")
                .Parameters.Add("@Status", SqlDbType.TinyInt).Value = 0
                .Parameters.Add("@StoreID", SqlDbType.Int).Value = StoreID
                .Parameters.Add("@CreatorID", SqlDbType.Int).Value = UserID
                ' The header also stores the plan's product; Insert2 stores 0 here.
                .Parameters.Add("@PID", SqlDbType.Int).Value = Me.PCode.Tag
                NewFID = CType(.ExecuteScalar, Int64)

                .CommandType = CommandType.Text
                ' Sets OldPCode5 on the plan's product inside the same transaction as the header.
                .CommandText = "Update Level5Products set OldPCode5='√' where PID=@PID"
                ' Clearing is needed because each statement reuses the same command and the same
                ' parameter names.
                .Parameters.Clear()
                .Parameters.Add("@PID", SqlDbType.Int).Value = Me.PCode.Tag
                .ExecuteNonQuery()

                .CommandType = CommandType.Text
                .CommandText = "Insert into SalePlanDetail(FID,PID,SalePrice,SaleRebate,SaleOrder,Quantity) 
                values (@FID,@PID,@SalePrice,@SaleRebate,@SaleOrder,@Quantity) "

                ' One detail row is written per price line, all sharing NewFID and the same PID,
                ' with SaleOrder carrying the number AddPrice assigned.
                For i = 0 To Me.dts.Rows.Count - 1
                    .Parameters.Clear()
                    .Parameters.Add("@FID", SqlDbType.Int).Value = NewFID
                    .Parameters.Add("@PID", SqlDbType.Int).Value = Me.PCode.Tag
                    .Parameters.Add("@SalePrice", SqlDbType.Money).Value = Me.dts.Rows(i)("SalePrice")
                    .Parameters.Add("@SaleRebate", SqlDbType.Money).Value = Me.dts.Rows(i)("SaleRebate")
                    .Parameters.Add("@SaleOrder", SqlDbType.TinyInt).Value = Me.dts.Rows(i)("SaleOrder")
                    .Parameters.Add("@Quantity", SqlDbType.Money).Value = Me.dts.Rows(i)("Quantity")
                    .ExecuteNonQuery()
                Next
            End With
            trans.Commit()
        Catch ex As Exception
            ' Rollback undoes every statement; Exit Sub skips the success message, but Finally
            ' still closes the connection and disposes the command and transaction.
            If trans IsNot Nothing Then trans.Rollback()
            ShowErr(ex.Message)
            Exit Sub
        Finally
            conn.Close()
            myCmd.Dispose()
            If trans IsNot Nothing Then trans.Dispose()
        End Try
        ' Reached only after Commit has succeeded, and the form then closes.
        ShowMsg("保存成功！")
        Me.Close()
    End Sub
    Private Sub ClearPlanS_Click(sender As System.Object, e As System.EventArgs) Handles ClearPlanS.Click
        ' After clearing, the grid has no rows, so numbering restarts at order 1.
        dts.Rows.Clear()
        Dim rowCount As Integer = DgvS.Rows.Count
        SaleOrder.Text = "第" & (rowCount + 1) & "个"
        SaleOrder.Tag = rowCount + 1
    End Sub

#End Region
    Private Sub BindMain()
        Dim selsql As String
        ' Same select list as BindGive, so both grids share one layout; PuRate appears under the
        ' name Quantity, and PID falls to the hidden branch.
        selsql = "SELECT PCode5 AS PCode,PName,Model,FromPlace,BaseUnit,UnitType,PuRate AS Quantity,PID FROM dbo.Level5Products WHERE PID=-1 "
        dtmain = BzSQL.GetDataTable(selsql)
        With Me.DgvMain
            .Columns.Clear()
            .MultiSelect = False '是否可以多选
            .AutoGenerateColumns = False  '是否自动生成列
            ' The blank add-row lets users type new products; a row reaches dtmain only once it is
            ' committed.
            .AllowUserToAddRows = True '最后是否可以加行
            .AllowUserToDeleteRows = False '是否可以删除行
            .AllowUserToOrderColumns = True '可否排序其列
            .SelectionMode = DataGridViewSelectionMode.CellSelect '选择模式
            .DataSource = dtmain
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.[False]
            Dim dc As New DataGridViewTextBoxColumn
            For i As Integer = 0 To dtmain.Columns.Count - 1
                Select Case dtmain.Columns(i).ColumnName
                    Case "PCode"
                        .Columns.Add(BzDgv.NewTextColumn("商品编码", "PCode", 100, False, "", True, True, False))
                    Case "PName"
                        .Columns.Add(BzDgv.NewTextColumn("商品名称", "PName", 160, True, "", True, True, False))
                    Case "Model"
                        .Columns.Add(BzDgv.NewTextColumn("规格", "Model", 80, True, "", True, True, False))
                    Case "FromPlace"
                        .Columns.Add(BzDgv.NewTextColumn("生产厂商", "FromPlace", 120, True, "", True, True, False))
                    Case "BaseUnit"
                        .Columns.Add(BzDgv.NewTextColumn("单位", "BaseUnit", 40, True, "", True, True, False))
                    Case "UnitType"
                        .Columns.Add(BzDgv.NewTextColumn("剂型", "UnitType", 80, True, "", True, True, False))
                    Case "Quantity"
                        ' PCode and Quantity are the two visible cells built with the fourth
                        ' argument False, and they are the cells the Enter handlers move between.
                        .Columns.Add(BzDgv.NewTextColumn("数量", "Quantity", 80, False, "0.####", True, True, False))
                    Case Else
                        dc = New DataGridViewTextBoxColumn()
                        dc.DataPropertyName = dtmain.Columns(i).ColumnName
                        ' The hidden column keeps the name PID, which the Enter handlers write
                        ' through Cells("PID") and Insert2 reads back from the table.
                        dc.Name = dtmain.Columns(i).ColumnName
                        dc.Visible = False
                        .Columns.Add(dc)
                End Select
            Next
        End With
        BzDgv.SetDgvHeadCenter(DgvMain)
    End Sub
    Private Sub BindGive()
        Dim selsql As String
        ' A separate query result, so gift rows never share a table with main rows.
        selsql = "SELECT PCode5 AS PCode,PName,Model,FromPlace,BaseUnit,UnitType,PuRate AS Quantity,PID FROM dbo.Level5Products WHERE PID=-1 "
        dtgive = BzSQL.GetDataTable(selsql)
        With Me.DgvGive
            .Columns.Clear()
            .MultiSelect = False '是否可以多选
            .AutoGenerateColumns = False  '是否自动生成列
            .AllowUserToAddRows = True '最后是否可以加行
            .AllowUserToDeleteRows = False '是否可以删除行
            .AllowUserToOrderColumns = True '可否排序其列
            .SelectionMode = DataGridViewSelectionMode.CellSelect '选择模式
            .DataSource = dtgive
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.[False]
            Dim dc As New DataGridViewTextBoxColumn
            For i As Integer = 0 To dtgive.Columns.Count - 1
                Select Case dtgive.Columns(i).ColumnName
                    Case "PCode"
                        .Columns.Add(BzDgv.NewTextColumn("商品编码", "PCode", 100, False, "", True, True, False))
                    Case "PName"
                        .Columns.Add(BzDgv.NewTextColumn("商品名称", "PName", 160, True, "", True, True, False))
                    Case "Model"
                        .Columns.Add(BzDgv.NewTextColumn("规格", "Model", 80, True, "", True, True, False))
                    Case "FromPlace"
                        .Columns.Add(BzDgv.NewTextColumn("生产厂商", "FromPlace", 120, True, "", True, True, False))
                    Case "BaseUnit"
                        .Columns.Add(BzDgv.NewTextColumn("单位", "BaseUnit", 40, True, "", True, True, False))
                    Case "UnitType"
                        .Columns.Add(BzDgv.NewTextColumn("剂型", "UnitType", 80, True, "", True, True, False))
                    Case "Quantity"
                        .Columns.Add(BzDgv.NewTextColumn("数量", "Quantity", 80, False, "0.####", True, True, False))
                    Case Else
                        dc = New DataGridViewTextBoxColumn()
                        dc.DataPropertyName = dtgive.Columns(i).ColumnName
                        dc.Name = dtgive.Columns(i).ColumnName
                        dc.Visible = False
                        .Columns.Add(dc)
                End Select
            Next
        End With
        BzDgv.SetDgvHeadCenter(DgvGive)
    End Sub
    ''' <summary>
    ''' EnterPress passes the cell's editing control. In the PCode column a found code fills the row
    ''' and moves to Quantity; a code that is not found leaves the row without a PID, which
    ''' SubmitValidate2 rejects.
    ''' </summary>
    Private Sub DgvGive_EnterPress(sender As DataGridViewTextBoxEditingControl) Handles DgvGive.EnterPress
        If Me.DgvGive.Columns(DgvGive.CurrentCell.ColumnIndex).Name = "PCode" Then
            If sender.Text <> "" Then
                Dim dr As DataRow
                dr = BzPop.PopOldProducts(sender.Text.Trim, -1, False, False, False, False) '更改限制条件时添加客户自有商品需要修改
                If Not dr Is Nothing Then
                    ' Writing the found code into the editing control keeps the typed text from
                    ' overwriting the cell when the edit commits.
                    sender.Text = CStr(dr("PCode5"))
                    Me.DgvGive.CurrentRow.Cells("PID").Value = dr("PID")
                    Me.DgvGive.CurrentRow.Cells("PCode").Value = dr("PCode5")
                    Me.DgvGive.CurrentRow.Cells("PName").Value = dr("PName")
                    Me.DgvGive.CurrentRow.Cells("Model").Value = dr("Model")
                    Me.DgvGive.CurrentRow.Cells("FromPlace").Value = dr("FromPlace")
                    Me.DgvGive.CurrentRow.Cells("UnitType").Value = dr("UnitType")
                    Me.DgvGive.CurrentRow.Cells("BaseUnit").Value = dr("BaseUnit")
                    DgvGiveRowChange(Me.DgvGive.CurrentCell.RowIndex, Me.DgvGive.CurrentCell.ColumnIndex)
                End If
            End If
        Else
            ' Other columns only advance focus; just PCode and Quantity have a target in
            ' DgvGiveRowChange.
            DgvGiveRowChange(Me.DgvGive.CurrentCell.RowIndex, Me.DgvGive.CurrentCell.ColumnIndex)
        End If

    End Sub
    ''' <summary>
    ''' PCode moves to Quantity on the same row, and Quantity moves to PCode on the next row;
    ''' Rows(row + 1) relies on the add-row the grid keeps after the last data row. Any other column
    ''' leaves the current cell unchanged.
    ''' </summary>
    Public Sub DgvGiveRowChange(row As Integer, col As Integer)
        With Me.DgvGive
            Select Case .Columns(col).Name
                Case "PCode"
                    .CurrentCell = .Rows(row).Cells("Quantity")
                Case "Quantity"
                    .CurrentCell = .Rows(row + 1).Cells("PCode")
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Same flow as DgvGive_EnterPress, applied to the main-product grid.
    ''' </summary>
    Private Sub DgvMain_EnterPress(sender As DataGridViewTextBoxEditingControl) Handles DgvMain.EnterPress
        If Me.DgvMain.Columns(DgvMain.CurrentCell.ColumnIndex).Name = "PCode" Then
            If sender.Text <> "" Then
                Dim dr As DataRow
                dr = BzPop.PopOldProducts(sender.Text.Trim, -1, False, False, False, False) '更改限制条件时添加客户自有商品需要修改
                If Not dr Is Nothing Then
                    sender.Text = CStr(dr("PCode5"))
                    Me.DgvMain.CurrentRow.Cells("PID").Value = dr("PID")
                    Me.DgvMain.CurrentRow.Cells("PCode").Value = dr("PCode5")
                    Me.DgvMain.CurrentRow.Cells("PName").Value = dr("PName")
                    Me.DgvMain.CurrentRow.Cells("Model").Value = dr("Model")
                    Me.DgvMain.CurrentRow.Cells("FromPlace").Value = dr("FromPlace")
                    Me.DgvMain.CurrentRow.Cells("UnitType").Value = dr("UnitType")
                    Me.DgvMain.CurrentRow.Cells("BaseUnit").Value = dr("BaseUnit")
                    DgvMainRowChange(Me.DgvMain.CurrentCell.RowIndex, Me.DgvMain.CurrentCell.ColumnIndex)
                End If
            End If
        Else
            DgvMainRowChange(Me.DgvMain.CurrentCell.RowIndex, Me.DgvMain.CurrentCell.ColumnIndex)
        End If

    End Sub
    ''' <summary>
    ''' Same moves as DgvGiveRowChange, applied to DgvMain.
    ''' </summary>
    Public Sub DgvMainRowChange(row As Integer, col As Integer)
        With Me.DgvMain
            Select Case .Columns(col).Name
                Case "PCode"
                    .CurrentCell = .Rows(row).Cells("Quantity")
                Case "Quantity"
                    .CurrentCell = .Rows(row + 1).Cells("PCode")
            End Select
        End With
    End Sub
    Private Sub SubmitCom_Click(sender As System.Object, e As System.EventArgs) Handles SubmitCom.Click
        Insert2()
    End Sub
    ''' <summary>
    ''' Unlike SubmitValidate, this does not check PCode.Tag, because a combination plan's products
    ''' come from the two grids.
    ''' </summary>
    Public Function SubmitValidate2() As String
        Dim Msg As String = ""
        If PlanTitle.Text = "" Then
            Msg = Msg & "请输入方案标题"
        End If
        ' Counts committed rows only; the grid's blank add-row is not in the table.
        If dtmain.Rows.Count = 0 Then
            Msg = Msg & "主品种不能为空"
        End If
        If dtgive.Rows.Count = 0 Then
            Msg = Msg & "赠送品种不能为空"
        End If
        ' A code the lookup did not find stays on its line without a PID.
        If dtmain.Select("PID is null").Length + dtgive.Select("PID is null").Length > 0 Then
            Msg = Msg & "存在无效的商品编码"
        End If
        Return Msg
    End Function
    Public Sub Insert2()
        Dim validateMsg As String
        validateMsg = SubmitValidate2()
        If validateMsg <> "" Then
            ShowMsg(validateMsg)
            Exit Sub
        End If
        Dim myCmd As New SqlCommand
        Dim trans As SqlTransaction = Nothing
        Dim NewFID As Int64
        Try
            conn.Open()
            trans = conn.BeginTransaction  '创建事物
            myCmd.Transaction = trans   '将事物分配给SqlCommand对象
            myCmd.Connection = conn  '将连接分配给SqlCommand对象
            With myCmd
                .CommandType = CommandType.Text
                .CommandText = "Insert into SalePlan(StoreID,TypeID,PlanTitle,BeginDate,EndDate,Status,CreatorID,SystemDate,PID) 
                  output inserted.FID  values (@StoreID,@TypeID,@PlanTitle,@BeginDate,@EndDate,@Status,@CreatorID,getdate(),@PID)"
                ' TypeID 2 marks a combination plan, and the header PID is 0 because the products
                ' are stored in the detail rows.
                .Parameters.Add("@TypeID", SqlDbType.TinyInt).Value = 2
                .Parameters.Add("@PlanTitle", SqlDbType.NVarChar, 50).Value = PlanTitle.Text
                .Parameters.Add("@BeginDate", SqlDbType.DateTime).Value = Format(BeginDate.Value, "yyyy-MM-dd")
                .Parameters.Add("@EndDate", SqlDbType.DateTime).Value = Format(EndDate.Value, "yyyy-MM-dd")
                .Parameters.Add("@Status", SqlDbType.TinyInt).Value = 0
                .Parameters.Add("@StoreID", SqlDbType.Int).Value = StoreID
                .Parameters.Add("@CreatorID", SqlDbType.Int).Value = UserID
                .Parameters.Add("@PID", SqlDbType.Int).Value = 0
                NewFID = CType(.ExecuteScalar, Int64)
                '处理SalePlanDetail主赠关系
                .CommandType = CommandType.Text
                .CommandText = "Insert into SalePlanDetail(FID,PID,SalePrice,SaleRebate,SaleOrder,Quantity) 
                values (@FID,@PID,@SalePrice,@SaleRebate,@SaleOrder,@Quantity) "
                ' Main rows use SalePrice 1 and gift rows SalePrice 0; both use SaleRebate 0 and
                ' SaleOrder 0, so the price column is what tells them apart.
                For i = 0 To Me.dtmain.Rows.Count - 1
                    .Parameters.Clear()
                    .Parameters.Add("@FID", SqlDbType.Int).Value = NewFID
                    .Parameters.Add("@PID", SqlDbType.Int).Value = Me.dtmain.Rows(i)("PID")
                    .Parameters.Add("@SalePrice", SqlDbType.Money).Value = 1
                    .Parameters.Add("@SaleRebate", SqlDbType.Money).Value = 0
                    .Parameters.Add("@SaleOrder", SqlDbType.TinyInt).Value = 0
                    .Parameters.Add("@Quantity", SqlDbType.Money).Value = Me.dtmain.Rows(i)("Quantity")
                    .ExecuteNonQuery()
                Next
                For i = 0 To Me.dtgive.Rows.Count - 1
                    .Parameters.Clear()
                    .Parameters.Add("@FID", SqlDbType.Int).Value = NewFID
                    .Parameters.Add("@PID", SqlDbType.Int).Value = Me.dtgive.Rows(i)("PID")
                    .Parameters.Add("@SalePrice", SqlDbType.Money).Value = 0
                    .Parameters.Add("@SaleRebate", SqlDbType.Money).Value = 0
                    .Parameters.Add("@SaleOrder", SqlDbType.TinyInt).Value = 0
                    .Parameters.Add("@Quantity", SqlDbType.Money).Value = Me.dtgive.Rows(i)("Quantity")
                    .ExecuteNonQuery()
                Next

                ' Only main products get OldPCode5 set; gift products are left unchanged.
                .CommandType = CommandType.Text
                .CommandText = "Update Level5Products set OldPCode5='√' where PID=@PID"
                For i = 0 To Me.dtmain.Rows.Count - 1
                    .Parameters.Clear()
                    .Parameters.Add("@PID", SqlDbType.Int).Value = Me.dtmain.Rows(i)("PID")
                    .ExecuteNonQuery()
                Next
            End With
            trans.Commit()
        Catch ex As Exception
            ' As in Insert, a failure rolls back the header, every detail row and every product
            ' mark.
            If trans IsNot Nothing Then trans.Rollback()
            ShowErr(ex.Message)
            Exit Sub
        Finally
            conn.Close()
            myCmd.Dispose()
            If trans IsNot Nothing Then trans.Dispose()
        End Try
        ShowMsg("保存成功！")
        Me.Close()
    End Sub

End Class
