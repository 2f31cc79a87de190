''' <summary>
''' Client picker opened by BzPop.PopClients when several clients match. The caller fills dt and
''' ShowStop, shows the form, then reads Ret; Ret stays Nothing on cancel or for a refused client.
''' </summary>
Public Class PopClients
    Public dt As DataTable
    Public ShowStop As Boolean = False
    Public Ret As DataRow = Nothing

    Private Sub frmPopClients_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call Bind()
    End Sub

    Sub Bind()
        With Dgv
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = True
            .ReadOnly = True
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .DataSource = dt.DefaultView
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False
            Dim col As DataGridViewTextBoxColumn
            For i As Integer = 0 To dt.Columns.Count - 1
                Select Case dt.Columns(i).ColumnName
                    Case "ClientCode"
                        .Columns.Add(BzDgv.NewTextColumn("往来户编码", "ClientCode", 80, True, "", True, True, False))
                    Case "ClientName"
                        .Columns.Add(BzDgv.NewTextColumn("往来户名称", "ClientName", 260, True, "", True, True, False))
                    Case "Area"
                        .Columns.Add(BzDgv.NewTextColumn("区域", "Area", 100, True, "", True, True, False))
                    Case Else
                        col = New DataGridViewTextBoxColumn()
                        col.DataPropertyName = dt.Columns(i).ColumnName
                        col.Name = dt.Columns(i).ColumnName
                        col.Visible = False
                        .Columns.Add(col)
                End Select
            Next
        End With
        BzDgv.SetDgvHeadCenter(Dgv)

        If dt.Rows.Count > 0 Then
            Dgv.CurrentCell = Dgv.Rows(0).Cells("ClientCode") ' the first row is current, so the arrow keys move from it
        End If
        Dgv.Focus()
    End Sub

    Public Sub ReturnVal()
        If dt.Rows.Count <> 0 Then
            Ret = CType(Dgv.CurrentRow.DataBoundItem, DataRowView).Row
            ' A stopped client (Status 0) is refused while ShowStop is set, and the form stays open.
            If ShowStop AndAlso Ret("Status") = 0 Then
                ShowMsg("客户已停售。")
                Ret = Nothing
                Exit Sub
            End If
        End If
        Me.Close()
    End Sub
    Public Sub RetCancel()
        Me.Close()
    End Sub
    Private Sub btnSubmit_Click(sender As Object, e As EventArgs) Handles btnSubmit.Click
        ReturnVal()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        RetCancel()
    End Sub

    Private Sub frmPopClients_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Enter Then
            ReturnVal()
        ElseIf e.KeyCode = Keys.Escape Then
            RetCancel()
        End If
    End Sub

    Private Sub Dgv_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles Dgv.CellDoubleClick
        ReturnVal()
    End Sub
End Class
