' A product picker dialog. The caller fills dt and the flags before showing the form. Load binds
' the grid to dt and then applies the optional non-zero stock filter. Enter or the submit button
' copies the chosen row from dt into Ret and closes the form. Escape or cancel closes it without
' touching Ret, and F2 toggles the stock filter. When bStop is set, rows whose Status is 0 are
' refused and the selection moves up one row instead.
Imports System.Windows.Forms

Public Class PopProducts
    ''' <summary>
    ''' Source table, which must be assigned before the form loads because Bind reads its columns
    ''' and rows. It needs a PID column for the hidden key column and for the lookup in ReturnVal.
    ''' </summary>
    Public dt As DataTable
    ''' <summary>
    ''' Result read by the caller after the form closes: the full source row from dt, or Nothing
    ''' when cancelled or refused.
    ''' </summary>
    Public Ret As DataRow = Nothing
    Public bPopPriceList As Boolean = False
    ''' <summary>
    ''' Starting state of the stock filter; F2 flips it while the form is open.
    ''' </summary>
    Public bShowNotZeroOnly As Boolean = False
    ''' <summary>
    ''' When True, rows whose Status is 0 cannot be confirmed.
    ''' </summary>
    Public bStop As Boolean = False

    ''' <summary>
    ''' Bind must run first, because the filter is set on the table that Bind assigns as the grid's
    ''' DataSource.
    ''' </summary>
    Private Sub frmPopProducts_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Bind()
        ShowNotZeroOnly()
    End Sub
    ''' <summary>
    ''' The filter is set on dt's DefaultView, so the grid hides rows without changing dt. If dt has
    ''' no Quantity column, the expression throws and the Catch clears the filter, so every row
    ''' shows.
    ''' </summary>
    Public Sub ShowNotZeroOnly()
        Try
            If bShowNotZeroOnly Then
                CType(Dgv.DataSource, DataTable).DefaultView.RowFilter = "Quantity<>0"
            Else
                CType(Dgv.DataSource, DataTable).DefaultView.RowFilter = ""
            End If
        Catch ex As Exception
            CType(Dgv.DataSource, DataTable).DefaultView.RowFilter = ""
        End Try
    End Sub
    Public Sub Bind()
        ' Clearing first keeps a repeated Bind from stacking duplicate columns.
        Dgv.Columns.Clear()
        Dgv.AllowUserToAddRows = False
        Dgv.AllowUserToDeleteRows = False
        Dgv.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Dgv.RowHeadersWidth = 20
        Dgv.ReadOnly = True
        Dgv.MultiSelect = False
        Dgv.AllowUserToOrderColumns = False

        ' Only the columns added below appear in the grid. Other columns of dt stay hidden but are
        ' still present in the row returned through Ret.
        Dgv.AutoGenerateColumns = False
        Dgv.DataSource = dt
        Dim Col As DataGridViewTextBoxColumn
        ' The key column is always added first and named "PID", so ReturnVal can read Cells("PID")
        ' whatever else dt holds.
        Col = New DataGridViewTextBoxColumn
        Col.DataPropertyName = "PID"
        Col.Name = "PID"
        Col.HeaderText = "PID"
        Col.Visible = False
        Dgv.Columns.Add(Col)

        ' Columns are matched by Caption, which equals the column name unless it was set
        ' separately. They appear in dt's column order, and captions not listed are skipped.
        For i As Integer = 0 To dt.Columns.Count - 1
            Select Case dt.Columns.Item(i).Caption
                Case "PCode"
                    Col = New DataGridViewTextBoxColumn
                    Col.DataPropertyName = "PCode"
                    Col.HeaderText = "商品编码"
                    Col.Width = 100
                    Col.SortMode = DataGridViewColumnSortMode.NotSortable
                    Dgv.Columns.Add(Col)
                Case "PName"
                    Col = New DataGridViewTextBoxColumn
                    Col.DataPropertyName = "PName"
                    Col.HeaderText = "通用名称(商品名)"
                    Col.Width = 160
                    Col.SortMode = DataGridViewColumnSortMode.NotSortable
                    Dgv.Columns.Add(Col)
                Case "Model"
                    Col = New DataGridViewTextBoxColumn
                    Col.DataPropertyName = "Model"
                    Col.HeaderText = "规格"
                    Col.Width = 60
                    Col.SortMode = DataGridViewColumnSortMode.NotSortable
                    Dgv.Columns.Add(Col)
                Case "FromPlace"
                    Col = New DataGridViewTextBoxColumn
                    Col.DataPropertyName = "FromPlace"
                    Col.HeaderText = "生产厂家"
                    Col.Width = 120
                    Col.SortMode = DataGridViewColumnSortMode.NotSortable
                    Dgv.Columns.Add(Col)
                Case "ShortFromPlace"
                    Col = New DataGridViewTextBoxColumn
                    Col.DataPropertyName = "ShortFromPlace"
                    Col.HeaderText = "产地"
                    Col.Width = 120
                    Col.SortMode = DataGridViewColumnSortMode.NotSortable
                    Dgv.Columns.Add(Col)
                Case "MidUnitRate"
                    Col = New DataGridViewTextBoxColumn
                    Col.DataPropertyName = "MidUnitRate"
                    Col.HeaderText = "中包装"
                    Col.Width = 50
                    ' With "0.##", 12.50 shows as 12.5 and 10 shows as 10.
                    Col.DefaultCellStyle.Format = "0.##"
                    Col.CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                    Col.SortMode = DataGridViewColumnSortMode.NotSortable
                    Dgv.Columns.Add(Col)
                Case "BaseUnit"
                    Col = New DataGridViewTextBoxColumn
                    Col.DataPropertyName = "BaseUnit"
                    Col.Name = "BaseUnit"
                    Col.HeaderText = "单位"
                    Col.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    Col.SortMode = DataGridViewColumnSortMode.NotSortable
                    Col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Dgv.Columns.Add(Col)
                Case "Batch"
                    Col = New DataGridViewTextBoxColumn
                    Col.DataPropertyName = "Batch"
                    ' This name is not read anywhere in the code shown; the column is bound
                    ' through DataPropertyName.
                    Col.Name = "Baatch"
                    Col.HeaderText = "批号"
                    Col.Width = 70
                    Col.CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                    Col.SortMode = DataGridViewColumnSortMode.NotSortable
                    Dgv.Columns.Add(Col)
                Case "ExpiryDate" '效期
                    Col = New DataGridViewTextBoxColumn
                    Col.DataPropertyName = "ExpiryDate"
                    Col.Name = "ExpiryDate"
                    Col.HeaderText = "效期"
                    Col.Width = 70
                    Col.SortMode = DataGridViewColumnSortMode.NotSortable
                    Dgv.Columns.Add(Col)
                Case "Quantity" '库存
                    Col = New DataGridViewTextBoxColumn
                    Col.DataPropertyName = "Quantity"
                    Col.Name = "Quantity"
                    Col.HeaderText = "库存"
                    ' With "0.####", 3.14159 shows as 3.1416 and 5 shows as 5.
                    Col.DefaultCellStyle.Format = "0.####"
                    Col.Width = 80
                    Col.CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                    Col.SortMode = DataGridViewColumnSortMode.NotSortable
                    Dgv.Columns.Add(Col)
                Case "LocalQty" '本店库存
                    Col = New DataGridViewTextBoxColumn
                    Col.DataPropertyName = "LocalQty"
                    Col.Name = "LocalQty"
                    Col.HeaderText = "本店库存"
                    Col.DefaultCellStyle.Format = "0.####"
                    Col.Width = 80
                    Col.CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                    Col.SortMode = DataGridViewColumnSortMode.NotSortable
                    Dgv.Columns.Add(Col)
                Case "OutQuan"
                    Col = New DataGridViewTextBoxColumn
                    Col.DataPropertyName = "OutQuan"
                    Col.Name = "OutQuan"
                    Col.HeaderText = "出库数量"
                    Col.DefaultCellStyle.Format = "0.####"
                    Col.Width = 80
                    Col.CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                    Col.SortMode = DataGridViewColumnSortMode.NotSortable
                    Dgv.Columns.Add(Col)
                Case "PsPrice"
                    Col = New DataGridViewTextBoxColumn
                    Col.DataPropertyName = "PsPrice"
                    Col.Name = "PsPrice"
                    Col.HeaderText = "价格"
                    Col.DefaultCellStyle.Format = "0.##"
                    Col.Width = 80
                    Col.CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                    Col.SortMode = DataGridViewColumnSortMode.NotSortable
                    Dgv.Columns.Add(Col)
            End Select
        Next
        Dgv.Columns(0).Visible = False
        BzDgv.SetDgvHeadCenter(Dgv)

        ' The check keeps an empty table from throwing on Rows(0).
        If dt.Rows.Count > 0 Then
            Dgv.Rows(0).Selected = True
        End If
        Dgv.Focus()
    End Sub
    Public Sub ReturnVal()
        ' With no current row (an empty table, or every row hidden by the non-zero filter) the
        ' form closes with Ret still Nothing.
        If Dgv.CurrentRow IsNot Nothing Then
            ' Builds an expression such as "PID=15" and takes the first matching row of dt. This
            ' returns the whole source row, not just the visible cells.
            Ret = dt.Select("PID=" & Dgv.CurrentRow.Cells("PID").Value)(0)
            ' Because And evaluates both sides, Status is read on every confirm even when bStop is
            ' False, so dt needs a Status column whenever a row is picked.
            If Ret("Status") = 0 And bStop Then
                BzMsg.ShowMsg("商品已停用。")
                Ret = Nothing
                ' On a refused row the form stays open. The UP key moves the selection to the row
                ' above, and on the first row nothing moves.
                If Dgv.CurrentRow.Index <> 0 Then
                    SendKeys.Send("{UP}")
                Else
                    Exit Sub
                End If
                Exit Sub
            End If
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Closes without touching Ret, so the caller sees Nothing unless a row was confirmed.
    ''' </summary>
    Public Sub RetCancel()
        Me.Close()
    End Sub

    Private Sub btnSubmit_Click(sender As Object, e As EventArgs) Handles btnSubmit.Click
        Me.ReturnVal()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.RetCancel()
    End Sub

    Private Sub frmPopProducts_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Errors from any key action are swallowed. For example, a failed Status lookup on Enter
        ' leaves the form open with no message.
        Try
            If e.KeyCode = Keys.Enter Then
                Me.ReturnVal()
            ElseIf e.KeyCode = Keys.Escape Then
                Me.RetCancel()
            ElseIf e.KeyCode = Keys.F2 Then
                ' The filter is toggled and reapplied at once, which can hide the row that is
                ' currently selected.
                bShowNotZeroOnly = Not bShowNotZeroOnly
                ShowNotZeroOnly()
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
