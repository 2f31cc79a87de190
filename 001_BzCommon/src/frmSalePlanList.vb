' Lists the current store's sale plans that have not been deleted, filtered by date, plan type and
' title, and shows the product lines of whichever plan the user double-clicks. Load fills the type
' combo first and then runs Bind, and the search button runs Bind again. A double-click stores the
' plan's FID in DgvDetail.Tag and its type and title in form fields, then BindDetail loads the
' lines. DgvDetail.Tag is the shared current-plan state: the delete and change-time buttons read
' it, and 0 means no plan is open.
Imports System.Data.SqlClient
Public Class frmSalePlanList

    Private Sub frmSalePlanList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' BindCombox must run first because Bind reads PlanType.SelectedValue.
        BindCombox()
        Bind()
    End Sub

    Private Sub BindCombox()
        ' The UNION adds an extra row with ID 0, which ORDER BY places ahead of positive type IDs
        ' so it shows first; Bind treats 0 as no type filter.
        Dim dt As DataTable = BzSQL.GetDataTable("SELECT  PlanTypeID,PlanTypeName FROM dbo.SalePlanType UNION ALL SELECT 0,'全部' ORDER BY PlanTypeID ")
        PlanType.DataSource = dt
        PlanType.DisplayMember = "PlanTypeName"
        PlanType.ValueMember = "PlanTypeID"
    End Sub

    Private Sub AddNew_Click(sender As Object, e As EventArgs) Handles AddNew.Click
        Dim frm As New frmSalePlanInsert()
        ' Giving the new form this form's MDI parent opens it as a sibling child window instead of
        ' a separate top-level window.
        frm.MdiParent = Me.MdiParent
        frm.Show()
        frm.ResumeLayout()
    End Sub

    Private Sub Seach_Click(sender As Object, e As EventArgs) Handles Seach.Click
        Bind()
    End Sub

    Private Sub Bind()
        ' Status=0 keeps out plans that DeletePlan has set to 99, so a deleted plan disappears
        ' from this list on the next Bind.
        Dim sql As String = "
SELECT  s.PlanTitle,sp.PlanTypeName,s.BeginDate,s.EndDate,u.UserName,
        s.SystemDate,s.FID,s.TypeID
FROM    dbo.SalePlan s
        JOIN dbo.Users u ON s.CreatorID = u.UserID
		JOIN dbo.SalePlanType sp ON s.TypeID=sp.PlanTypeID 
      where s.StoreID=@StoreID and s.Status=0"
        ' When Effective is checked, the date pickers are ignored and only plans whose range
        ' covers today match. Style 120 cut to 10 characters gives today's date with no time part.
        If Effective.Checked Then
            sql = sql & " and s.BeginDate <=convert(nvarchar(10),getdate(),120)"
            sql = sql & " and s.EndDate >=convert(nvarchar(10),getdate(),120)"
        Else
            ' Otherwise the creation time is cut to its day and compared inclusively with the
            ' pickers, so a plan created late on the EndDate day still matches.
            sql = sql & " and convert(nvarchar(10),s.SystemDate,120) Between  @BeginDate and @EndDate "
        End If
        ' 0 is the catch-all combo row added in BindCombox.
        If PlanType.SelectedValue <> 0 Then
            sql = sql & " and s.TypeID=@PlanTypeID"
        End If
        If Not PlanTitle.Text = "" Then
            ' The title is matched as a substring: the parameter is wrapped in % on both sides
            ' inside SQL, so the typed text is never spliced into the statement.
            sql = sql & " And s.PlanTitle like '%'+@PlanTitle+'%'"
        End If

        ' All five parameters are always supplied, even when the WHERE clause built above does not
        ' reference them, so the parameter list stays fixed while the clause varies.
        Dim params As New List(Of SqlParameter)
        params.Add(BzSQL.GetSqlParameter("StoreID", SqlDbType.Int, StoreID))
        ' Formatting to yyyy-MM-dd drops the pickers' time of day, so the BETWEEN compares whole
        ' days.
        params.Add(BzSQL.GetSqlParameter("BeginDate", SqlDbType.DateTime, Format(BeginDate.Value, "yyyy-MM-dd")))
        params.Add(BzSQL.GetSqlParameter("EndDate", SqlDbType.DateTime, Format(EndDate.Value, "yyyy-MM-dd")))
        params.Add(BzSQL.GetSqlParameter("PlanTypeID", SqlDbType.TinyInt, PlanType.SelectedValue))
        params.Add(BzSQL.GetSqlParameter("PlanTitle", SqlDbType.NVarChar, 50, PlanTitle.Text))
        Dim dt As DataTable = BzSQL.GetDataTableBySQL(sql, params)
        With Dgv
            ' Columns are cleared and rebuilt on every search so repeated searches do not pile up
            ' duplicate columns.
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
                    Case "PlanTitle"
                        .Columns.Add(BzDgv.NewTextColumn("方案名称", "PlanTitle", 250, True, "", True, True, False))
                    Case "PlanTypeName"
                        .Columns.Add(BzDgv.NewTextColumn("方案类型", "PlanTypeName", 100, True, "", True, True, False))
                    Case "BeginDate"
                        .Columns.Add(BzDgv.NewTextColumn("开始时间", "BeginDate", 80, True, "yyyy-MM-dd", True, True, False))
                    Case "EndDate"
                        .Columns.Add(BzDgv.NewTextColumn("结束时间", "EndDate", 80, True, "yyyy-MM-dd", True, True, False))
                    Case "UserName"
                        .Columns.Add(BzDgv.NewTextColumn("创建人", "UserName", 80, True, "", True, True, False))
                    Case "SystemDate"
                        .Columns.Add(BzDgv.NewTextColumn("创建时间", "SystemDate", 80, True, "yyyy-MM-dd", True, True, False))
                    ' FID and TypeID land here as hidden columns; the double-click handler reads
                    ' them by name, so they must stay in the SELECT.
                    Case Else
                        c = New DataGridViewTextBoxColumn
                        c.DataPropertyName = dt.Columns(i).ColumnName
                        c.Name = dt.Columns(i).ColumnName
                        c.Visible = False
                        .Columns.Add(c)
                End Select

            Next
        End With
        BzDgv.SetDgvHeadCenter(Dgv)
    End Sub


    Private Sub Dgv_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles Dgv.CellMouseDoubleClick
        ' Guards against clicks on headers or when nothing is selected.
        If Dgv.CurrentCell Is Nothing OrElse (Dgv.CurrentCell.RowIndex = -1 Or Dgv.CurrentCell.ColumnIndex = -1) Then Return
        ' The FID kept in Tag is what BindDetail, DeletePlan and ChangeTime all act on.
        DgvDetail.Tag = Dgv.CurrentRow.Cells("FID").Value
        PlanTypeID = Dgv.CurrentRow.Cells("TypeID").Value
        PlanName = Dgv.CurrentRow.Cells("PlanTitle").Value
        BindDetail()
    End Sub
    ''' <summary>
    ''' Set on double-click. PlanTypeID picks the detail layout in BindDetail, and PlanName appears
    ''' in the delete prompt.
    ''' </summary>
    Dim PlanTypeID As Integer
    Dim PlanName As String
    Private Sub BindDetail()
        Dim sql As String = "
SELECT  l.PCode5,l.PName,l.Model,l.FromPlace," & BzSQL.GetBaseUnit()
        ' Type 1 plans are priced by piece order: SaleOrder is turned into a text label.
        ' OriginalPrice is 1 only when both SalePrice and SaleRebate are 0 (for example, price 0
        ' and rebate 0 gives 1; price 0 and rebate 8 gives 0) and shows as a checkbox column.
        If PlanTypeID = 1 Then
            sql = sql & "  ,'第' + CONVERT(NVARCHAR(2),sd.SaleOrder) + '件' as SaleOrder,
		CASE WHEN sd.SalePrice =0 AND sd.SaleRebate=0 THEN 1 ELSE 0 end AS OriginalPrice,
		sd.SalePrice,
        sd.SaleRebate
FROM    dbo.SalePlanDetail sd
        JOIN dbo.Level5Products l ON l.PID = sd.PID 
        where sd.FID=@FID order by sd.SaleOrder"
        Else
            ' Other plan types list Quantity, plus a SaleType label chosen by whether SalePrice is
            ' 0.
            sql = sql & "
    , sd.Quantity , CASE WHEN  sd.SalePrice=0 THEN '送' ELSE '买' END SaleType
FROM    dbo.SalePlanDetail sd
        JOIN dbo.Level5Products l ON l.PID = sd.PID
     where sd.FID=@FID
		"
        End If

        Dim params As New List(Of SqlParameter)
        ' After a deletion Tag is 0, so this call reloads the grid for FID 0.
        params.Add(BzSQL.GetSqlParameter("FID", SqlDbType.Int, DgvDetail.Tag))
        Dim dt As DataTable = BzSQL.GetDataTableBySQL(sql, params)
        ' The grid and the navigator BN share one BindingSource, so moving through the navigator
        ' moves the grid's current row.
        Dim bs As New BindingSource
        bs.DataSource = dt
        BN.BindingSource = bs
        With DgvDetail
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .DataSource = bs
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False
            Dim c As New DataGridViewTextBoxColumn
            For i As Integer = 0 To dt.Columns.Count - 1
                Select Case dt.Columns(i).ColumnName
                    Case "PCode5"
                        .Columns.Add(BzDgv.NewTextColumn("商品编码", "PCode5", 80, True, "", True, True, False))
                    Case "PName"
                        .Columns.Add(BzDgv.NewTextColumn("商品名称", "PName", 160, True, "", True, True, False))
                    Case "Model"
                        .Columns.Add(BzDgv.NewTextColumn("规格", "Model", 80, True, "", True, True, False))
                    Case "FromPlace"
                        .Columns.Add(BzDgv.NewTextColumn("生产厂商", "FromPlace", 120, True, "", True, True, False))
                    Case "BaseUnit"
                        .Columns.Add(BzDgv.NewTextColumn("单位", "BaseUnit", 40, True, "", True, True, False))
                    Case "SaleOrder"
                        .Columns.Add(BzDgv.NewTextColumn("销售顺序", "SaleOrder", 80, True, "", True, True, False))
                    Case "OriginalPrice"
                        .Columns.Add(BzDgv.NewCheckColumn("原价", "OriginalPrice", 80, True))
                    Case "Quantity"
                        .Columns.Add(BzDgv.NewTextColumn("数量", "Quantity", 80, True, "0.####", True, True, False))
                    Case "SalePrice"
                        .Columns.Add(BzDgv.NewTextColumn("指定价", "SalePrice", 80, True, "0.####", True, True, False))
                    Case "SaleType"
                        .Columns.Add(BzDgv.NewTextColumn("", "SaleType", 80, True, "", True, True, False))
                    Case "SaleRebate"
                        .Columns.Add(BzDgv.NewTextColumn("指定折扣", "SaleRebate", 80, True, "0.####", True, True, False))
                    Case Else
                        c = New DataGridViewTextBoxColumn
                        c.DataPropertyName = dt.Columns(i).ColumnName
                        c.Name = dt.Columns(i).ColumnName
                        c.Visible = False
                        .Columns.Add(c)
                End Select

            Next
        End With
        BzDgv.SetDgvHeadCenter(DgvDetail)
    End Sub

    Private Sub DeletePlan_Click(sender As Object, e As EventArgs) Handles DeletePlan.Click
        If CLng(DgvDetail.Tag) = 0 Then Exit Sub  ' no plan opened, or it was just deleted
        If ShowAsk("是否确认删除方案" & PlanName & "？") Then
            ' The plan is marked with Status 99 rather than removed, which is why Bind's Status=0
            ' filter hides it afterwards; the same FID is then passed to UpdateProductStatus.
            BzSQL.ExecSQL("Update SalePlan set Status=99 where FID=" & CLng(DgvDetail.Tag))
            Dim bll As New SalePlan_BLL()
            bll.UpdateProductStatus(DgvDetail.Tag)
            ShowMsg("方案删除成功！")
            ' Resetting Tag to 0 makes both buttons' guards exit until another plan is
            ' double-clicked. Both grids are then refreshed, the list without the plan and the
            ' detail for FID 0.
            DgvDetail.Tag = 0
            Bind()
            BindDetail()
        End If

    End Sub

    Private Sub ChangeTime_Click(sender As Object, e As EventArgs) Handles ChangeTime.Click
        If CLng(DgvDetail.Tag) = 0 Then Exit Sub  ' no plan opened, or it was just deleted
        Dim frm As New frmSalePlanUpdate()
        frm.StartPosition = FormStartPosition.CenterScreen

        ' The dialog is modal, so Bind runs only after it closes, refreshing the list with any
        ' changed dates. The detail grid is not reloaded.
        frm.FID = DgvDetail.Tag
        frm.ShowDialog()
        frm.Dispose()
        Bind()

    End Sub


End Class
