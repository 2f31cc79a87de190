' Maintains sales-limit links between products and clients in one of two modes, chosen by
' LimitModel before the form loads; the mode sets the button captions and the @TypeID sent to
' every stored procedure. DgvP holds products and DgvC holds clients. BindP and BindC fill them by
' a filtered search (TypeID 1), by the links of one item picked in the other grid (TypeID 2), or
' by all linked items (TypeID 3). The user ticks the flg checkbox in both grids. AddR or DeleteR
' then calls SaleLimit_Set once for each ticked product paired with each ticked client, over the
' shared connection conn. The Tag of PCode and ClientCode holds the ID picked from a popup, with 0
' meaning none.
Imports System.Data.SqlClient
Public Class frmSalesPCLimit
    Public LimitModel As Integer = 1
    Private Sub frmSalesPCLimit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A Tag of 0 means nothing is picked yet; the KeyDown and LostFocus handlers below reset
        ' it to 0 when the text is cleared or a lookup fails.
        ClientCode.Tag = 0
        PCode.Tag = 0
        BindCombox()
        ' The caption pairs differ only by mode; the same AddR and DeleteR code serves both modes.
        If LimitModel = 1 Then
            AddRelation.Text = "添加限制销售"
            DeleteRelation.Text = "解除限制销售"
        End If
        If LimitModel = 2 Then
            AddRelation.Text = "添加只限销售"
            DeleteRelation.Text = "解除只限销售"
        End If
        BindSales()
    End Sub
    Private Sub BindSales()
        ' Lists the users whose group ID appears among the 'c_Sales_GroupID' option rows; the IN
        ' lets several option rows each add a group.
        Dim dt As DataTable = BzSQL.GetDataTable("Select UserID,UserName from Users 
        where UserGroupID in (SELECT OptionValue
        FROM dbo.c_SystemOptions WHERE OptionName='c_Sales_GroupID')")
        Sales.DataSource = dt
        Sales.DisplayMember = "UserName"
        Sales.ValueMember = "UserID"
    End Sub
    Private Sub SearchClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchClient.Click
        BindC(1)
    End Sub
    Private Sub AddRelation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddRelation.Click
        AddR()
    End Sub
    Private Sub DeleteRelation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteRelation.Click
        DeleteR()
    End Sub
    ''' <summary>
    ''' Only rows with a nonzero PID are toggled, so an empty or new row with no product is never
    ''' ticked and never reaches AddR or DeleteR.
    ''' </summary>
    Private Sub PAllCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PAllCheck.CheckedChanged
        Dim P As Integer
        For P = 0 To DgvP.Rows.Count - 1
            If CNull3(DgvP.Rows(P).Cells("PID").Value, 0) <> 0 Then
                If PAllCheck.Checked = True Then
                    DgvP.Rows(P).Cells("flg").Value = 1
                Else
                    DgvP.Rows(P).Cells("flg").Value = 0
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Does the same for clients, keyed on ClientID.
    ''' </summary>
    Private Sub CAllCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CAllCheck.CheckedChanged
        Dim C As Integer
        For C = 0 To DgvC.Rows.Count - 1
            If CNull3(DgvC.Rows(C).Cells("ClientID").Value, 0) <> 0 Then
                If CAllCheck.Checked = True Then
                    DgvC.Rows(C).Cells("flg").Value = 1
                Else
                    DgvC.Rows(C).Cells("flg").Value = 0
                End If
            End If
        Next
    End Sub
    Sub BindCombox()
        ' The UNION adds a blank entry with ID 0 to the client-type list; that selected value goes
        ' straight into @ClientTypeID in BindC(1). UNION also removes duplicate rows.
        Dim dt As DataTable = BzSQL.GetDataTable("SELECT ClientTypeID,ClientType FROM dbo.ClientTypes Union SELECT 0,''")
        StoreType.DataSource = dt
        StoreType.ValueMember = "ClientTypeID"
        StoreType.DisplayMember = "ClientType"
    End Sub
    ''' <summary>
    ''' TypeID 1 searches products by the PCode and FromPlace text. TypeID 2 lists the products
    ''' linked to ClientID in the current mode. TypeID 3 lists every linked product in the current
    ''' mode. For TypeID 2 with ClientID 0, a message is shown and the grid keeps its old content;
    ''' other unmatched combinations leave dt as a new empty table.
    ''' </summary>
    Sub BindP(ByVal TypeID As Integer, Optional ByVal ClientID As Long = 0)
        Dim dt As New DataTable
        If TypeID = 1 Then
            Dim params(2) As SqlParameter
            params(0) = New SqlParameter("@PCode", PCode.Text.Trim)
            params(1) = New SqlParameter("@FromPlace", FromPlace.Text.Trim)
            dt = BzSQL.GetDataTableByProcedure("Product_Get2", params)
        ElseIf TypeID = 2 And LimitModel = 1 Then
            If ClientID = 0 Then
                ShowMsg("请先选择需要查询的客户信息。")
                Exit Sub
            End If
            Dim params(3) As SqlParameter
            ' FunType 2 with a @ClientID asks SaleLimit_Get for one client's products, and @TypeID
            ' carries the mode; the branch below differs only in that value.
            params(0) = New SqlParameter("@FunType", 2)
            params(1) = New SqlParameter("@ClientID", ClientID)
            params(2) = New SqlParameter("@StoreID", StoreID)
            params(3) = New SqlParameter("@TypeID", 1)
            dt = BzSQL.GetDataTableByProcedure("SaleLimit_Get", params)
        ElseIf TypeID = 2 And LimitModel = 2 Then
            If ClientID = 0 Then
                ShowMsg("请先选择需要查询的客户信息。")
                Exit Sub
            End If
            Dim params(3) As SqlParameter
            params(0) = New SqlParameter("@FunType", 2)
            params(1) = New SqlParameter("@ClientID", ClientID)
            params(2) = New SqlParameter("@StoreID", StoreID)
            params(3) = New SqlParameter("@TypeID", 2)
            dt = BzSQL.GetDataTableByProcedure("SaleLimit_Get", params)
        ElseIf TypeID = 3 And LimitModel = 1 Then
            Dim params(2) As SqlParameter
            ' FunType 5 takes no client or product, only the store and mode, and is used for the
            ' list of all linked products.
            params(0) = New SqlParameter("@FunType", 5)
            params(1) = New SqlParameter("@StoreID", StoreID)
            params(2) = New SqlParameter("@TypeID", 1)
            dt = BzSQL.GetDataTableByProcedure("SaleLimit_Get", params)
        ElseIf TypeID = 3 And LimitModel = 2 Then
            Dim params(2) As SqlParameter
            params(0) = New SqlParameter("@FunType", 5)
            params(1) = New SqlParameter("@StoreID", StoreID)
            params(2) = New SqlParameter("@TypeID", 2)
            dt = BzSQL.GetDataTableByProcedure("SaleLimit_Get", params)
        End If
        ' The grid is rebuilt on every call. Clearing the columns and turning off
        ' AutoGenerateColumns means only the columns added in the loop below appear.
        With DgvP
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .DataSource = dt
            .ReadOnly = False
            Dim dgvTextColumn As New DataGridViewTextBoxColumn
            ' Known column names get captioned, visible columns. Any other result column, such as
            ' PID, is still added but hidden. This matters because AddR, DeleteR and the click
            ' handlers read Cells("PID") and Cells("ClientID") by name.
            For i As Integer = 0 To dt.Columns.Count - 1
                Select Case dt.Columns(i).ColumnName
                    Case "PCode"
                        .Columns.Add(BzDgv.NewTextColumn("商品编码", "PCode", 80, False, "", True, True, False))
                    Case "PName"
                        .Columns.Add(BzDgv.NewTextColumn("商品名称", "PName", 160, True, "", True, True, False))
                    Case "Model"
                        .Columns.Add(BzDgv.NewTextColumn("规格", "Model", 80, True, "", True, True, False))
                    Case "FromPlace"
                        .Columns.Add(BzDgv.NewTextColumn("生产厂商", "FromPlace", 160, True, "", True, True, False))
                    Case "flg"
                        .Columns.Add(BzDgv.NewCheckColumn("确认", "flg", 40, False))
                    Case Else
                        dgvTextColumn = New DataGridViewTextBoxColumn
                        dgvTextColumn.DataPropertyName = dt.Columns(i).ColumnName
                        dgvTextColumn.Name = dt.Columns(i).ColumnName
                        dgvTextColumn.Visible = False
                        .Columns.Add(dgvTextColumn)
                End Select
            Next
        End With
        BzDgv.SetDgvHeadCenter(DgvP)
        ' These lines need the result to contain a PName column. The underline and blue colour
        ' mark the column as clickable; DgvP_CellClick reacts to it by loading the linked clients.
        DgvP.Columns("PName").DefaultCellStyle.Font = New Font("宋体", 9, FontStyle.Underline)
        DgvP.Columns("PName").DefaultCellStyle.ForeColor = Color.Blue
        DgvP.Columns("PName").ToolTipText = "查看相应绑定客户信息"
    End Sub
    ''' <summary>
    ''' Mirrors BindP for clients. TypeID 1 filters by code, type and areas; TypeID 2 lists clients
    ''' linked to PID using FunType 1; TypeID 3 lists all linked clients using FunType 4. For TypeID
    ''' 2 with PID 0, a message is shown and the grid is left unchanged.
    ''' </summary>
    Sub BindC(ByVal TypeID As Integer, Optional ByVal PID As Long = 0)
        Dim dt As New DataTable
        If TypeID = 1 Then
            Dim params(2) As SqlParameter
            params(0) = New SqlParameter("@ClientCode", ClientCode.Text.Trim)
            params(1) = New SqlParameter("@ClientTypeID", StoreType.SelectedValue)
            ' The comma-separated Area text becomes one quoted list string, with embedded quotes
            ' doubled. For example, North,O'Hare gives 'North','O''Hare'.
            Dim areas() As String = Area.Text.Trim.Split(",")
            Dim quotedAreas As String = ""
            For Each item In areas
                quotedAreas = quotedAreas + "'" + item.Replace("'", "''") + "',"
            Next
            ' Split always returns at least one item, so the string ends in a comma and this cut
            ' is safe. An empty Area gives the single item '' in the string.
            quotedAreas = quotedAreas.Substring(0, quotedAreas.Length - 1)
            params(2) = New SqlParameter("@Area", quotedAreas)
            dt = BzSQL.GetDataTableByProcedure("Client_Get2", params)
        ElseIf TypeID = 2 And LimitModel = 1 Then
            If PID = 0 Then
                ShowMsg("请先选择需要查询的商品信息。")
                Exit Sub
            End If
            Dim params(3) As SqlParameter
            params(0) = New SqlParameter("@FunType", 1)
            params(1) = New SqlParameter("@PID", PID)
            params(2) = New SqlParameter("@StoreID", StoreID)
            params(3) = New SqlParameter("@TypeID", 1)
            dt = BzSQL.GetDataTableByProcedure("SaleLimit_Get", params)
        ElseIf TypeID = 2 And LimitModel = 2 Then
            If PID = 0 Then
                ShowMsg("请先选择需要查询的商品信息。")
                Exit Sub
            End If
            Dim params(3) As SqlParameter
            params(0) = New SqlParameter("@FunType", 1)
            params(1) = New SqlParameter("@PID", PID)
            params(2) = New SqlParameter("@StoreID", StoreID)
            params(3) = New SqlParameter("@TypeID", 2)
            dt = BzSQL.GetDataTableByProcedure("SaleLimit_Get", params)
        ElseIf TypeID = 3 And LimitModel = 1 Then
            Dim params(2) As SqlParameter
            params(0) = New SqlParameter("@FunType", 4)
            params(1) = New SqlParameter("@StoreID", StoreID)
            params(2) = New SqlParameter("@TypeID", 1)
            dt = BzSQL.GetDataTableByProcedure("SaleLimit_Get", params)
        ElseIf TypeID = 3 And LimitModel = 2 Then
            Dim params(2) As SqlParameter
            params(0) = New SqlParameter("@FunType", 4)
            params(1) = New SqlParameter("@StoreID", StoreID)
            params(2) = New SqlParameter("@TypeID", 2)
            dt = BzSQL.GetDataTableByProcedure("SaleLimit_Get", params)
        End If
        With DgvC
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .DataSource = dt
            .ReadOnly = False
            Dim dgvTextColumn As New DataGridViewTextBoxColumn
            For i As Integer = 0 To dt.Columns.Count - 1
                Select Case dt.Columns(i).ColumnName
                    Case "ClientCode"
                        .Columns.Add(BzDgv.NewTextColumn("客户编码", "ClientCode", 80, False, "", True, True, False))
                    Case "ClientName"
                        .Columns.Add(BzDgv.NewTextColumn("客户名称", "ClientName", 260, True, "", True, True, False))
                    Case "flg"
                        .Columns.Add(BzDgv.NewCheckColumn("确认", "flg", 40, False))
                    Case Else
                        dgvTextColumn = New DataGridViewTextBoxColumn
                        dgvTextColumn.DataPropertyName = dt.Columns(i).ColumnName
                        dgvTextColumn.Name = dt.Columns(i).ColumnName
                        dgvTextColumn.Visible = False
                        .Columns.Add(dgvTextColumn)
                End Select
            Next
        End With
        BzDgv.SetDgvHeadCenter(DgvC)
        DgvC.Columns("ClientName").DefaultCellStyle.Font = New Font("宋体", 9, FontStyle.Underline)
        DgvC.Columns("ClientName").DefaultCellStyle.ForeColor = Color.Blue
        DgvC.Columns("ClientName").ToolTipText = "查看相应绑定商品信息"
    End Sub
    Sub DeleteR()
        Dim i, j As Integer
        Dim cmd As New SqlCommand()
        Try
            ' The shared conn is opened here and closed in Finally. It must be closed on entry, or
            ' Open throws and the error path below is taken.
            conn.Open()
            cmd.Connection = conn
            With cmd
                .CommandType = CommandType.StoredProcedure
                .CommandText = "SaleLimit_Set"
                For i = 0 To DgvP.Rows.Count - 1
                    If CNull3(DgvP.Rows(i).Cells("flg").Value, 0) = 1 Then
                        For j = 0 To DgvC.Rows.Count - 1
                            If CNull3(DgvC.Rows(j).Cells("flg").Value, 0) = 1 Then
                                ' Continue For moves on in the inner client loop, so only this one
                                ' pair is skipped when either ID is 0.
                                If CNull3(DgvP.Rows(i).Cells("PID").Value, 0) = 0 Or CNull3(DgvC.Rows(j).Cells("ClientID").Value, 0) = 0 Then Continue For
                                ' One command object is reused for every pair, so its parameters
                                ' are cleared before each call, or they would pile up.
                                .Parameters.Clear()
                                .Parameters.Add("@FunType", SqlDbType.Int).Value = 2
                                If LimitModel = 1 Then
                                    .Parameters.Add("@TypeID", SqlDbType.Int).Value = 1
                                Else
                                    .Parameters.Add("@TypeID", SqlDbType.Int).Value = 2
                                End If
                                .Parameters.Add("@StoreID", SqlDbType.Int).Value = StoreID
                                .Parameters.Add("@UserID", SqlDbType.Int).Value = UserID
                                .Parameters.Add("@PID", SqlDbType.Int).Value = DgvP.Rows(i).Cells("PID").Value
                                .Parameters.Add("@ClientID", SqlDbType.Int).Value = DgvC.Rows(j).Cells("ClientID").Value
                                .ExecuteNonQuery()
                            End If
                        Next
                    End If
                Next
            End With
        Catch ex As Exception
            ' The Finally block still runs before Exit Sub. Calls already made for earlier pairs
            ' stay in effect, and the success message is not shown.
            ShowErr(ex.Message)
            Exit Sub
        Finally
            conn.Close()
            cmd.Dispose()
        End Try
        ShowMsg("删除成功！")
    End Sub
    Sub AddR()
        Dim i, j As Integer
        Dim cmd As New SqlCommand()
        Try
            conn.Open()
            cmd.Connection = conn
            With cmd
                .CommandType = CommandType.StoredProcedure
                .CommandText = "SaleLimit_Set"
                For i = 0 To DgvP.Rows.Count - 1
                    If CNull3(DgvP.Rows(i).Cells("flg").Value, 0) = 1 Then
                        For j = 0 To DgvC.Rows.Count - 1
                            If CNull3(DgvC.Rows(j).Cells("flg").Value, 0) = 1 Then
                                If CNull3(DgvP.Rows(i).Cells("PID").Value, 0) = 0 Or CNull3(DgvC.Rows(j).Cells("ClientID").Value, 0) = 0 Then Continue For
                                .Parameters.Clear()
                                .Parameters.Add("@FunType", SqlDbType.Int).Value = 1
                                If LimitModel = 1 Then
                                    .Parameters.Add("@TypeID", SqlDbType.Int).Value = 1
                                    .Parameters.Add("@Note", SqlDbType.NVarChar, 50).Value = "商品限制销售"
                                Else
                                    .Parameters.Add("@TypeID", SqlDbType.Int).Value = 2
                                    .Parameters.Add("@Note", SqlDbType.NVarChar, 50).Value = "商品只限销售"
                                End If
                                .Parameters.Add("@StoreID", SqlDbType.Int).Value = StoreID
                                .Parameters.Add("@PID", SqlDbType.Int).Value = DgvP.Rows(i).Cells("PID").Value
                                .Parameters.Add("@UserID", SqlDbType.Int).Value = UserID
                                .Parameters.Add("@ClientID", SqlDbType.Int).Value = DgvC.Rows(j).Cells("ClientID").Value
                                .ExecuteNonQuery()
                            End If
                        Next
                    End If
                Next
            End With
        Catch ex As Exception
            ShowErr(ex.Message)
            Exit Sub
        Finally
            conn.Close()
            cmd.Dispose()
        End Try
        ShowMsg("保存成功！")
    End Sub
#Region "弹出查询"
    ''' <summary>
    ''' Enter with non-empty text opens the product popup. A chosen row puts its PID into Tag and
    ''' its name into Text, and TAB moves focus on. No choice clears both fields, so the Tag never
    ''' keeps a stale ID.
    ''' </summary>
    Private Sub PCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PCode.KeyDown
        If e.KeyCode = Keys.Enter Then
            If PCode.Text.Trim = "" Then Exit Sub
            Dim dr As DataRow = BzPop.PopProducts(PCode.Text, -1, False, False, False, False)
            If dr Is Nothing Then
                PCode.Tag = 0
                PCode.Text = ""
                Exit Sub
            End If
            PCode.Tag = dr("PID")
            PCode.Text = CStr(dr("PName"))
            SendKeys.Send("{TAB}")
        End If
    End Sub
    ''' <summary>
    ''' Clearing the text by hand and leaving the box also drops the picked ID.
    ''' </summary>
    Private Sub PCode_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles PCode.LostFocus
        If PCode.Text.Trim = "" Then PCode.Tag = 0
    End Sub
    Private Sub SearchProduct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchProduct.Click
        BindP(1)
    End Sub
    ''' <summary>
    ''' Works the same way as PCode_KeyDown for customers, storing ClientID in Tag and showing
    ''' ClientName.
    ''' </summary>
    Private Sub ClientCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ClientCode.KeyDown
        If e.KeyCode = Keys.Enter Then
            If ClientCode.Text.Trim() = "" Then Exit Sub
            Dim dr As DataRow = BzPop.PopClients(ClientCode.Text.Trim, BzPop.ClientTypes.Customer, False)
            If dr Is Nothing Then
                ClientCode.Text = ""
                ClientCode.Tag = 0
                Exit Sub
            End If
            ClientCode.Text = CStr(dr("ClientName"))
            ClientCode.Tag = dr("ClientID")
            SendKeys.Send("{TAB}")
        End If
    End Sub
    Private Sub ClientCode_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClientCode.LostFocus
        If ClientCode.Text.Trim = "" Then ClientCode.Tag = 0
    End Sub
    ''' <summary>
    ''' Enter while editing a ClientCode cell looks up the client and fills that row's name and ID.
    ''' It ticks the row so the next AddR or DeleteR includes it, then moves to the next row.
    ''' </summary>
    Private Sub DgvC_EnterPress(ByVal sender As DataGridViewTextBoxEditingControl) Handles DgvC.EnterPress
        If DgvC.Columns(DgvC.CurrentCell.ColumnIndex).Name = "ClientCode" Then
            If sender.Text = "" Then Exit Sub
            Dim dr As DataRow = BzPop.PopClients(sender.Text, BzPop.ClientTypes.Customer, False)
            If dr IsNot Nothing Then
                sender.Text = CStr(dr("ClientCode"))
                DgvC.CurrentRow.Cells("ClientName").Value = dr("ClientName")
                DgvC.CurrentRow.Cells("ClientID").Value = dr("ClientID")
                DgvC.CurrentRow.Cells("flg").Value = 1
                DgvCRowChange(DgvC.CurrentCell.RowIndex, DgvC.CurrentCell.ColumnIndex)
            End If
        End If
    End Sub
    Private Sub DgvC_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        If e.RowIndex = -1 Or e.ColumnIndex = -1 Then Exit Sub
    End Sub
    ''' <summary>
    ''' For the ClientCode column only, moves the current cell to the same column one row down,
    ''' ready for the next code.
    ''' </summary>
    Sub DgvCRowChange(ByVal row As Integer, ByVal col As Integer)
        With DgvC
            Select Case .Columns(col).Name
                Case "ClientCode"
                    .CurrentCell = .Rows(row + 1).Cells("ClientCode")
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Works the same way as DgvC_EnterPress for products, also filling Model and FromPlace before
    ''' ticking the row.
    ''' </summary>
    Private Sub DgvP_EnterPress(ByVal sender As DataGridViewTextBoxEditingControl) Handles DgvP.EnterPress
        If DgvP.Columns(DgvP.CurrentCell.ColumnIndex).Name = "PCode" Then
            If sender.Text = "" Then Exit Sub
            Dim dr As DataRow = BzPop.PopProducts(sender.Text, -1, False, False, False, False)
            If dr IsNot Nothing Then
                sender.Text = CStr(dr("PCode"))
                DgvP.CurrentRow.Cells("PName").Value = dr("PName")
                DgvP.CurrentRow.Cells("PID").Value = dr("PID")
                DgvP.CurrentRow.Cells("Model").Value = dr("Model")
                DgvP.CurrentRow.Cells("FromPlace").Value = dr("FromPlace")
                DgvP.CurrentRow.Cells("flg").Value = 1
                DgvPRowChange(DgvP.CurrentCell.RowIndex, DgvP.CurrentCell.ColumnIndex)
            End If
        End If
    End Sub
    Private Sub DgvP_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgvP.CellEndEdit
        If e.RowIndex = -1 Or e.ColumnIndex = -1 Then Exit Sub
    End Sub
    Sub DgvPRowChange(ByVal row As Integer, ByVal col As Integer)
        With DgvP
            Select Case .Columns(col).Name
                Case "PCode"
                    .CurrentCell = .Rows(row + 1).Cells("PCode")
            End Select
        End With
    End Sub
#End Region
    ''' <summary>
    ''' Commits a checkbox click at once instead of when the cell is left. This way flg already
    ''' holds the new value if the user goes straight to the add or delete button.
    ''' </summary>
    Private Sub DgvC_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgvC.CurrentCellDirtyStateChanged
        If DgvC.Columns(DgvC.CurrentCell.ColumnIndex).Name = "flg" Then
            If DgvC.IsCurrentCellDirty = True Then
                DgvC.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        End If
    End Sub
    Private Sub DgvP_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgvP.CurrentCellDirtyStateChanged
        If DgvP.Columns(DgvP.CurrentCell.ColumnIndex).Name = "flg" Then
            If DgvP.IsCurrentCellDirty = True Then
                DgvP.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clicking a product name loads the clients linked to that product in the current mode. A
    ''' DBNull PID, such as on an empty row, loads nothing.
    ''' </summary>
    Private Sub DgvP_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgvP.CellClick
        If e.ColumnIndex = -1 Or e.RowIndex = -1 Then Exit Sub
        If DgvP.Columns(e.ColumnIndex).Name = "PName" Then
            If Not IsDBNull(DgvP.CurrentRow.Cells("PID").Value) = True Then
                BindC(2, DgvP.CurrentRow.Cells("PID").Value)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clicking a client name loads the products linked to that client in the current mode.
    ''' </summary>
    Private Sub DgvC_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgvC.CellClick
        If e.ColumnIndex = -1 Or e.RowIndex = -1 Then Exit Sub
        If DgvC.Columns(e.ColumnIndex).Name = "ClientName" Then
            If Not IsDBNull(DgvC.CurrentRow.Cells("ClientID").Value) = True Then
                BindP(2, DgvC.CurrentRow.Cells("ClientID").Value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the area picker modally, seeded with the current Area text. When the returned Domain
    ''' is not empty, its last character is cut off, leaving the comma-separated list that BindC
    ''' splits. An empty Domain clears Area.
    ''' </summary>
    Private Sub btnArea_Click(sender As Object, e As EventArgs) Handles btnArea.Click
        Dim PopWin As New PopAreas
        PopWin.ParentIDs = Area.Text
        PopWin.TypeID = 1
        PopWin.StartPosition = FormStartPosition.CenterScreen
        PopWin.ShowDialog()
        If PopWin.Domain <> "" Then
            PopWin.Domain = PopWin.Domain.Remove(Len(PopWin.Domain) - 1, 1)
        End If
        Area.Text = PopWin.Domain
        Area.Tag = 0

    End Sub

    ''' <summary>
    ''' Shows every client and every product with a link in the current mode, so the user can tick
    ''' across both lists.
    ''' </summary>
    Private Sub SeachAll_Click(sender As Object, e As EventArgs) Handles SeachAll.Click
        BindC(3)
        BindP(3)
    End Sub
End Class
