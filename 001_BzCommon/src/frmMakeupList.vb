' Lists purchase make-up documents for a date range, filtered by the supplier, product and
' form-number boxes. It shows the lines of a document when its row is double-clicked, and posts a
' reversing document for the lines the user ticks. Load and Search call Bind, which fills Dgv. A
' double-click stores the document's FID in DgvDetail.Tag and calls BindDetail; the reverse and
' print actions all read that Tag, so a document must be opened first. tlReverse reveals the tick
' column and the confirm button tlReverse2. tlReverse2 totals the ticked lines through GetSum,
' then writes a negated header, negated lines and reversal flags in one transaction before
' rebinding both grids.
Imports System.Data.SqlClient
Public Class frmMakeupList
    ''' <summary>
    ''' The new form is not shown here but handed with its caption to whoever subscribes. With no
    ''' subscriber, RaiseEvent does nothing and no form opens.
    ''' </summary>
    Public Event OpenNew As TransfDelegate
    Public Delegate Sub TransfDelegate(ByVal NewF As System.Windows.Forms.Form, ByVal FName As String)
    ''' <summary>
    ''' Set only by GetSum to the TaxTotal and NoTaxTotal sums of the ticked detail rows, and sent
    ''' negated as the reversal header's totals.
    ''' </summary>
    Public TotalTaxSum As Double
    Public NoTotalTaxSum As Double

    ''' <summary>
    ''' Both dates default to today, so the first Bind lists only today's documents; the confirm
    ''' button stays hidden until tlReverse is clicked.
    ''' </summary>
    Private Sub frmMakeupList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        StartDate.Value = Now.Date
        EndDate.Value = Now.Date
        Bind()
        tlReverse2.Visible = False
        tlPrint.Enabled = True
        tlReverse.Enabled = True
    End Sub

    Private Sub PName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PName.KeyDown
        If (e.KeyCode = Keys.Enter) Then
            If Not PName.Text.Trim = "" Then
                ' On Enter the typed text is looked up. A miss clears the box and resets Tag to 0;
                ' a hit stores PID in Tag and the full name in Text, then TAB moves focus on. Bind
                ' filters on the Text, not the Tag.
                Dim dr As DataRow = BzPop.PopProducts(PName.Text.Trim, -1, False, False, False, False)
                If dr Is Nothing Then
                    PName.Tag = 0
                    PName.Text = ""
                Else
                    PName.Tag = dr("PID")
                    PName.Text = dr("PName")
                    SendKeys.Send("{TAB}")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A blanked box must not keep the id from an earlier lookup, so Tag returns to 0.
    ''' </summary>
    Private Sub PName_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles PName.LostFocus
        If PName.Text.Trim = "" Then
            PName.Tag = 0
        End If
    End Sub

    Private Sub ClientName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ClientName.KeyDown
        If (e.KeyCode = Keys.Enter) Then
            If Not ClientName.Text.Trim = "" Then
                ' Same lookup pattern as the product box, limited to supplier clients; a hit
                ' stores ClientID in Tag and ClientName in Text.
                Dim dr As DataRow = BzPop.PopClients(ClientName.Text.Trim, BzPop.ClientTypes.Supplier, False)
                If dr Is Nothing Then
                    ClientName.Text = ""
                    ClientName.Tag = 0
                Else
                    ClientName.Text = dr("ClientName")
                    ClientName.Tag = dr("ClientID")
                    SendKeys.Send("{TAB}")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' A cleared supplier box drops its old ClientID the same way the product box does.
    ''' </summary>
    Private Sub ClientName_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClientName.LostFocus
        If ClientName.Text.Trim = "" Then
            ClientName.Tag = 0
        End If
    End Sub

    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click
        Bind()
    End Sub

    Private Sub AddNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNew.Click
        Dim NewF As New frmMakeupSet
        ' The caption travels with the form so the host can title the page it opens for it.
        RaiseEvent OpenNew(NewF, "采购补差-制单")

    End Sub

    ''' <summary>
    ''' Rebuilds the document list; the three filter boxes are passed as trimmed text, alongside the
    ''' dates and StoreID.
    ''' </summary>
    Public Sub Bind()
        Dim SqlParams As New List(Of SqlParameter)
        SqlParams.Add(BzSQL.GetSqlParameter("@StartDate", SqlDbType.DateTime, StartDate.Value))
        SqlParams.Add(BzSQL.GetSqlParameter("@EndDate", SqlDbType.DateTime, EndDate.Value))
        SqlParams.Add(BzSQL.GetSqlParameter("@StoreID", SqlDbType.Int, StoreID))
        SqlParams.Add(BzSQL.GetSqlParameter("@ClientCode", SqlDbType.NVarChar, 50, ClientName.Text.Trim))
        SqlParams.Add(BzSQL.GetSqlParameter("@PCode", SqlDbType.NVarChar, 50, PName.Text.Trim))
        SqlParams.Add(BzSQL.GetSqlParameter("@FormNumber", SqlDbType.NVarChar, 50, FormNumber.Text.Trim))

        Dim dt As DataTable = BzSQL.GetDataTableByProcedure("MakeUp_List_Get ", SqlParams)
        ' A total row is appended to the table itself, with ClientName set to the total caption
        ' and TaxSum summed over every fetched row. For example, rows of 100 and 250.5 give a
        ' total row of 350.5. Only those two fields are filled here.
        Dim dr As DataRow = dt.NewRow()
        dr("ClientName") = "合计"
        dr("TaxSum") = 0
        For i As Integer = 0 To dt.Rows.Count - 1
            dr("TaxSum") += dt.Rows(i)("TaxSum")
        Next
        dt.Rows.Add(dr)
        With Me.Dgv
            ' Columns are rebuilt on every call. Each known result column gets a caption, width
            ' and format. Every other result column, including FID, which the double-click reads,
            ' is added hidden so it can still be read by name.
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToOrderColumns = False
            .AllowUserToDeleteRows = True
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .DataSource = dt.DefaultView
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False

            Dim TextColumn As New DataGridViewTextBoxColumn
            For i As Integer = 0 To dt.Columns.Count - 1
                Select Case dt.Columns(i).ColumnName
                    Case "ClientCode"
                        .Columns.Add(BzDgv.NewTextColumn("供应商编码", "ClientCode", 80, True, "", True, True, False))
                    Case "ClientName"
                        .Columns.Add(BzDgv.NewTextColumn("供应商名称", "ClientName", 220, True, "", True, True, False))
                    Case "FormNumber"
                        .Columns.Add(BzDgv.NewTextColumn("单据编号", "FormNumber", 80, True, "", True, True, False))
                    Case "UserName"
                        .Columns.Add(BzDgv.NewTextColumn("制单人", "UserName", 80, True, "", True, True, False))
                    Case "SystemDate"
                        .Columns.Add(BzDgv.NewTextColumn("制单时间", "SystemDate", 80, True, "yyyy-MM-dd", True, True, False))
                    Case "PurDate"
                        .Columns.Add(BzDgv.NewTextColumn("购进日期", "PurDate", 80, True, "yyyy-MM-dd", True, True, False))
                    Case "PayTypeName"
                        .Columns.Add(BzDgv.NewTextColumn("收款方式", "PayTypeName", 100, True, "", True, True, False))
                    Case "TaxSum"
                        .Columns.Add(BzDgv.NewTextColumn("金额", "TaxSum", 80, True, "0.00##", True, True, False))
                    Case "RuleTypeName"
                        .Columns.Add(BzDgv.NewTextColumn("补差类型", "RuleTypeName", 100, True, "", True, True, False))
                    Case "Note"
                        .Columns.Add(BzDgv.NewTextColumn("备注", "Note", 200, True, "", True, True, False))
                    Case Else
                        TextColumn = New DataGridViewTextBoxColumn()
                        TextColumn.DataPropertyName = dt.Columns(i).ColumnName
                        TextColumn.Name = dt.Columns(i).ColumnName
                        TextColumn.Visible = False
                        .Columns.Add(TextColumn)
                End Select
            Next
        End With
        BzDgv.SetDgvHeadCenter(Dgv)
    End Sub

    ''' <summary>
    ''' Loads the lines of the document whose FID is in DgvDetail.Tag, so the Tag must be set first.
    ''' It also returns the toolbar to its non-reverse state, which hides tlReverse2 again.
    ''' </summary>
    Public Sub BindDetail()
        tlPrint.Enabled = True
        tlReverse.Enabled = True
        tlReverse2.Visible = False
        ' bReverse defaults to 0 when null. The constant Reverse column of 0 is not stored data;
        ' it backs the tick box used to choose lines to reverse.
        Dim Sql As String = "Select p.PCode,p.PName,p.Model,p.FromPlace,p.BaseUnit,p.UnitType,fd.Quantity,fd.TaxPrice,fd.TaxTotal,fd.SubNote,IsNull(fd.bReverse,0)as bReverse,0 Reverse,fd.DetailID,fd.NoTaxTotal,fd.NoTaxPrice,fd.PID from MakeUp_Detail fd 
            join Products  p on fd.PID =p.PID where fd.FID=@FID"
        Dim SqlParams As New List(Of SqlParameter)
        SqlParams.Add(BzSQL.GetSqlParameter("@FID", SqlDbType.Int, DgvDetail.Tag))

        Dim dt As DataTable = BzSQL.GetDataTableBySQL(Sql, SqlParams)

        With Me.DgvDetail
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToOrderColumns = False
            .AllowUserToDeleteRows = True
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .DataSource = dt.DefaultView
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False

            Dim TextColumn As New DataGridViewTextBoxColumn
            For i As Integer = 0 To dt.Columns.Count - 1
                Select Case dt.Columns(i).ColumnName
                    Case "PCode"
                        .Columns.Add(BzDgv.NewTextColumn("商品编码", "PCode", 80, True, "", True, True, False))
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
                        .Columns.Add(BzDgv.NewTextColumn("数量", "Quantity", 80, True, "0.####", True, True, False))
                    Case "TaxPrice"
                        .Columns.Add(BzDgv.NewTextColumn("补差价", "TaxPrice", 80, True, "0.####", True, True, False))
                    Case "TaxTotal"
                        .Columns.Add(BzDgv.NewTextColumn("金额", "TaxTotal", 80, False, "0.####", True, True, False))
                    Case "SubNote"
                        .Columns.Add(BzDgv.NewTextColumn("备注", "SubNote", 200, True, "", True, True, False))
                    Case "Reverse"
                        .Columns.Add(BzDgv.NewCheckColumn("冲票", "Reverse", 40, False))
                    Case Else
                        TextColumn = New DataGridViewTextBoxColumn()
                        TextColumn.DataPropertyName = dt.Columns(i).ColumnName
                        TextColumn.Name = dt.Columns(i).ColumnName
                        TextColumn.Visible = False
                        .Columns.Add(TextColumn)
                End Select
            Next
        End With
        BzDgv.SetDgvHeadCenter(DgvDetail)
        ' The tick column stays hidden until tlReverse is clicked.
        DgvDetail.Columns("Reverse").Visible = False
        ' Lines already reversed are shaded dark gray so they stand out from lines that can still
        ' be reversed.
        For i As Integer = 0 To DgvDetail.Rows.Count - 1
            If DgvDetail.Rows(i).Cells("bReverse").Value Then
                DgvDetail.Rows(i).DefaultCellStyle.BackColor = Color.DarkGray
            End If
        Next

    End Sub

    Private Sub Dgv_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Dgv.CellMouseDoubleClick
        ' Clicks on headers report a row or column index of -1 and are ignored.
        If Not ((e.RowIndex = -1) Or (e.ColumnIndex = -1)) Then
            ' The hidden FID column of the chosen row becomes the key that BindDetail, tlReverse2
            ' and tlPrint all read from the detail grid's Tag.
            DgvDetail.Tag = Dgv.CurrentRow.Cells("FID").Value
            BindDetail()
        End If
    End Sub

    Private Sub tlReverse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlReverse.Click
        ' Before a document is double-clicked the detail grid has no columns, so there is nothing to reverse.
        If Not DgvDetail.Columns.Contains("Reverse") Then Exit Sub
        tlReverse2.Visible = True
        DgvDetail.Columns("Reverse").Visible = True
        DgvDetail.Columns("Reverse").ReadOnly = False
    End Sub

    ''' <summary>
    ''' Adds up only the rows whose Reverse cell converts to 1. For example, ticked lines with
    ''' TaxTotal 30 and 12.5 give TotalTaxSum 42.5, which the reversal header then carries as -42.5.
    ''' </summary>
    Private Sub GetSum()
        TotalTaxSum = 0
        NoTotalTaxSum = 0
        For i As Integer = 0 To DgvDetail.Rows.Count - 1
            If CNull2(DgvDetail.Rows(i).Cells("Reverse").Value, 0) = 1 Then
                NoTotalTaxSum += DgvDetail.Rows(i).Cells("NoTaxTotal").Value
                TotalTaxSum += DgvDetail.Rows(i).Cells("TaxTotal").Value
            End If
        Next
    End Sub

    Private Sub tlReverse2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlReverse2.Click
        ' Remains 0, its default, unless at least one row is ticked.
        Dim anyTicked As Integer
        For i As Integer = 0 To DgvDetail.RowCount - 1
            If CNull2(DgvDetail.Rows(i).Cells("Reverse").Value, 0) = 1 Then
                anyTicked = 1
            End If
            ' Ticking a line that is already reversed aborts the whole action before anything is
            ' written.
            If CBool(DgvDetail.Rows(i).Cells("bReverse").Value) = True And CNull2(DgvDetail.Rows(i).Cells("Reverse").Value, 0) = 1 Then
                ShowMsg("不能对同一笔数据进行重复冲票！")
                Exit Sub
            End If
        Next
        If anyTicked = 0 Then
            BzMsg.ShowMsg("请选择要冲票的记录。")
            Exit Sub
        End If
        If ShowAsk("确定要冲票？") = False Then Exit Sub
        Call GetSum()
        Dim MainParams As New List(Of SqlParameter)
        MainParams.Add(BzSQL.GetSqlParameter("@FID", SqlDbType.Int, DgvDetail.Tag))
        ' The original header is read outside the transaction so that its StoreID, ClientID,
        ' RuleType and PurDate can be copied into the reversal.
        Dim TblMain As DataTable = BzSQL.GetDataTableBySQL("Select * from MakeUp_Form where FID=@FID", MainParams)
        Dim Cmd As New SqlCommand()
        Dim Tran As SqlTransaction = Nothing
        Dim NewFID As Integer
        Dim NewFormNumber As Long
        Try
            ' conn is shared rather than local; it is opened here and always closed in Finally.
            conn.Open()
            Tran = conn.BeginTransaction()

            Cmd.Connection = conn
            Cmd.Transaction = Tran
            Cmd.CommandType = CommandType.StoredProcedure
            Cmd.CommandText = "MakeUp_Form_Insert"
            ''补差冲票
            Cmd.Parameters.Add("@FormTypeID", SqlDbType.Int).Value = 110
            ' RelatedFID ties the reversal document back to the original one.
            Cmd.Parameters.Add("@RelatedFID", SqlDbType.Int).Value = DgvDetail.Tag
            Cmd.Parameters.Add("@StoreID", SqlDbType.Int).Value = TblMain.Rows(0)("StoreID")
            Cmd.Parameters.Add("@ClientID", SqlDbType.Int).Value = TblMain.Rows(0)("ClientID")
            Cmd.Parameters.Add("@SystemDate", SqlDbType.DateTime).Value = Format(Now.Date, "yyyy-MM-dd")
            Cmd.Parameters.Add("@SystemTime", SqlDbType.DateTime).Value = Now
            Cmd.Parameters.Add("@CreatorID", SqlDbType.Int).Value = UserID
            Cmd.Parameters.Add("@RuleType", SqlDbType.Int).Value = TblMain.Rows(0)("RuleType")
            Cmd.Parameters.Add("@PurDate", SqlDbType.DateTime).Value = Format(TblMain.Rows(0)("PurDate"), "yyyy-MM-dd")
            Cmd.Parameters.Add("@TaxSum", SqlDbType.Money).Value = 0 - TotalTaxSum
            Cmd.Parameters.Add("@NoTaxSum", SqlDbType.Money).Value = 0 - NoTotalTaxSum


            ' The output FID keys every detail insert below, and the output form number is shown
            ' to the user on success.
            Cmd.Parameters.Add("@FID", SqlDbType.Int).Direction = ParameterDirection.Output
            Cmd.Parameters.Add("@FormNumber", SqlDbType.BigInt).Direction = ParameterDirection.Output

            Cmd.ExecuteNonQuery()
            NewFID = Cmd.Parameters("@FID").Value
            NewFormNumber = Cmd.Parameters("@FormNumber").Value

            For i As Integer = 0 To DgvDetail.Rows.Count - 1
                If DgvDetail.Rows(i).Cells("Reverse").Value Then
                    Cmd.CommandType = CommandType.StoredProcedure
                    Cmd.CommandText = "MakeUp_Detail_Insert"
                    ' The same command is reused for another procedure, so the header parameters
                    ' must be cleared first or they would be sent again.
                    Cmd.Parameters.Clear()
                    Cmd.Parameters.Add("@DetailID", SqlDbType.Int).Direction = ParameterDirection.Output
                    Cmd.Parameters.Add("@FID", SqlDbType.Int).Value = NewFID
                    Cmd.Parameters.Add("@RelatedID", SqlDbType.Int).Value = DgvDetail.Rows(i).Cells("DetailID").Value
                    Cmd.Parameters.Add("@PID", SqlDbType.Int).Value = DgvDetail.Rows(i).Cells("PID").Value
                    ' Quantities and totals are negated while prices are kept. For example,
                    ' Quantity 5, TaxPrice 2 and TaxTotal 10 become -5, 2 and -10. The new line
                    ' carries bReverse 1 and points to the original line through RelatedID.
                    Cmd.Parameters.Add("@Quantity", SqlDbType.Money).Value = 0 - DgvDetail.Rows(i).Cells("Quantity").Value
                    Cmd.Parameters.Add("@Quantity2", SqlDbType.Money).Value = 0
                    Cmd.Parameters.Add("@NoTaxPrice", SqlDbType.Money).Value = DgvDetail.Rows(i).Cells("NoTaxPrice").Value
                    Cmd.Parameters.Add("@TaxPrice", SqlDbType.Money).Value = DgvDetail.Rows(i).Cells("TaxPrice").Value
                    Cmd.Parameters.Add("@NoTaxTotal", SqlDbType.Money).Value = 0 - DgvDetail.Rows(i).Cells("NoTaxTotal").Value
                    Cmd.Parameters.Add("@TaxTotal", SqlDbType.Money).Value = 0 - DgvDetail.Rows(i).Cells("TaxTotal").Value
                    Cmd.Parameters.Add("@bReverse", SqlDbType.TinyInt).Value = 1
                    '冲票状态
                    Cmd.ExecuteNonQuery()
                    ' Flagging the original line makes BindDetail shade it and makes a later
                    ' reversal of it fail the duplicate check.
                    Cmd.CommandType = CommandType.Text
                    Cmd.CommandText = "Update MakeUp_Detail Set bReverse=1 where DetailID=@DetailID "
                    Cmd.Parameters.Clear()
                    Cmd.Parameters.Add("@DetailID", SqlDbType.Int).Value = DgvDetail.Rows(i).Cells("DetailID").Value
                    Cmd.ExecuteNonQuery()
                End If
            Next
            ' Commit happens only after every insert and update succeeds. Any exception rolls
            ' everything back, shows the message and leaves before the success message and rebind.
            Tran.Commit()
        Catch ex As Exception
            If Tran IsNot Nothing Then Tran.Rollback()
            ShowErr(ex.Message)
            Exit Sub
        Finally
            conn.Close()
            Cmd.Dispose()
            If Tran IsNot Nothing Then Tran.Dispose()

        End Try
        ' Rebinding shows the new document in the list and reloads the detail, which redraws the
        ' shading and hides the tick column again.
        ShowMsg("冲票成功，单据编号为：" & NewFormNumber)
        Bind()
        BindDetail()
    End Sub

    Private Sub tlPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlPrint.Click
        ' Prints the document whose FID is held in DgvDetail.Tag.
        BzPrint.MsPrint(55, DgvDetail.Tag, "显示打印预览")
    End Sub

    Private Sub DgvDetail_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgvDetail.CurrentCellDirtyStateChanged
        ' A checkbox change stays pending until the cell is left, so it is committed at once.
        ' Otherwise the Reverse value read by tlReverse2 could still hold the old tick state.
        If DgvDetail.IsCurrentCellDirty Then
            DgvDetail.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub
End Class
