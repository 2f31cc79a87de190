' Lets the user list clients with their settlement type for the form's StoreID, tick rows and save
' those types to ClientPriceTypes. Search runs Bind, which fills the grid from a query filtered by
' the client box text. Ticking, bulk ticking and bulk setting only change grid cells. Submit then
' writes every ticked row over the shared conn, inserting or updating one row per client and
' store.
Imports System.Data.SqlClient
Public Class frmSaleInformation

    Private Sub frmSaleInformation_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Bind()
        Dim sql As String = "Select c.ClientCode,c.ClientName,IsNull(cp.SettlementType,0 ) as SettlementType,0 as flg,c.clientID from Clients c 
        left join ClientPriceTypes cp on c.ClientID=cp.ClientID and cp.StoreID=@StoreID where c.ClientCode>0 " & BzSQL.ClientCode_Search(ClientName.Text.Trim, "c")
        Dim params As List(Of SqlParameter) = New List(Of SqlParameter)
        params.Add(BzSQL.GetSqlParameter("@ClientCode", SqlDbType.NVarChar, 50, ClientName.Text.Trim))
        params.Add(BzSQL.GetSqlParameter("@StoreID", SqlDbType.Int, StoreID))
        Dim dt As DataTable = BzSQL.GetDataTableBySQL(sql, params)
        With Dgv
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .DataSource = dt.DefaultView
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False
            Dim col As New DataGridViewTextBoxColumn
            ' Columns follow the result table. Any column not named below, such as clientID,
            ' becomes a hidden text column, so its value stays in the row for Insert to read.
            For i As Integer = 0 To dt.Columns.Count - 1
                Select Case dt.Columns(i).ColumnName
                    Case "ClientCode"
                        .Columns.Add(BzDgv.NewTextColumn("往来户编码", "ClientCode", 80, True, "", True, True, False))
                    Case "ClientName"
                        .Columns.Add(BzDgv.NewTextColumn("往来名称", "ClientName", 260, True, "", True, True, False))
                    Case "SettlementType"
                        ' The combo lists the options from BzWin.GetOptionData("0,11"), showing
                        ' OpName and storing OpValue in SettlementType.
                        Dim optionData As DataTable = BzWin.GetOptionData("0,11")
                        .Columns.Add(BzDgv.NewComboBoxColumn("方式", "SettlementType", 100, optionData, "OpName", "OpValue"))
                    Case "flg"
                        .Columns.Add(BzDgv.NewCheckColumn("确认", "flg", 40, False))
                    Case Else
                        col = New DataGridViewTextBoxColumn
                        col.DataPropertyName = dt.Columns(i).ColumnName
                        col.Name = dt.Columns(i).ColumnName
                        col.Visible = False
                        .Columns.Add(col)
                End Select
            Next
        End With
        BzDgv.SetDgvHeadCenter(Dgv)
    End Sub

    Private Sub ClientName_KeyDown(sender As Object, e As KeyEventArgs) Handles ClientName.KeyDown
        If e.KeyCode = Keys.Enter AndAlso ClientName.Text.Trim <> "" Then
            ' The popup is limited to suppliers. If nothing is picked, the box and its Tag are
            ' cleared to empty and 0; otherwise the chosen name and ClientID are kept and focus
            ' moves on.
            Dim dr As DataRow = BzPop.PopClients(ClientName.Text.Trim, BzPop.ClientTypes.Supplier, False)
            If dr Is Nothing Then
                ClientName.Text = ""
                ClientName.Tag = 0
                Exit Sub
            End If
            ClientName.Text = CStr(dr("ClientName"))
            ClientName.Tag = dr("ClientID")
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub ClientName_LostFocus(sender As Object, e As EventArgs) Handles ClientName.LostFocus
        If ClientName.Text.Trim = "" Then
            ClientName.Tag = 0
        End If
    End Sub

    Private Sub Search_Click(sender As Object, e As EventArgs) Handles Search.Click
        Bind()
    End Sub

    ''' <summary>
    ''' Commits checkbox and combo edits at once, so the bound row holds the new value before AllSet
    ''' or Insert reads it.
    ''' </summary>
    Private Sub Dgv_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles Dgv.CurrentCellDirtyStateChanged
        If Dgv.IsCurrentCellDirty Then
            Dgv.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    ''' <summary>
    ''' Writes 1 or 0 into flg on every row, the same values Insert and AllSet test for.
    ''' </summary>
    Private Sub AllCheck_CheckedChanged(sender As Object, e As EventArgs) Handles AllCheck.CheckedChanged
        If AllCheck.Checked Then
            For i As Integer = 0 To Dgv.Rows.Count - 1
                Dgv.Rows(i).Cells("flg").Value = 1
            Next
        Else
            For i As Integer = 0 To Dgv.Rows.Count - 1
                Dgv.Rows(i).Cells("flg").Value = 0
            Next
        End If
    End Sub

    Private Sub Submit_Click(sender As Object, e As EventArgs) Handles Submit.Click
        Insert()
    End Sub

    ''' <summary>
    ''' Insert shows any non-empty result and stops; an empty result lets the save go on.
    ''' </summary>
    Public Function SubmitValidate() As String
        Return ""
    End Function

    Public Sub Insert()
        Dim msg As String = SubmitValidate()
        If msg <> "" Then
            ShowMsg(msg)
            Exit Sub
        End If
        ' The command is reused for each ticked row, so parameters are cleared before each query.
        ' For example, ClientID 5 in store 2 with no existing row gets an insert; a second save of
        ' that row becomes an update.
        Dim cmd As New SqlCommand
        Try
            conn.Open()
            cmd.Connection = conn
            With cmd
                For i As Integer = 0 To Dgv.Rows.Count - 1
                    If Dgv.Rows(i).Cells("flg").Value = 1 Then
                        .CommandType = CommandType.Text
                        .CommandText = "Select Count(*) from ClientPriceTypes where ClientID=@ClientID and StoreID=@StoreID"
                        .Parameters.Clear()
                        .Parameters.Add("@ClientID", SqlDbType.Int).Value = Dgv.Rows(i).Cells("ClientID").Value
                        .Parameters.Add("@StoreID", SqlDbType.Int).Value = StoreID
                        If CInt(.ExecuteScalar()) = 0 Then
                            .CommandText = "Insert into ClientPriceTypes (ClientID,StoreID,SettlementType)Values (@ClientID,@StoreID,@SettlementType)"
                        Else
                            .CommandText = "Update ClientPriceTypes set SettlementType=@SettlementType where ClientID=@ClientID and StoreID=@StoreID"
                        End If
                        .Parameters.Clear()
                        .Parameters.Add("@ClientID", SqlDbType.Int).Value = Dgv.Rows(i).Cells("ClientID").Value
                        .Parameters.Add("@StoreID", SqlDbType.Int).Value = StoreID
                        .Parameters.Add("@SettlementType", SqlDbType.Int).Value = Dgv.Rows(i).Cells("SettlementType").Value
                        .ExecuteNonQuery()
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

    ''' <summary>
    ''' Takes the type of the first ticked row whose type is not 0; with ticked rows holding 0 and
    ''' then 3, the template is 3. It then copies that type to every row, ticked or not. If no
    ''' ticked row has a type, the user is asked to set one first.
    ''' </summary>
    Private Sub AllSet_Click(sender As Object, e As EventArgs) Handles AllSet.Click
        Dim settlementType As Integer = 0
        For i As Integer = 0 To Dgv.Rows.Count - 1
            If Dgv.Rows(i).Cells("flg").Value = 1 AndAlso CNull2(Dgv.Rows(i).Cells("SettlementType").Value, 0) <> 0 Then
                settlementType = CInt(Dgv.Rows(i).Cells("SettlementType").Value)
                Exit For
            End If
        Next
        If settlementType = 0 Then
            ShowMsg("请先设置一个模板！")
            Exit Sub
        End If
        For i As Integer = 0 To Dgv.Rows.Count - 1
            Dgv.Rows(i).Cells("SettlementType").Value = settlementType
        Next
    End Sub

    Private Sub Dgv_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles Dgv.CellEndEdit
        ' Editing any other cell marks its row for saving; the confirm box itself keeps what the user set.
        If Dgv.Columns(e.ColumnIndex).Name <> "flg" Then Dgv.CurrentRow.Cells("flg").Value = 1
    End Sub

End Class
