''' <summary>
''' A single-row picker form. The caller sets dt, and optionally the size and title, before showing
''' the form, because the Load handler applies those values and binds the grid from dt. The user
''' confirms a row with the submit button, Enter or a double-click, and the chosen DataRow is left
''' in Ret for the caller to read after the form closes. Cancel or Escape closes the form without
''' touching Ret, so Ret stays Nothing unless a confirmation set it.
''' </summary>
Public Class popType
    Public dt As DataTable
    Public Ret As DataRow = Nothing

    Public frmWidth As Integer = 600
    Public frmHeight As Integer = 500
    Public frmText As String = ""

    Private Sub popType_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Width = frmWidth
        Me.Height = frmHeight
        If frmText <> "" Then
            Me.Text = frmText
        End If
        Call Bind()
    End Sub

    ''' <summary>
    ''' The grid's columns are rebuilt from dt on every call. Only the recognised column names get
    ''' visible, labelled columns. Every other column is added hidden, so its value is still bound
    ''' and reachable through the returned row.
    ''' </summary>
    Sub Bind()
        With Dgv
            .Columns.Clear()

            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect

            ' Binding to DefaultView makes each grid row's DataBoundItem a DataRowView, and
            ' ReturnVal depends on that when it casts.
            .DataSource = dt.DefaultView
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False

            Dim col As DataGridViewTextBoxColumn
            For i As Integer = 0 To dt.Columns.Count - 1
                Select Case dt.Columns(i).ColumnName
                    Case "TaskCode"
                        .Columns.Add(BzDgv.NewTextColumn("任务编号", "TaskCode", 80, True, "", True, True, False))
                    Case "TaskName"
                        .Columns.Add(BzDgv.NewTextColumn("任务名称", "TaskName", 300, True, "", True, True, False))
                    Case "TaskTypeName"
                        .Columns.Add(BzDgv.NewTextColumn("任务类别", "TaskTypeName", 120, True, "", True, True, False))
                    Case "UserName"
                        .Columns.Add(BzDgv.NewTextColumn("人员名称", "UserName", 220, True, "", True, True, False))
                    Case "LoginID"
                        .Columns.Add(BzDgv.NewTextColumn("登陆名", "LoginID", 80, True, "", True, True, False))
                    Case "StoreName"
                        .Columns.Add(BzDgv.NewTextColumn("组别", "StoreName", 80, True, "", True, True, False))
                    Case Else
                        col = New DataGridViewTextBoxColumn()
                        col.DataPropertyName = dt.Columns(i).ColumnName
                        col.Name = dt.Columns(i).ColumnName
                        col.Visible = False
                        .Columns.Add(col)
                End Select
            Next
        End With

        ' The first row is preselected and the grid gets focus, so pressing Enter at once confirms
        ' that row.
        If dt.Rows.Count > 0 Then
            Dgv.Rows(0).Selected = True
        End If
        Dgv.Focus()
    End Sub

    ''' <summary>
    ''' Ret is read from the grid's current row rather than by index into dt. This means it follows
    ''' any reordering done in the grid. With an empty table nothing is assigned, and the form still
    ''' closes.
    ''' </summary>
    Public Sub ReturnVal()

        If dt.Rows.Count <> 0 Then
            Ret = CType(Me.Dgv.CurrentRow.DataBoundItem, DataRowView).Row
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

    ''' <summary>
    ''' Enter behaves like the submit button and Escape like cancel.
    ''' </summary>
    Private Sub popType_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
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
