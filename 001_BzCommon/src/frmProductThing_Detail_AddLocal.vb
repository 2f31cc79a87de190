''' <summary>
''' A form that creates or edits one Product_Thing_Detail row in the local database. On load it sets
''' the date to today and fills the ExecutType combo from Option_Text. When DetailID is non-zero it
''' then copies that row into the controls. Submit passes every field to the
''' Product_Thing_Detail_set stored procedure, with ID as the parent key. Enter moves focus from the
''' tax total to the tax number, then the pay mode, then the note.
''' </summary>
Public Class frmProductThing_Detail_AddLocal
    Public ID As Int64
    ''' <summary>
    ''' Zero means a new detail. Any other value selects the row to load and is sent to the
    ''' procedure.
    ''' </summary>
    Public DetailID As Int64 = 0
    Private Sub frmProductThing_Detail_AddLocal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ExecutDate.Value = Now.Date
        ' The combo must be bound before Bind runs, so that SelectedValue can match an OpValue.
        BindCombox()
        If DetailID <> 0 Then
            Bind()
        End If
    End Sub
    Sub Bind()
        Dim sql As String = "SELECT  pd.*
                 FROM  dbo.Product_Thing_Detail pd
             where pd.DetailID=@DetailID"
        Dim ListP As New List(Of SqlClient.SqlParameter)
        ListP.Add(BzSQL.GetSqlParameter("DetailID", SqlDbType.Int, DetailID))
        ' Rows(0) needs the query to return a row. A DetailID with no matching row throws here.
        Dim dr As DataRow = BzLocal.GetDataTableBySQL(sql, ListP).Rows(0)
        ExecutType.SelectedValue = CInt(dr("ExecutType"))
        ExecutDate.Value = dr("ExecutDate")
        TaxTotal.Value = dr("TaxTotal")
        TaxNumber.Text = dr("TaxNumber")
        PayMode.Text = dr("PayMode")
        Note.Text = dr("Note")
    End Sub
    Sub BindCombox()
        ExecutType.DataSource = BzSQL.GetDataTable("Select OpValue,OpName from Option_Text where OpTypeID in (1,6)")
        ExecutType.DisplayMember = "OpName"
        ExecutType.ValueMember = "OpValue"
    End Sub
    Sub Insert()
        Dim cmm As New SqlClient.SqlCommand
        Dim conn As New SqlClient.SqlConnection(BzLocal.localconnstr)
        Try
            conn.Open()
            cmm.Connection = conn

            With cmm
                .CommandType = CommandType.StoredProcedure
                .CommandText = "Product_Thing_Detail_set"
                .Parameters.Clear()
                ' For a new detail no @DetailID is sent.
                If DetailID <> 0 Then
                    .Parameters.Add("@DetailID", SqlDbType.Int).Value = DetailID
                End If
                .Parameters.Add("@FID", SqlDbType.Int).Value = ID
                .Parameters.Add("@ExecutType", SqlDbType.TinyInt).Value = ExecutType.SelectedValue
                .Parameters.Add("@ExecutDate", SqlDbType.DateTime).Value = ExecutDate.Value
                .Parameters.Add("@TaxTotal", SqlDbType.Money).Value = TaxTotal.Value
                .Parameters.Add("@TaxNumber", SqlDbType.NVarChar, 225).Value = TaxNumber.Text
                .Parameters.Add("@PayMode", SqlDbType.NVarChar, 50).Value = PayMode.Text
                ' Both creator and updater are set to the current UserID on every save.
                .Parameters.Add("@CreatorID", SqlDbType.Int).Value = UserID
                .Parameters.Add("@UpdateID", SqlDbType.Int).Value = UserID
                .Parameters.Add("@Note", SqlDbType.NVarChar, 4000).Value = Note.Text
                .ExecuteNonQuery()
            End With
        Catch ex As Exception
            ShowErr(ex.Message)
            ' Exit Sub skips the success message and close, so the form stays open. Finally still
            ' closes the connection.
            Exit Sub
        Finally
            conn.Close()
            cmm.Dispose()
        End Try
        '-------------------
        ShowMsg("保存成功！")
        Me.Close()
    End Sub


    Private Sub Submit_Click(sender As Object, e As EventArgs) Handles Submit.Click
        Insert()
    End Sub

    Private Sub TaxTotal_KeyDown(sender As Object, e As KeyEventArgs) Handles TaxTotal.KeyDown
        If e.KeyCode = Keys.Enter Then
            TaxNumber.Select()
            TaxNumber.Focus()
        End If
    End Sub

    Private Sub TaxNumber_KeyDown(sender As Object, e As KeyEventArgs) Handles TaxNumber.KeyDown
        If e.KeyCode = Keys.Enter Then
            PayMode.Select()
            PayMode.Focus()
        End If
    End Sub

    Private Sub PayMode_KeyDown(sender As Object, e As KeyEventArgs) Handles PayMode.KeyDown
        If e.KeyCode = Keys.Enter Then
            Note.Select()
            Note.Focus()
        End If
    End Sub
End Class
