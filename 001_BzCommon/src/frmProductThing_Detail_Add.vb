''' <summary>
''' Windows form that adds or edits one detail row belonging to a parent record whose key is ID. On
''' load it fills the type combo and, when DetailID is nonzero, copies the existing row into the
''' controls. Submit sends every field to the Product_Thing_Detail_set procedure, passing DetailID
''' only in edit mode. On success it reports and closes; on failure it shows the error and stays
''' open. Pressing Enter moves focus from TaxTotal to TaxNumber to PayMode to Note.
''' </summary>
Public Class frmProductThing_Detail_Add
    Public ID As Long
    ''' <summary>
    ''' Zero means add mode; the caller sets a nonzero value before the form loads to edit that row.
    ''' </summary>
    Public DetailID As Long = 0
    Private Sub frmProductThing_Detail_Add_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ExecutDate.Value = Now.Date
        ' The combo must be bound before Bind runs, so that setting SelectedValue finds a matching
        ' item.
        BindCombox()
        If DetailID <> 0 Then
            Bind()
        End If
    End Sub

    Sub Bind()
        Dim sqltext = "SELECT  pd.*
                 FROM  dbo.Product_Thing_Detail pd
             where pd.DetailID=@DetailID"

        Dim params As New List(Of SqlClient.SqlParameter)
        params.Add(BzSQL.GetSqlParameter("DetailID", SqlDbType.Int, DetailID))

        ' Takes the first row directly, so a DetailID with no matching row raises an error here.
        Dim Dr As DataRow = BzSQL.GetDataTableBySQL(sqltext, params).Rows(0)
        ExecutType.SelectedValue = CInt(Dr("ExecutType"))
        ExecutDate.Value = Dr("ExecutDate")
        TaxTotal.Value = Dr("TaxTotal")
        TaxNumber.Text = Dr("TaxNumber")
        PayMode.Text = Dr("PayMode")
        Note.Text = Dr("Note")
    End Sub

    Sub BindCombox()
        Dim sqltext = "Select OpValue,OpName from Option_Text where OpTypeID in (1,6)"
        ExecutType.DataSource = BzSQL.GetDataTable(sqltext)
        ExecutType.DisplayMember = "OpName"
        ExecutType.ValueMember = "OpValue"
    End Sub


    Sub Insert()
        Dim cmd As New SqlClient.SqlCommand
        Try
            ' conn is opened here and closed in Finally, so it must be closed when this method
            ' starts.
            conn.Open()
            cmd.Connection = conn
            With cmd
                .CommandType = CommandType.StoredProcedure
                .CommandText = "Product_Thing_Detail_set"
                .Parameters.Clear()
                ' For a new row @DetailID is left out entirely rather than sent as zero.
                If DetailID <> 0 Then
                    .Parameters.Add("@DetailID", SqlDbType.Int).Value = DetailID
                End If


                .Parameters.Add("@FID", SqlDbType.Int).Value = ID
                .Parameters.Add("@ExecutType", SqlDbType.TinyInt).Value = ExecutType.SelectedValue
                .Parameters.Add("@ExecutDate", SqlDbType.DateTime).Value = ExecutDate.Value
                .Parameters.Add("@TaxTotal", SqlDbType.Money).Value = TaxTotal.Value
                .Parameters.Add("@TaxNumber", SqlDbType.NVarChar, 225).Value = TaxNumber.Text
                .Parameters.Add("@PayMode", SqlDbType.NVarChar, 50).Value = PayMode.Text
                .Parameters.Add("@CreatorID", SqlDbType.Int).Value = UserID
                .Parameters.Add("@UpdateID", SqlDbType.Int).Value = UserID
                .Parameters.Add("@Note", SqlDbType.NVarChar, 4000).Value = Note.Text
                .ExecuteNonQuery()
            End With
        Catch ex As Exception
            ShowErr(ex.Message)
            ' Leaving here skips the success message and Close, so the user's input stays for
            ' another try; Finally still closes the connection.
            Exit Sub
        Finally
            conn.Close()
            cmd.Dispose()
        End Try
        ShowMsg("保存成功！")
        Me.Close()
    End Sub
    Private Sub Submit_Click(sender As System.Object, e As System.EventArgs) Handles Submit.Click
        Insert()
    End Sub
    Private Sub TaxTotal_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles TaxTotal.KeyDown
        If e.KeyCode = Keys.Enter Then
            TaxNumber.Select()
            TaxNumber.Focus()
        End If
    End Sub

    Private Sub TaxNumber_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles TaxNumber.KeyDown
        If e.KeyCode = Keys.Enter Then
            PayMode.Select()
            PayMode.Focus()
        End If
    End Sub

    Private Sub PayMode_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles PayMode.KeyDown
        If e.KeyCode = Keys.Enter Then
            Note.Select()
            Note.Focus()
        End If
    End Sub
End Class
