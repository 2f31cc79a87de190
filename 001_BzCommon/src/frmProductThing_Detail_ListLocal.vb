''' <summary>
''' Shows the detail records whose FID equals the public ID, so ID must be set before the form
''' loads, because Load runs Bind once. Bind reads the rows through BzLocal and adds two empty name
''' columns. It fills them from the two result tables of a ServiceSouce_Get call made through BzSQL.
''' It then builds a read-only grid with an edit button on each row. Clicking that button opens
''' frmProductThing_Detail_AddLocal for the clicked record, using the hidden DetailID and FID
''' columns.
''' </summary>
Public Class frmProductThing_Detail_ListLocal
    Public ID As Long
    Private Sub frmProductThing_Detail_ListLocal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Bind()
    End Sub

    Private Sub Bind()
        Dim Sql As String = "SELECT  pd.ExecutType,pd.ExecutDate,pd.SystemDate,pd.TaxTotal,pd.TaxNumber,pd.PayMode, pd.CreatorID,
                pd.Note,pd.DetailID,pd.FID
                 FROM  dbo.Product_Thing_Detail pd
              where pd.FID=@ID"
        Dim ls As New List(Of SqlClient.SqlParameter)
        ls.Add(BzSQL.GetSqlParameter("ID", SqlDbType.Int, Me.ID))
        Dim dt = BzLocal.GetDataTableBySQL(Sql, ls)
        ' These columns start empty and are filled only from the lookup tables below.
        dt.Columns.Add("ExecutTypeName")
        dt.Columns.Add("UserName")
        Dim Types As String = ""
        Dim UserIDstr As String = ""
        ' This builds comma lists in row order and keeps duplicates. For example, types 1,3 and
        ' creators 7,7 become "1,3," and "7,7,".
        For i As Integer = 0 To dt.Rows.Count - 1
            Types &= dt.Rows(i).Item("ExecutType") & ","
            UserIDstr &= dt.Rows(i).Item("CreatorID") & ","
        Next

        ' With no rows, Substring(0, -1) would throw. An empty result therefore skips the lookup,
        ' and the grid shows no rows.
        If dt.Rows.Count <> 0 Then
            Types = Types.Substring(0, Types.Length - 1)

            UserIDstr = UserIDstr.Substring(0, UserIDstr.Length - 1)

            ' Doubling single quotes keeps each list inside its quoted procedure argument. Table 0
            ' is matched on UserID and table 1 on OpValue.
            Dim ds = BzSQL.GetDataSet("ServiceSouce_Get " & " @ExecutTypes='" & Types.Replace("'", "''") & "'," & " @UserIDs='" & UserIDstr.Replace("'", "''") & "'", "ds")
            Dim dv = ds.Tables(0).DefaultView
            For i As Integer = 0 To dt.Rows.Count - 1
                ' Each row replaces the filter, and the first matching lookup row supplies the
                ' name; a creator missing from the lookup leaves the name empty.
                dv.RowFilter = "UserID=" & dt.Rows(i).Item("CreatorID")
                If dv.Count <> 0 Then dt.Rows(i).Item("UserName") = dv.Item(0).Item("UserName")
            Next

            ' This reuses dv for the second table and matches each row's ExecutType against
            ' OpValue.
            dv = ds.Tables(1).DefaultView
            For i As Integer = 0 To dt.Rows.Count - 1
                dv.RowFilter = "OpValue=" & dt.Rows(i).Item("ExecutType")
                ' A type without option text leaves the type name empty.
                If dv.Count <> 0 Then dt.Rows(i).Item("ExecutTypeName") = dv.Item(0).Item("OpName")
            Next
        End If

        With Dgv

            ' Clearing the columns and turning off auto-generation means only the columns added
            ' below appear.
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .DataSource = dt.DefaultView

            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False

            Dim col = New DataGridViewTextBoxColumn
            ' The type name column always comes first. The loop then adds the known columns in
            ' data-column order and puts UserName straight after PayMode.
            .Columns.Add(BzDgv.NewTextColumn("操作类型", "ExecutTypeName", 80, True, "", True, True, False))
            For i As Integer = 0 To dt.Columns.Count - 1
                Select Case dt.Columns(i).ColumnName
                    Case "ExecutDate"
                        .Columns.Add(BzDgv.NewTextColumn("操作时间", "ExecutDate", 80, True, "", True, True, False))
                        Continue For
                    Case "SystemDate"
                        .Columns.Add(BzDgv.NewTextColumn("记录时间", "SystemDate", 80, True, "yyyy-MM-dd", True, True, False))
                        Continue For
                    Case "TaxTotal"
                        .Columns.Add(BzDgv.NewTextColumn("金额", "TaxTotal", 80, True, "0.00", True, True, False))
                        Continue For
                    Case "TaxNumber"
                        .Columns.Add(BzDgv.NewTextColumn("发票号码", "TaxNumber", 80, True, "", True, True, False))
                        Continue For
                    Case "PayMode"
                        .Columns.Add(BzDgv.NewTextColumn("付款方式", "PayMode", 80, True, "", True, True, False))
                        .Columns.Add(BzDgv.NewTextColumn("记录人", "UserName", 80, True, "", True, True, False))
                        Continue For
                    Case "Note"
                        .Columns.Add(BzDgv.NewTextColumn("备注", "Note", 160, True, "", True, True, False))
                        Continue For
                End Select
                ' Every other data column, including DetailID and FID, is added hidden under its
                ' own name. This lets the click handler read it with Cells(name).
                col = New DataGridViewTextBoxColumn
                col.DataPropertyName = dt.Columns(i).ColumnName
                col.Name = dt.Columns(i).ColumnName
                col.Visible = False
                .Columns.Add(col)
            Next


            ' The click handler finds this button column by the name "btn".
            .Columns.Add(BzDgv.NewButtonColumn("", "btn", 40, "修改"))
        End With
        BzDgv.SetDgvHeadCenter(Dgv)
    End Sub

    Private Sub Dgv_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Dgv.CellMouseClick
        ' An index of -1 means a header was clicked, so no record is involved.
        If Not (e.ColumnIndex = -1 Or e.RowIndex = -1) Then

            If Dgv.Columns(e.ColumnIndex).Name = "btn" Then
                Dim f = New frmProductThing_Detail_AddLocal With {
                    .DetailID = Dgv.CurrentRow.Cells("DetailID").Value,
                    .ID = Dgv.CurrentRow.Cells("FID").Value,
                    .StartPosition = FormStartPosition.CenterScreen
                }
                f.ShowDialog()
                ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
                ' here.
                f.Dispose()
            End If
        End If
    End Sub
End Class
