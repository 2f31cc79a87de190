''' <summary>
''' Lists the detail records that belong to one parent row, whose key the caller must set in ID
''' before the form loads. On load, Bind runs a query that joins the detail table to option text and
''' users and filters on that key, then builds the grid columns by hand from the result's column
''' names. Each row gets a trailing button column, and clicking it opens the add/detail form as a
''' modal dialog with the row's hidden DetailID and FID values.
''' </summary>
Public Class frmProductThing_Detail_List
    Public ID As Long
    Private Sub frmProductThing_Detail_List_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Bind()
    End Sub

    ''' <summary>
    ''' The first join keeps only details whose ExecutType matches an option value of option type 6,
    ''' and the second keeps only details whose creator exists in Users, so unmatched details are
    ''' left out of the grid rather than shown with blanks.
    ''' </summary>
    Private Sub Bind()
        Dim sql As String = "SELECT  ot.OpName AS ExecutType,pd.ExecutDate,pd.SystemDate,pd.TaxTotal,pd.TaxNumber,pd.PayMode,u.UserName,
                pd.Note,pd.DetailID,pd.FID
                 FROM  dbo.Product_Thing_Detail pd
                JOIN dbo.Option_Text ot ON pd.ExecutType = ot.OpValue
                                           AND ot.OpTypeID = 6
                JOIN dbo.Users u ON pd.CreatorID = u.UserID where pd.FID=@ID"
        Dim para As New List(Of SqlClient.SqlParameter)
        para.Add(BzSQL.GetSqlParameter("ID", SqlDbType.Int, ID))

        Dim tb As DataTable = BzSQL.GetDataTableBySQL(sql, para)
        With Dgv
            ' Clearing first lets Bind run again without duplicating columns, and auto-generation
            ' is off so only the columns added below appear.
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .DataSource = tb.DefaultView
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False
            Dim col As New DataGridViewTextBoxColumn
            ' Columns are added in the query's column order, so the SELECT list decides the
            ' on-screen order.
            For i = 0 To tb.Columns.Count - 1
                Select Case tb.Columns(i).ColumnName
                    Case "ExecutType"
                        .Columns.Add(BzDgv.NewTextColumn("操作类型", "ExecutType", 80, True, "", True, True, False))
                    Case "ExecutDate"
                        .Columns.Add(BzDgv.NewTextColumn("操作时间", "ExecutDate", 80, True, "", True, True, False))
                    Case "SystemDate"
                        .Columns.Add(BzDgv.NewTextColumn("记录时间", "SystemDate", 80, True, "yyyy-MM-dd", True, True, False))
                    Case "TaxTotal"
                        .Columns.Add(BzDgv.NewTextColumn("金额", "TaxTotal", 80, True, "0.00", True, True, False))
                    Case "TaxNumber"
                        .Columns.Add(BzDgv.NewTextColumn("发票号码", "TaxNumber", 80, True, "", True, True, False))
                    Case "PayMode"
                        .Columns.Add(BzDgv.NewTextColumn("付款方式", "PayMode", 80, True, "", True, True, False))
                    Case "UserName"
                        .Columns.Add(BzDgv.NewTextColumn("记录人", "UserName", 80, True, "", True, True, False))
                    Case "Note"
                        .Columns.Add(BzDgv.NewTextColumn("备注", "Note", 160, True, "", True, True, False))
                    ' Any column not listed, here DetailID and FID, is still bound but hidden so
                    ' the click handler can read it by name.
                    Case Else
                        col = New DataGridViewTextBoxColumn
                        col.DataPropertyName = tb.Columns(i).ColumnName
                        col.Name = tb.Columns(i).ColumnName
                        col.Visible = False
                        .Columns.Add(col)
                End Select

            Next
            ' Added after the loop, so the button is always the last column, and the click handler
            ' recognises it by the name btn.
            .Columns.Add(BzDgv.NewButtonColumn("", "btn", 40, "修改"))

        End With
        BzDgv.SetDgvHeadCenter(Dgv)
    End Sub

    Private Sub Dgv_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles Dgv.CellMouseClick
        ' Clicks on the row or column headers report index -1 and are ignored.
        If e.ColumnIndex = -1 Or e.RowIndex = -1 Then Exit Sub
        If Dgv.Columns(e.ColumnIndex).Name = "btn" Then
            Dim frm As New frmProductThing_Detail_Add
            frm.DetailID = Dgv.CurrentRow.Cells("DetailID").Value
            frm.ID = Dgv.CurrentRow.Cells("FID").Value
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.ShowDialog()
            ' ShowDialog blocks until the dialog closes, and a form shown modally is not disposed
            ' on close, so it is disposed here.
            frm.Dispose()
        End If
    End Sub
End Class
