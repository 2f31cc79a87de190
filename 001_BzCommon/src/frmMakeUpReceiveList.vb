' Lists the MakeUp receipt forms that match a date range, the store, the supplier and form-number
' filters, and adds a total row at the end. Double-clicking a receipt shows the forms it relates
' to in a detail grid. DgvDetail.Tag holds the FID of the chosen receipt and is the shared key for
' detail binding, reversal and printing. Reversal has three steps: tlReverse rebinds the detail
' grid with a tick column, the user ticks rows, and tlReverse2 writes a negating receipt in one
' transaction, then rebinds both grids. New entry forms are handed to the host through the OpenNew
' event rather than shown here.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Math
Public Class frmMakeUpReceiveList
    ''' <summary>
    ''' The host receives the created form and its caption, so it decides how the form is displayed.
    ''' </summary>
    Public Delegate Sub TransfDelegate(ByVal NewF As System.Windows.Forms.Form, ByVal FName As String)
    Public Event OpenNew As TransfDelegate
    ''' <summary>
    ''' A Tag of 0 means no receipt is chosen yet. Both pickers start at today, so the first Bind
    ''' lists only today's receipts, and the reversal confirm button stays hidden until tlReverse is
    ''' used.
    ''' </summary>
    Private Sub frmMakeUpReceiveList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DgvDetail.Tag = 0
        StartDate.Value = Now.Date
        EndDate.Value = Now.Date
        Bind()
        tlReverse2.Visible = False
        tlPrint.Enabled = True
        tlReverse.Enabled = True
    End Sub
    Private Sub ClientName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ClientName.KeyDown
        '键盘回车时，弹出客户列表窗体，并返回客户信息
        If e.KeyCode = Keys.Enter Then
            ' Enter on an empty box does nothing; otherwise the typed text is searched in the
            ' supplier picker.
            If ClientName.Text.Trim <> "" Then
                Dim dr As DataRow = BzPop.PopClients(ClientName.Text.Trim, ClientTypes.Supplier, False)
                ' If the picker returns no row, both the text and the id are reset, so a
                ' half-typed name is not left behind.
                If dr Is Nothing Then
                    ClientName.Text = ""
                    ClientName.Tag = 0
                Else
                    ClientName.Text = dr.Item("ClientName")
                    ClientName.Tag = dr.Item("ClientID")
                    ' After a successful pick, focus moves to the next control as if Tab were
                    ' pressed.
                    SendKeys.Send("{TAB}")
                End If
            End If
        End If

    End Sub
    Private Sub ClientName_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClientName.LostFocus
        ' Clearing the box by hand also resets the stored id to 0.
        If ClientName.Text.Trim = "" Then
            ClientName.Tag = 0
        End If
    End Sub
    Private Sub AddNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNew.Click
        Dim NewF As New frmMakeUpReceiveSet
        ' The caption passed here becomes the title the host uses for the new entry form.
        RaiseEvent OpenNew(NewF, "补差收款-制单")
    End Sub
    Private Sub Search_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Search.Click
        Bind()
    End Sub
    ''' <summary>
    ''' Runs the list stored procedure with the current filters, appends a total row and rebuilds
    ''' the main grid's columns from scratch each time it is called.
    ''' </summary>
    Public Sub Bind()
        Dim p As New List(Of SqlParameter)
        p.Add(GetSqlParameter("@StartDate", SqlDbType.DateTime, StartDate.Value))
        p.Add(GetSqlParameter("@EndDate", SqlDbType.DateTime, EndDate.Value))
        p.Add(GetSqlParameter("@StoreID", SqlDbType.Int, StoreID))
        ' The supplier filter sends the visible name text as @ClientCode; the id kept in
        ' ClientName.Tag is not used for searching.
        p.Add(GetSqlParameter("@ClientCode", SqlDbType.NVarChar, 50, ClientName.Text.Trim))
        p.Add(GetSqlParameter("@FormNumber", SqlDbType.NVarChar, 50, FormNumber.Text.Trim))
        p.Add(GetSqlParameter("@C_FormNumber", SqlDbType.NVarChar, 50, C_FormNumber.Text.Trim))
        Dim dt As DataTable = GetDataTableByProcedure("MakeUp_ReceiveList_Get ", p)
        '加合计
        Dim newrow = dt.NewRow
        newrow("ClientName") = "合计"
        newrow("TaxSum") = 0
        For i = 0 To dt.Rows.Count - 1
            If Not IsDBNull(dt.Rows(i)("TaxSum")) Then newrow("TaxSum") = newrow("TaxSum") + dt.Rows(i)("TaxSum")
        Next
        dt.Rows.Add(newrow)

        With Dgv
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False '不自动创建列
            .AllowUserToAddRows = False  '不显示添加行
            .AllowUserToOrderColumns = False '不允许排序
            .AllowUserToDeleteRows = True
            ' This second assignment overrides the one two lines up, so users can drag columns
            ' into a new order.
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .DataSource = dt.DefaultView
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False

            ' Known columns get a caption, width and format. Every other result column is added
            ' hidden so its value can still be read by name, for example FID in the double-click
            ' handler.
            Dim c As New DataGridViewTextBoxColumn
            For i = 0 To dt.Columns.Count - 1
                Select Case dt.Columns(i).ColumnName
                    Case "ClientCode"
                        .Columns.Add(NewTextColumn("供应商编码", "ClientCode", 80, True, "", True, True, False))
                    Case "ClientName"
                        .Columns.Add(NewTextColumn("供应商名称", "ClientName", 220, True, "", True, True, False))
                    Case "FormNumber"
                        .Columns.Add(NewTextColumn("单据编号", "FormNumber", 80, True, "", True, True, False))
                    Case "UserName"
                        .Columns.Add(NewTextColumn("制单人", "UserName", 80, True, "", True, True, False))
                    Case "SystemDate"
                        .Columns.Add(NewTextColumn("收款日期", "SystemDate", 80, True, "yyyy-MM-dd", True, True, False))
                    Case "PayTypeName"
                        .Columns.Add(NewTextColumn("收款方式", "PayTypeName", 100, True, "", True, True, False))
                    Case "TaxSum"
                        .Columns.Add(NewTextColumn("金额", "TaxSum", 80, True, "0.00##", True, True, False))
                    Case Else
                        c = New DataGridViewTextBoxColumn
                        c.DataPropertyName = dt.Columns(i).ColumnName
                        c.Name = dt.Columns(i).ColumnName
                        c.Visible = False
                        .Columns.Add(c)
                End Select
            Next
        End With
        SetDgvHeadCenter(Dgv) 'dataGridView表头自动居中 
    End Sub
    ''' <summary>
    ''' Shows the product lines behind the chosen receipt. Each receipt detail row points through
    ''' RelatedID to a MakeUp_Form, and every detail line of that form is joined to its product, so
    ''' the grid gets one row per product line of each related form. Any open reversal mode is also
    ''' cleared here.
    ''' </summary>
    Public Sub BindDetailP()
        tlPrint.Enabled = True
        tlReverse.Enabled = True
        tlReverse2.Visible = False
        Dim sql As String = "SELECT  f.FormNumber,f.SystemDate,f.PurDate,p.PCode,p.PName,p.Model,p.FromPlace,
        fd2.Quantity,fd2.TaxPrice,fd2.TaxTotal,f.FID,fd.SubNote,
        ISNULL(fd.bReverse,0) AS bReverse,0 Reverse,fd.DetailID
        FROM    MakeUp_Detail fd
                JOIN MakeUp_Form f ON fd.RelatedID = f.FID
                JOIN dbo.MakeUp_Detail fd2 ON f.FID = fd2.FID
                JOIN dbo.Products p ON fd2.PID = p.PID
        WHERE   fd.FID=@FID"

        Dim p As New List(Of SqlParameter)
        ' The receipt's FID comes from DgvDetail.Tag, which is set by the main grid's
        ' double-click.
        p.Add(GetSqlParameter("@FID", SqlDbType.Int, DgvDetail.Tag))
        Dim dt As DataTable = GetDataTableBySQL(sql, p)

        With DgvDetail
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False '不自动创建列
            .AllowUserToAddRows = False  '不显示添加行
            .AllowUserToOrderColumns = False '不允许排序
            .AllowUserToDeleteRows = True
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .DataSource = dt.DefaultView
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False

            Dim c As New DataGridViewTextBoxColumn
            For i = 0 To dt.Columns.Count - 1
                Select Case dt.Columns(i).ColumnName
                    Case "FormNumber"
                        .Columns.Add(NewTextColumn("补差单号", "FormNumber", 100, True, "", True, True, False))
                    Case "SystemDate"
                        .Columns.Add(NewTextColumn("单据日期", "SystemDate", 100, True, "yyyy-MM-dd", True, True, False))
                    Case "PurDate"
                        .Columns.Add(NewTextColumn("购进日期", "PurDate", 100, True, "yyyy-MM-dd", True, True, False))
                    Case "TaxSum"
                        .Columns.Add(NewTextColumn("补差金额", "TaxSum", 100, True, "0.00##", True, True, False))
                    Case "PCode"
                        .Columns.Add(NewTextColumn("商品编码", "PCode", 80, True, "", True, True, False))
                    Case "PName"
                        .Columns.Add(NewTextColumn("商品名称", "PName", 160, True, "", True, True, False))
                    Case "Model"
                        .Columns.Add(NewTextColumn("规格", "Model", 80, True, "", True, True, False))
                    Case "FromPlace"
                        .Columns.Add(NewTextColumn("生产厂商", "FromPlace", 120, True, "", True, True, False))
                    Case "BaseUnit"
                        .Columns.Add(NewTextColumn("单位", "BaseUnit", 40, True, "", True, True, False))
                    Case "UnitType"
                        .Columns.Add(NewTextColumn("剂型", "UnitType", 80, True, "", True, True, False))
                    Case "Quantity"
                        .Columns.Add(NewTextColumn("数量", "Quantity", 80, True, "0.####", True, True, False))
                    Case "TaxPrice"
                        .Columns.Add(NewTextColumn("补差价", "TaxPrice", 80, True, "0.####", True, True, False))
                    Case "TaxTotal"
                        ' The detail amount is shown with up to four decimals, the same as
                        ' quantity and price in this view.
                        .Columns.Add(NewTextColumn("金额", "TaxTotal", 80, False, "0.####", True, True, False))
                    Case "SubNote"
                        .Columns.Add(NewTextColumn("备注", "SubNote", 200, True, "", True, True, False))
                    Case Else
                        c = New DataGridViewTextBoxColumn
                        c.DataPropertyName = dt.Columns(i).ColumnName
                        c.Name = dt.Columns(i).ColumnName
                        c.Visible = False
                        .Columns.Add(c)
                End Select
            Next
        End With
        SetDgvHeadCenter(DgvDetail) 'dataGridView表头自动居中 
    End Sub
    ''' <summary>
    ''' Reloads the same grid with one row per detail line of the receipt. Each row has the related
    ''' form's number, date and total, the amount received on that line, bReverse (NULL read as 0)
    ''' and a constant 0 column named Reverse that backs the tick box.
    ''' </summary>
    Public Sub BindDetail()
        tlPrint.Enabled = True
        tlReverse.Enabled = True
        tlReverse2.Visible = False
        Dim sql As String = "Select f.FormNumber,f.SystemDate,f.TaxSum,fd.TaxTotal,f.FID,fd.SubNote,IsNull(fd.bReverse,0)as bReverse,0 Reverse,fd.DetailID from MakeUp_Detail fd 
            join MakeUp_Form f on fd.RelatedID =f.FID where fd.FID=@FID"
        Dim p As New List(Of SqlParameter)
        p.Add(GetSqlParameter("@FID", SqlDbType.Int, DgvDetail.Tag))
        Dim dt As DataTable = GetDataTableBySQL(sql, p)

        With DgvDetail
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False '不自动创建列
            .AllowUserToAddRows = False  '不显示添加行
            .AllowUserToOrderColumns = False '不允许排序
            .AllowUserToDeleteRows = True
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .DataSource = dt.DefaultView
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False

            Dim c As New DataGridViewTextBoxColumn
            For i = 0 To dt.Columns.Count - 1
                Select Case dt.Columns(i).ColumnName
                    Case "FormNumber"
                        .Columns.Add(NewTextColumn("补差单号", "FormNumber", 100, True, "", True, True, False))
                    Case "SystemDate"
                        .Columns.Add(NewTextColumn("单据日期", "SystemDate", 100, True, "yyyy-MM-dd", True, True, False))
                    Case "TaxSum"
                        .Columns.Add(NewTextColumn("补差金额", "TaxSum", 100, True, "0.00##", True, True, False))
                    Case "TaxTotal"
                        .Columns.Add(NewTextColumn("收款金额", "TaxTotal", 100, True, "0.00##", True, True, False))
                    Case "SubNote"
                        .Columns.Add(NewTextColumn("备注", "SubNote", 200, True, "", True, True, False))
                    Case "Reverse"
                        ' The tick column is bound to the constant Reverse column, so every row
                        ' starts unticked after a rebind.
                        .Columns.Add(NewCheckColumn("冲票", "Reverse", 40, False))
                    Case Else
                        c = New DataGridViewTextBoxColumn
                        c.DataPropertyName = dt.Columns(i).ColumnName
                        c.Name = dt.Columns(i).ColumnName
                        c.Visible = False
                        .Columns.Add(c)
                End Select
            Next
        End With
        SetDgvHeadCenter(DgvDetail) 'dataGridView表头自动居中 
        ' The tick column stays hidden here and is shown only by tlReverse, so a plain rebind
        ' leaves the grid in view-only mode.
        DgvDetail.Columns("Reverse").Visible = False
        ' Lines already reversed are painted grey. The colour belongs to the grid rows, so it must
        ' be reapplied after every rebind.
        For i = 0 To DgvDetail.Rows.Count - 1 '已冲票的行标灰
            If CBool(DgvDetail.Rows(i).Cells("bReverse").Value) = True Then DgvDetail.Rows(i).DefaultCellStyle.BackColor = Color.DarkGray
        Next
    End Sub

    Private Sub Dgv_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Dgv.CellMouseDoubleClick
        ' A double-click on a header or the row-header area gives an index of -1 and is ignored.
        If e.RowIndex = -1 Or e.ColumnIndex = -1 Then
            Exit Sub
        End If
        ' Remembers the chosen receipt for the detail, reversal and print actions, then shows its
        ' product lines.
        DgvDetail.Tag = Dgv.CurrentRow.Cells("FID").Value
        BindDetailP()
    End Sub
    Private Sub DgvDetail_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DgvDetail.CellMouseDoubleClick
        If e.RowIndex = -1 Or e.ColumnIndex = -1 Then
            Exit Sub
        End If
        ' Only the form-number column opens the related form, modally, by its FID.
        If DgvDetail.Columns(e.ColumnIndex).Name = "FormNumber" Then
            Dim detailForm As New frmMakeUpDetail
            detailForm.FID = DgvDetail.CurrentRow.Cells("FID").Value
            detailForm.StartPosition = FormStartPosition.CenterScreen
            detailForm.ShowDialog()
        End If

    End Sub
    Private Sub tlReverse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlReverse.Click
        ' Switches the detail grid to the per-line layout and makes the tick column editable so
        ' lines can be chosen for reversal.
        BindDetail()
        tlReverse2.Visible = True
        DgvDetail.Columns("Reverse").Visible = True
        DgvDetail.Columns("Reverse").ReadOnly = False
    End Sub
    ''' <summary>
    ''' Adds up TaxTotal over the ticked rows; for example, ticked lines of 200 and 35.5 give 235.5,
    ''' which becomes -235.5 on the new form header.
    ''' </summary>
    Function GetSum()
        Dim taxSum As Double = 0.0
        For i = 0 To DgvDetail.RowCount - 1
            If DgvDetail.Rows(i).Cells("Reverse").Value = 1 Then
                taxSum = taxSum + DgvDetail.Rows(i).Cells("TaxTotal").Value
            End If
        Next
        Return taxSum
    End Function
    Private Sub tlReverse2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlReverse2.Click
        ' All checks run before anything touches the database. At least one row must be ticked,
        ' and a ticked row that is already reversed stops the whole action with a message.
        Dim anyTicked As Integer '冲票是否有选中
        For i = 0 To DgvDetail.RowCount - 1
            If CNull2(DgvDetail.Rows(i).Cells("Reverse").Value, 0) = 1 Then
                anyTicked = 1
            End If
            If CBool(DgvDetail.Rows(i).Cells("bReverse").Value) = True And CNull2(DgvDetail.Rows(i).Cells("Reverse").Value, 0) = 1 Then
                Module1.ShowMsg("不能对同一笔数据进行重复冲票！")
                Exit Sub
            End If
        Next
        If anyTicked = 0 Then
            BzMsg.ShowMsg("请选择要冲票的记录。")
            Exit Sub
        End If
        If Module1.ShowAsk("确定要冲票？") = False Then Exit Sub
        Dim dt As DataTable
        Dim fp As New List(Of SqlParameter)
        fp.Add(GetSqlParameter("@FID", SqlDbType.Int, DgvDetail.Tag))
        ' The original receipt header is read so the new form can copy its store, supplier and
        ' payment type.
        dt = GetDataTableBySQL("Select * from MakeUp_Form where FID=@FID", fp)
        Dim Mycmd As New SqlClient.SqlCommand
        Dim Tran As SqlClient.SqlTransaction = Nothing
        Dim newFID As Integer
        Dim F_Number As Long
        ' The header and all detail writes share one transaction on the shared connection, so
        ' either the whole reversal is stored or none of it is.
        Try
            '**************************  打开连接与启动事务
            conn.Open()  '打开连接
            Tran = conn.BeginTransaction  '启动事务
            '************************** 1.插入表单主体
            Mycmd.Connection = conn
            Mycmd.Transaction = Tran '绑定事务
            Mycmd.CommandType = CommandType.StoredProcedure
            Mycmd.CommandText = "MakeUp_Form_Insert" '自定义的存储过程名
            Mycmd.Parameters.Add("@FormTypeID", SqlDbType.Int).Value = 111
            Mycmd.Parameters.Add("@RelatedFID", SqlDbType.Int).Value = DgvDetail.Tag '货单关于冲票的原单主表fid
            Mycmd.Parameters.Add("@StoreID", SqlDbType.Int).Value = dt.Rows(0)("StoreID")
            Mycmd.Parameters.Add("@ClientID", SqlDbType.Int).Value = dt.Rows(0)("ClientID")
            ' The document date is today with no time part, while SystemTime keeps the full
            ' current time.
            Mycmd.Parameters.Add("@SystemDate", SqlDbType.DateTime).Value = Format(Now.Date, "yyyy-MM-dd")
            Mycmd.Parameters.Add("@SystemTime", SqlDbType.DateTime).Value = Now
            Mycmd.Parameters.Add("@CreatorID", SqlDbType.Int).Value = UserID
            Mycmd.Parameters.Add("@PayTypeID", SqlDbType.Int).Value = dt.Rows(0)("PayTypeID")
            Mycmd.Parameters.Add("@TaxSum", SqlDbType.Money).Value = 0 - GetSum()
            ' The procedure returns the new form's id and number through output parameters; the id
            ' links the detail rows and the number is shown to the user.
            Mycmd.Parameters.Add("@FID", SqlDbType.Int).Direction = ParameterDirection.Output  '获取参数返回值
            Mycmd.Parameters.Add("@FormNumber", SqlDbType.BigInt).Direction = ParameterDirection.Output
            Mycmd.ExecuteNonQuery()
            newFID = Mycmd.Parameters("@FID").Value
            F_Number = Mycmd.Parameters("@FormNumber").Value

            '************************** 插入表单明细
            For i = 0 To DgvDetail.Rows.Count - 1
                If CBool(DgvDetail.Rows(i).Cells("Reverse").Value) Then
                    Mycmd.CommandType = CommandType.StoredProcedure
                    Mycmd.CommandText = "MakeUp_Detail_Insert" '自定义的存储过程名
                    ' One command object is reused, so its parameters are cleared before each
                    ' statement; otherwise the previous statement's parameters would be sent
                    ' along.
                    Mycmd.Parameters.Clear()
                    Mycmd.Parameters.Add("@DetailID", SqlDbType.Int).Direction = ParameterDirection.Output
                    Mycmd.Parameters.Add("@FID", SqlDbType.Int).Value = newFID
                    Mycmd.Parameters.Add("@RelatedID", SqlDbType.Int).Value = DgvDetail.Rows(i).Cells("FID").Value
                    Mycmd.Parameters.Add("@TaxTotal", SqlDbType.Money).Value = 0 - DgvDetail.Rows(i).Cells("TaxTotal").Value
                    Mycmd.Parameters.Add("@SubNote", SqlDbType.NVarChar, 50).Value = ""
                    Mycmd.Parameters.Add("@bReverse", SqlDbType.TinyInt).Value = 1
                    Mycmd.ExecuteNonQuery()
                    Mycmd.CommandType = CommandType.Text
                    Mycmd.CommandText = "Update MakeUp_Form Set TaxPaidSum=IsNull(TaxPaidSum,0)+@PaySum where FID=@FID " '已回款
                    Mycmd.Parameters.Clear()
                    Mycmd.Parameters.Add("@FID", SqlDbType.Int).Value = DgvDetail.Rows(i).Cells("FID").Value
                    Mycmd.Parameters.Add("@PaySum", SqlDbType.Money).Value = 0 - DgvDetail.Rows(i).Cells("TaxTotal").Value
                    Mycmd.ExecuteNonQuery()
                    Mycmd.CommandType = CommandType.Text
                    Mycmd.CommandText = "Update MakeUp_Detail Set bReverse=1 where DetailID=@DetailID " '已冲票
                    Mycmd.Parameters.Clear()
                    Mycmd.Parameters.Add("@DetailID", SqlDbType.Int).Value = DgvDetail.Rows(i).Cells("DetailID").Value
                    Mycmd.ExecuteNonQuery()
                End If
            Next
            ' Commit happens only after every ticked row has been written.
            Tran.Commit() '全部命令执行完毕后提交事务
        Catch ex As Exception
            ' On any error the header, detail rows and updates are all rolled back, and the method
            ' exits before the success message and rebinds.
            If Tran IsNot Nothing Then Tran.Rollback() '发生意外时回滚
            Module1.ShowErr(ex.Message)
            Exit Sub '不再继续
        Finally
            ' This runs on both paths, including the early exit. The shared connection is closed
            ' here, so it must also be closed when the method starts, because opening a connection
            ' that is already open throws.
            conn.Close()
            Mycmd.Dispose()
            If Tran IsNot Nothing Then Tran.Dispose() '释放事务
        End Try
        Module1.ShowMsg("冲票成功，单据编号为：" & F_Number)
        ' Both grids are rebound: the list now includes the negative receipt, and the detail grid
        ' returns to view mode with the newly reversed lines greyed.
        Bind()
        BindDetail()
    End Sub


    Private Sub DgvDetail_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgvDetail.CurrentCellDirtyStateChanged
        '单元格内容改变时触发该事件
        '实现了复选框被选中就提交，并触发CellValueChanged事件
        If DgvDetail.IsCurrentCellDirty Then
            ' Commits a tick box change right away so its value is in the cell when tlReverse2 or
            ' GetSum reads it; without this, the last box clicked could still be in edit and be
            ' read as unticked.
            DgvDetail.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub tlPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlPrint.Click
        ' Prints report 56 for the receipt whose FID is held in DgvDetail.Tag, with a preview.
        BzPrint.MsPrint(56, DgvDetail.Tag, "显示打印预览")
    End Sub

End Class
