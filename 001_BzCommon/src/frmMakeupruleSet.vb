' Lets a user look up makeup rules by client, product and maker, edit them in a grid and save the
' changed rows. Search calls Bind, which runs the stored procedure Makeup_Rule_Get and rebuilds
' the grid columns from the returned table. Finishing an edit ticks the row's "flg" check column,
' and Submit calls Insert, which sends each ticked row through MakeUp_Rule_Set on the shared
' connection "conn". Pressing Enter in the product or client box opens a picker that fills the
' box's Text and Tag.
Imports System
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient

Public Class frmMakeupruleSet

    ''' <summary>
    ''' Nothing loads when the form opens; the grid stays empty until Search runs Bind.
    ''' </summary>
    Private Sub frmMakeupruleSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Columns are cleared and AutoGenerateColumns is off, so the grid shows only the columns the
    ''' loop below adds, in the order the procedure returns them.
    ''' </summary>
    Private Sub Bind()
        Dim paramList As New List(Of SqlParameter)
        ' The filters send the trimmed text of each box, not the ID held in its Tag.
        paramList.Add(BzSQL.GetSqlParameter("@ClientCode", SqlDbType.NVarChar, 50, Me.ClientName.Text.Trim))
        paramList.Add(BzSQL.GetSqlParameter("@PCode", SqlDbType.NVarChar, 50, Me.PName.Text.Trim))
        paramList.Add(BzSQL.GetSqlParameter("@FromPlace", SqlDbType.NVarChar, 50, Me.FromPlace.Text.Trim))
        ' The check box becomes a TinyInt of 1 or 0; the stored procedure decides what it filters.
        If Me.CheckSelect.Checked Then
            paramList.Add(BzSQL.GetSqlParameter("@CheckSelect", SqlDbType.TinyInt, 1))
        Else
            paramList.Add(BzSQL.GetSqlParameter("@CheckSelect", SqlDbType.TinyInt, 0))
        End If
        Dim dt As DataTable = BzSQL.GetDataTableByProcedure("Makeup_Rule_Get", paramList)

        With Me.Dgv
            Dim i As Integer

            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect

            .DataSource = dt.DefaultView

            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False
            Dim dc As New System.Windows.Forms.DataGridViewTextBoxColumn
            For i = 0 To dt.Columns.Count - 1
                Select Case dt.Columns(i).ColumnName
                    Case "ClientCode"
                        .Columns.Add(BzDgv.NewTextColumn("往来户编码", "ClientCode", 80, True, "", True, True, False))
                    Case "ClientName"
                        .Columns.Add(BzDgv.NewTextColumn("往来名称", "ClientName", 260, True, "", True, True, False))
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
                    Case "RulePara"
                        .Columns.Add(BzDgv.NewTextColumn("补差参数", "RulePara", 80, False, "0.####", True, True, False))
                    Case "RuleType"
                        Dim op_table As DataTable
                        op_table = BzWin.GetOptionData("0,12") '获取补差规则类型的可选项
                        ' The combo column shows each option's OpName and stores its OpValue in
                        ' the RuleType cell.
                        .Columns.Add(BzDgv.NewComboBoxColumn("方式", "RuleType", 100, op_table, "OpName", "OpValue"))
                    Case "flg"
                        .Columns.Add(BzDgv.NewCheckColumn("确认", "flg", 40, False))
                    Case Else
                        ' Any result column not named above gets its own hidden text column bound
                        ' by name, which keeps values such as FID, ClientID and PID in the row for
                        ' Insert to read.
                        dc = New System.Windows.Forms.DataGridViewTextBoxColumn
                        dc.DataPropertyName = dt.Columns(i).ColumnName
                        dc.Name = dt.Columns(i).ColumnName
                        dc.Visible = False
                        .Columns.Add(dc)

                End Select
            Next

        End With
        ' Headers are centered only after every column has been added, because the loop rebuilds
        ' them.
        BzDgv.SetDgvHeadCenter(Dgv)

    End Sub
    Private Sub Search_Click(sender As Object, e As EventArgs) Handles Search.Click
        Bind()
    End Sub

    Private Sub Submit_Click(sender As Object, e As EventArgs) Handles Submit.Click
        Insert()
    End Sub

    Public Function SubmitValidate() As String
        Return "" '如果提交前需要校验，则加入校验代码,如果通过校验，返回空字符串
    End Function

    ''' <summary>
    ''' SubmitValidate returns an empty string, so the save always goes ahead. Each ticked row is a
    ''' separate call with no transaction, so rows sent before an error stay saved.
    ''' </summary>
    Public Sub Insert()
        Dim msg As String
        msg = SubmitValidate() '提交前校验
        If msg <> "" Then
            ShowMsg(msg)
            Exit Sub
        End If

        Dim cmd As New SqlClient.SqlCommand
        Dim i As Integer

        Try
            conn.Open()
            cmd.Connection = conn
            With cmd
                .CommandType = CommandType.StoredProcedure
                .CommandText = "MakeUp_Rule_Set"

                For i = 0 To Dgv.RowCount - 1
                    ' Only rows whose "flg" cell is 1 are sent, whether it was ticked by hand or
                    ' by Dgv_CellEndEdit.
                    If Me.Dgv.Rows(i).Cells("flg").Value = 1 Then

                        ' The same command object is reused for every row, so the old parameters
                        ' must be cleared before the next row's set is added.
                        .Parameters.Clear()
                        .Parameters.Add("@FID", SqlDbType.Int).Value = CNull2(Dgv.Rows(i).Cells("FID").Value, Nothing)
                        .Parameters.Add("@ClientID", SqlDbType.Int).Value = Dgv.Rows(i).Cells("ClientID").Value
                        .Parameters.Add("@PID", SqlDbType.Int).Value = Dgv.Rows(i).Cells("PID").Value
                        .Parameters.Add("@RuleType", SqlDbType.Int).Value = Dgv.Rows(i).Cells("RuleType").Value
                        .Parameters.Add("@RulePara", SqlDbType.Money).Value = Dgv.Rows(i).Cells("RulePara").Value
                        ' Only the date part of the current time is stored, and every row in one
                        ' save gets the same creator and a status of 0.
                        .Parameters.Add("@SystemDate", SqlDbType.DateTime).Value = Now.Date
                        .Parameters.Add("@CreatorID", SqlDbType.Int).Value = UserID
                        .Parameters.Add("@Status", SqlDbType.TinyInt).Value = 0

                        .ExecuteNonQuery()
                    End If
                Next
            End With
        Catch ex As Exception
            ' Exit Sub still runs the Finally block, so the connection is closed, but the success
            ' message is skipped.
            ShowErr(ex.Message)
            Exit Sub
        Finally
            ' "conn" is shared at form level; it is opened at the start of Insert and closed here
            ' whether or not the save succeeded.
            conn.Close()
            cmd.Dispose()
        End Try
        ShowMsg("保存成功！")
    End Sub

    Private Sub Dgv_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles Dgv.CellEndEdit
        ' A header click gives an index of -1, and that case is ignored.
        If e.ColumnIndex = -1 Or e.RowIndex = -1 Then Exit Sub
        With Dgv
            .CurrentRow.Cells("flg").Value = 1 '修改则自动勾选确认

        End With
    End Sub

    Private Sub Dgv_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Dgv.CurrentCellDirtyStateChanged
        '添加此事件后，comboBox才生效
        If Dgv.IsCurrentCellDirty = True Then
            ' Committing on every dirty change writes a combo choice or a check box click to the
            ' cell at once, before the cell loses focus.
            Dgv.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    ''' <summary>
    ''' A match sets Tag to the PID and Text to the product name. No match clears the text and sets
    ''' Tag to 0. A blank box opens no picker.
    ''' </summary>
    Private Sub PName_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PName.KeyDown
        If e.KeyCode = Keys.Enter Then
            If Me.PName.Text.Trim = "" Then Exit Sub
            Dim row As DataRow = BzPop.PopProducts(Me.PName.Text.Trim, -1, False, False, False, False)
            If row Is Nothing Then
                Me.PName.Tag = 0
                Me.PName.Text = ""
            Else
                Me.PName.Tag = row("PID")
                Me.PName.Text = row("PName")
                SendKeys.Send("{TAB}") 'To跳到下一个焦点控件
            End If
        End If
    End Sub

    Private Sub PName_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PName.LostFocus
        ' Tag is reset to 0 when the box is left blank, so an ID from an earlier choice does not
        ' stay behind.
        If Me.PName.Text.Trim = "" Then Me.PName.Tag = 0
    End Sub

    Private Sub ClientName_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ClientName.KeyDown
        If e.KeyCode = Keys.Enter Then
            If Me.ClientName.Text.Trim = "" Then Exit Sub
            ' The picker lists only clients of the Supplier type, and its result fills ClientName
            ' the same way PName_KeyDown fills the product box.
            Dim row As DataRow = BzPop.PopClients(Me.ClientName.Text.Trim, BzPop.ClientTypes.Supplier, False)
            If row Is Nothing Then
                Me.ClientName.Text = ""
                Me.ClientName.Tag = 0
            Else
                Me.ClientName.Text = row("ClientName")
                Me.ClientName.Tag = row("ClientID")
                SendKeys.Send("{TAB}") 'To跳到下一个焦点控件
            End If
        End If
    End Sub

    Private Sub ClientName_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClientName.LostFocus
        If Me.ClientName.Text.Trim = "" Then Me.ClientName.Tag = 0
    End Sub


End Class
