Imports System.Windows.Forms

Public Class frmProductThingLocal
    Dim dt As DataTable

    Private Sub frmProductThingLocal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Bind()
    End Sub

    Private Sub BTSearch_Click(sender As Object, e As EventArgs) Handles BTSearch.Click
        Bind()
    End Sub

    ''' <summary>
    ''' Bind runs on load, on search and after every edit. It queries the local database and adds
    ''' product and user details from the main database, then rebuilds the grid from scratch. It
    ''' leaves the result in dt.
    ''' </summary>
    Private Sub Bind()
        Dim sqlPara As String = " Product_Thing_Get "
        ' Single quotes in the name are doubled so the text stays inside its quoted SQL literal.
        sqlPara = sqlPara & " @ExecutorName='" & Me.ExecutorName.Text.Trim.Replace("'", "''") & "',"

        If IsOver.Checked Then
            sqlPara = sqlPara & " @IsOver=1,"
        Else
            sqlPara = sqlPara & " @IsOver=0,"
        End If

        If Status.Checked Then
            ' The Status box chooses between 99 and 0. The menu item below writes the same 99 when
            ' it marks a row.
            sqlPara = sqlPara & " @Status=99"
        Else
            sqlPara = sqlPara & " @Status=0"
        End If

        Dim ds As DataSet = BzLocal.GetDataSet(sqlPara, "ds")
        dt = ds.Tables(0)
        ' These five columns start empty. They are filled further down from main-database lookups
        ' keyed by PID and LastExecutID.
        dt.Columns.Add("PCode")
        dt.Columns.Add("PName")
        dt.Columns.Add("Model")
        dt.Columns.Add("FromPlace")
        dt.Columns.Add("LastExecutName")
        ' The local rows hold product ids only, so the product box is matched in the main database
        ' (code, name or initials, as the main list matches it) and the list keeps those products.
        If Me.PName.Text.Trim <> "" Then
            Dim Found = BzSQL.GetDataTableByProcedure("Product_Get2", {New SqlClient.SqlParameter("@PCode", Me.PName.Text.Trim), New SqlClient.SqlParameter("@FromPlace", "")})
            ' The list starts with "0" so the IN clause is never empty. No matches gives "PID IN
            ' (0)", and matches on PIDs 5 and 9 give "PID IN (0,5,9)".
            Dim FoundPIDs As String = "0"
            For Each r As DataRow In Found.Rows
                FoundPIDs = FoundPIDs & "," & r("PID")
            Next
            dt.DefaultView.RowFilter = "PID IN (" & FoundPIDs & ")"
        End If

        '取出商品信息
        If dt.Rows.Count Then
            Dim PIDs As String = ""
            Dim ClientIDs As String = ""
            Dim UserIDs As String = ""
            Dim LastExecutIDs As String = ""

            Dim i As Integer = 0
            ' ds.Tables(0) is the same table as dt, so these lists are built from every returned
            ' row.
            For i = 0 To ds.Tables(0).Rows.Count - 1
                PIDs = PIDs & ds.Tables(0).Rows(i)("PID") & ","
                ClientIDs = ClientIDs & ds.Tables(0).Rows(i)("ClientID") & ","
                UserIDs = UserIDs & ds.Tables(0).Rows(i)("CreatorID") & ","
                If Not IsDBNull(ds.Tables(0).Rows(i)("LastExecutID")) Then
                    LastExecutIDs = LastExecutIDs & ds.Tables(0).Rows(i)("LastExecutID") & ","
                End If
            Next
            ' This strips the trailing comma, so PIDs 3 and 7 give "3,7," and then "3,7". The ID
            ' lists cannot be empty here, because at least one row exists.
            PIDs = PIDs.Substring(0, PIDs.Length - 1)
            ClientIDs = ClientIDs.Substring(0, ClientIDs.Length - 1)
            UserIDs = UserIDs.Substring(0, UserIDs.Length - 1)
            ' LastExecutIDs stays empty when every LastExecutID is null, so its trailing comma is
            ' trimmed only when something was appended.
            If LastExecutIDs.Length Then LastExecutIDs = LastExecutIDs.Substring(0, LastExecutIDs.Length - 1)

            sqlPara = "ServiceSouce_Get "
            sqlPara = sqlPara & " @PIDs='" & PIDs & "',"
            sqlPara = sqlPara & " @ClientIDs='" & ClientIDs & "',"
            sqlPara = sqlPara & " @UserIDs='" & UserIDs & "',"
            sqlPara = sqlPara & " @LastExecutIDs='" & LastExecutIDs & "'"

            ' Table 0 of this result holds product details keyed by PID. Table 3 holds user names
            ' keyed by UserID, which are used for the last-executor column.
            Dim SubDs As DataSet = BzSQL.GetDataSet(sqlPara, "ds")

            '绑定数据
            Dim dv As DataView = SubDs.Tables(0).DefaultView
            For i = 0 To dt.Rows.Count - 1
                ' The view is re-filtered once for each local row, and the first matching product
                ' supplies the four product fields.
                dv.RowFilter = "PID=" & dt.Rows(i)("PID")
                ' A product missing from the lookup leaves its columns empty.
                If dv.Count <> 0 Then
                    dt.Rows(i)("PCode") = dv(0)("PCode")
                    dt.Rows(i)("PName") = dv(0)("PName")
                    dt.Rows(i)("Model") = dv(0)("Model")
                    dt.Rows(i)("FromPlace") = dv(0)("FromPlace")
                End If
            Next
            If LastExecutIDs.Length Then
                ' The filter on the table-0 view is cleared before dv is switched to the user
                ' table.
                dv.RowFilter = ""
                dv = SubDs.Tables(3).DefaultView
                For i = 0 To dt.Rows.Count - 1
                    If Not IsDBNull(dt.Rows(i)("LastExecutID")) Then
                        dv.RowFilter = "UserID=" & dt.Rows(i)("LastExecutID")
                        ' An executor ID with no match in the user table leaves LastExecutName
                        ' empty.
                        If dv.Count <> 0 Then dt.Rows(i)("LastExecutName") = dv(0)("UserName")
                    End If
                Next
            End If
        End If

        'DgvConfig
        With Dgv
            ' Columns are cleared because Bind repeats. With AutoGenerateColumns off, only the
            ' columns added below appear.
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .DataSource = dt.DefaultView
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.[False]

            ' col is reused by the Case Else branch for each unlisted column.
            Dim col = New DataGridViewTextBoxColumn
            '编号
            .Columns.Add(BzDgv.NewTextColumn("商品编码", "PCode", 70, True, "", True, True, False))
            '商品名称
            .Columns.Add(BzDgv.NewTextColumn("商品名称", "PName", 220, True, "", True, True, False))
            '规格
            .Columns.Add(BzDgv.NewTextColumn("规格", "Model", 60, True, "", True, True, False))
            '厂商
            .Columns.Add(BzDgv.NewTextColumn("生产厂商", "FromPlace", 120, True, "", True, True, False))


            ' Known columns get visible, formatted columns in the order the local procedure
            ' returns them. Every other column, such as ID, is added hidden, so the click handlers
            ' can still read it through Cells("ID").
            For i As Integer = 0 To dt.Columns.Count - 1
                Select Case dt.Columns(i).ColumnName
                    Case "Things"
                        .Columns.Add(BzDgv.NewTextColumn("商品记事", "Things", 360, True, "", True, True, False))
                    Case "ExpiryDate"
                        .Columns.Add(BzDgv.NewTextColumn("有效期", "ExpiryDate", 80, True, "yyyy-MM-dd", True, True, False))
                    Case "IsWarn"
                        .Columns.Add(BzDgv.NewCheckColumn("提醒", "IsWarn", 40, True))
                    Case "WarnCycle"
                        ' Options for the cycle drop-down come from the second table of the local
                        ' result, shown by OpName and stored as OpValue.
                        .Columns.Add(BzDgv.NewComboBoxColumn("提醒周期", "WarnCycle", 100, ds.Tables(1), "OpName", "OpValue"))
                    Case "IsOver"
                        .Columns.Add(BzDgv.NewCheckColumn("完成", "IsOver", 40, True))
                    Case "ExecutorName"
                        .Columns.Add(BzDgv.NewTextColumn("负责人", "ExecutorName", 80, True, "", True, True, False))
                    Case "LastExecutDate"
                        .Columns.Add(BzDgv.NewTextColumn("执行时间", "LastExecutDate", 80, True, "yyyy-MM-dd", True, True, False))
                        ' The executor name looked up above is placed directly after the execution
                        ' date column.
                        .Columns.Add(BzDgv.NewTextColumn("记录人", "LastExecutName", 80, True, "", True, True, False))
                    Case "LastTaxTotal"
                        .Columns.Add(BzDgv.NewTextColumn("金额", "LastTaxTotal", 80, True, "0.00##", True, True, False))
                    Case "NoteDate"
                        .Columns.Add(BzDgv.NewTextColumn("最后时间", "NoteDate", 80, True, "yyyy-MM-dd", True, True, False))
                    Case Else
                        col = New System.Windows.Forms.DataGridViewTextBoxColumn
                        col.DataPropertyName = dt.Columns(i).ColumnName
                        col.Name = dt.Columns(i).ColumnName
                        col.Visible = False
                        .Columns.Add(col)
                End Select
            Next

            ' Clicks on this button column are caught by Dgv_CellClick through its name "btn".
            .Columns.Add(BzDgv.NewButtonColumn("", "btn", 40, "修改"))
        End With

        BzDgv.SetDgvHeadCenter(Me.Dgv)

        ' This styles the amount column as a clickable link. It expects the local procedure to
        ' return a LastTaxTotal column.
        Dgv.Columns("LastTaxTotal").DefaultCellStyle.Font = New Font("宋体", 10, FontStyle.Underline)
        Dgv.Columns("LastTaxTotal").DefaultCellStyle.ForeColor = Color.Blue
        Dgv.Columns("LastTaxTotal").ToolTipText = "点击查看相关明细"
    End Sub

    Private Sub PName_LostFocus(sender As Object, e As EventArgs) Handles PName.LostFocus
        If Me.PName.Text.Trim = "" Then
            ' An empty product box resets its Tag to 0.
            Me.PName.Tag = 0
        End If
    End Sub

    Private Sub Dgv_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles Dgv.CellClick
        ' Header row and header column clicks carry index -1 and are ignored.
        If e.ColumnIndex = -1 Or e.RowIndex = -1 Then
            Exit Sub
        End If

        If Dgv.Columns(e.ColumnIndex).Name = "btn" Then
            Dim fm As frmThingInsertLocal = New frmThingInsertLocal
            ' The edit form receives the row's ID from the hidden ID column.
            fm.ID = Dgv.CurrentRow.Cells("ID").Value
            fm.StartPosition = FormStartPosition.CenterScreen
            fm.ShowDialog()
            fm.Dispose()
            ' The list is rebound after the dialog closes, so edits appear.
            Bind()
        End If
    End Sub

    Private Sub NewThing_Click(sender As Object, e As EventArgs) Handles NewThing.Click
        Dim fm As frmThingInsertLocal = New frmThingInsertLocal
        ' ID 0 is what this form passes when creating a new item, rather than an existing row's
        ' ID.
        fm.ID = 0
        fm.StartPosition = FormStartPosition.CenterScreen
        fm.ShowDialog()
        fm.Dispose()
        Bind()
    End Sub

    Private Sub 设置失效ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 设置失效ToolStripMenuItem.Click
        If Dgv.CurrentRow Is Nothing Then
            BzMsg.ShowMsg("未选择任何行！")
            Exit Sub
        End If


        ' This sets the selected row's Status to 99, stamps the current user and today's date, and
        ' rebinds only when the update reports success.
        If BzLocal.ExecSQL("Update Product_Thing set Status=99,UpdateID=" & UserID & ",UpdateDate='" & Now().Date & "' where ID=" & Dgv.CurrentRow.Cells("ID").Value) Then
            BzMsg.ShowMsg("删除成功！")
            Bind()
        End If
    End Sub

    Private Sub 添加信息ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 添加信息ToolStripMenuItem.Click
        If Dgv.CurrentRow Is Nothing Then
            BzMsg.ShowMsg("未选择任何行！")
            Exit Sub
        End If

        ' The detail form gets the selected row's ID. The list is not rebound afterwards.
        Dim fm As frmProductThing_Detail_AddLocal = New frmProductThing_Detail_AddLocal
        fm.ID = Dgv.CurrentRow.Cells("ID").Value
        fm.StartPosition = FormStartPosition.CenterScreen
        fm.ShowDialog()
        fm.Dispose()
    End Sub

    Private Sub Dgv_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles Dgv.CellMouseClick
        If e.RowIndex = -1 Or e.ColumnIndex = -1 Then Exit Sub
        ' Only the amount column, styled blue and underlined in Bind, opens the detail list for
        ' the clicked row.
        If Dgv.Columns(e.ColumnIndex).Name = "LastTaxTotal" Then
            Dim fm As frmProductThing_Detail_ListLocal = New frmProductThing_Detail_ListLocal
            fm.ID = Dgv.CurrentRow.Cells("ID").Value
            fm.StartPosition = FormStartPosition.CenterScreen
            fm.ShowDialog()
            fm.Dispose()
        End If
    End Sub
End Class
