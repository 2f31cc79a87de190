''' <summary>
''' Edits one product note ("thing") kept in the local database and saves it back. When ID or PID is
''' set, loading runs BindThing, which reads the note by ID or by product and joins in product and
''' supplier details from a second lookup through BzSQL. Pressing Enter in the product and supplier
''' boxes opens pickers that fill the fields and store the chosen IDs in the boxes' Tag properties.
''' SubMit_Click checks the text and product Tag, then writes every field through Product_Thing_set
''' in one transaction and closes the form on success.
''' </summary>
Public Class frmThingInsertLocal
    Public ID As Long = 0
    '进货记录的商品ID
    Public PID As Long = 0
    Private Sub frmThingInsertLocal_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Tag holds the chosen product ID, so starting at 0 makes SubMit refuse to save until a
        ' product is picked or loaded.
        PName.Tag = 0
        If Me.ID <> 0 Or Me.PID <> 0 Then
            BindThing()
            PName.ReadOnly = True
        End If
    End Sub
    Public Sub BindThing()
        Try
            Dim StrSQL = " Product_Thing_Get "
            ' PID takes precedence: when both are set, only @PID is sent.
            If Me.PID <> 0 Then
                StrSQL += " @PID=" & Me.PID
                GroupBox2.Enabled = False
            Else
                StrSQL += " @ID=" & Me.ID
            End If
            Dim notes = BzLocal.GetDataTable(StrSQL)
            ' These columns are added empty and filled from the second lookup, because the local
            ' rows carry only IDs.
            notes.Columns.Add("PName")
            notes.Columns.Add("Model")
            notes.Columns.Add("PCode")
            notes.Columns.Add("FromPlace")
            notes.Columns.Add("ClientName")
            If notes.Rows.Count <> 0 Then
                Dim PIDS = ""
                Dim ClientIDS = ""
                For i As Integer = 0 To notes.Rows.Count - 1
                    PIDS &= notes.Rows(i)("PID") & ","
                    ClientIDS &= notes.Rows(i)("ClientID") & ","
                Next
                ' Drops the trailing comma, e.g. PIDs 5 and 7 build "5,7," and are sent as '5,7'.
                PIDS = PIDS.Substring(0, PIDS.Length - 1)
                ClientIDS = ClientIDS.Substring(0, ClientIDS.Length - 1)
                StrSQL = "ServiceSouce_Get "
                StrSQL += " @PIDs='" & PIDS & "',"
                StrSQL += " @ClientIDs='" & ClientIDS & "'"
                ' Table 0 of the result is read as product details keyed by PID, and table 1 as
                ' client names keyed by ClientID.
                Dim ds = BzSQL.GetDataSet(StrSQL, "ds")
                Dim dv = ds.Tables(0).DefaultView
                For i As Integer = 0 To notes.Rows.Count - 1
                    dv.RowFilter = "PID=" & notes.Rows(i)("PID")
                    ' If a PID has no match, dv(0) throws and the Catch shows the message, leaving
                    ' the form partly filled.
                    notes.Rows(i)("PCode") = dv(0)("PCode")
                    notes.Rows(i)("PName") = dv(0)("PName")
                    notes.Rows(i)("Model") = dv(0)("Model")
                    notes.Rows(i)("FromPlace") = dv(0)("FromPlace")
                Next
                ' DefaultView belongs to the table itself, so the filter is cleared before moving
                ' on to table 1's view.
                dv.RowFilter = ""
                dv = ds.Tables(1).DefaultView
                For i As Integer = 0 To notes.Rows.Count - 1
                    ' A note without a client keeps ClientName as DBNull, which CNull below turns
                    ' into "".
                    If Not IsDBNull(notes.Rows(i)("ClientID")) Then
                        dv.RowFilter = "ClientID=" & notes.Rows(i)("ClientID")
                        notes.Rows(i)("ClientName") = dv(0)("ClientName")
                    End If
                Next
            End If
            ' Only the first row is shown. An empty result throws here and is reported through the
            ' Catch.
            Dim dr = notes.Rows(0)
            PName.Tag = dr("PID")
            PName.Text = dr("PName")
            Model.Text = dr("Model")
            FromPlace.Text = dr("FromPlace")
            PCode.Text = dr("PCode")
            ExpiryDate.Value = dr("ExpiryDate")
            NoteDate.Value = dr("NoteDate")
            IsWarn.Checked = dr("IsWarn")
            IsOver.Checked = dr("IsOver")
            Things.Text = dr("Things")
            ' The stored value is used directly as the list index, matching how SubMit saves it.
            WarnCycle.SelectedIndex = dr("WarnCycle")
            ExecutorName.Text = CNull(dr("ExecutorName"), "")
            ClientName.Tag = CNull3(dr("ClientID"), 0)
            ClientName.Text = CNull(dr("ClientName"), "")
        Catch ex As Exception
            Module1.ShowErr(ex.Message)
        End Try
    End Sub

    Private Sub PName_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles PName.KeyDown
        ' A read-only box (an opened note) keeps its product.
        If e.KeyCode = Keys.Enter AndAlso Not PName.ReadOnly Then
            If PName.Text.Trim() <> "" Then
                Dim dr = BzPop.PopProducts(PName.Text, -1, False, False, False, False)
                If dr Is Nothing Then
                    ' A cancelled or empty search clears the product, so SubMit will reject the
                    ' note.
                    PName.Tag = 0
                    PName.Text = ""
                Else
                    PName.Tag = dr("PID")
                    PName.Text = dr("PName")
                    Model.Text = dr("Model")
                    FromPlace.Text = dr("FromPlace")
                    PCode.Text = dr("PCode")
                    ClientName.Select()
                    ClientName.Focus()
                End If
            End If
        End If
    End Sub

    Private Sub PName_LostFocus(sender As Object, e As System.EventArgs) Handles PName.LostFocus
        ' Emptying the box drops the product ID, so the Tag check in SubMit sees that no product
        ' is chosen.
        If PName.Text.Trim() = "" Then
            PName.Tag = 0
        End If
    End Sub

    Private Sub SubMit_Click(sender As System.Object, e As System.EventArgs) Handles SubMit.Click
        If Me.Things.Text.Trim() = "" Then
            BzMsg.ShowErr("记事内容不能为空")
            Exit Sub
        End If
        ' Tag 0 means no product was picked by the search or loaded from the note.
        If Me.PName.Tag = 0 Then
            BzMsg.ShowErr("先输入商品信息")
            Exit Sub
        End If
        Dim comm As New SqlClient.SqlCommand()
        Dim trans As SqlClient.SqlTransaction = Nothing
        Dim conn As New SqlClient.SqlConnection(BzLocal.localconnstr)
        Try
            conn.Open()
            comm.Connection = conn
            ' The single procedure call runs in a transaction, so a failure is rolled back before
            ' the error is shown.
            trans = conn.BeginTransaction()
            comm.Transaction = trans
            With comm
                .CommandType = CommandType.StoredProcedure
                .CommandText = "Product_Thing_set"
                .Parameters.Clear()
                .Parameters.Add("@PID", SqlDbType.Int).Value = PName.Tag
                .Parameters.Add("@ID", SqlDbType.Int).Value = ID
                .Parameters.Add("@NoteDate", SqlDbType.DateTime).Value = NoteDate.Value
                .Parameters.Add("@Things", SqlDbType.NVarChar, 4000).Value = Things.Text
                If IsWarn.Checked Then
                    .Parameters.Add("@IsWarn", SqlDbType.Bit).Value = 1
                Else
                    .Parameters.Add("@IsWarn", SqlDbType.Bit).Value = 0
                End If
                If IsOver.Checked Then
                    .Parameters.Add("@IsOver", SqlDbType.Bit).Value = 1
                Else
                    .Parameters.Add("@IsOver", SqlDbType.Bit).Value = 0
                End If
                .Parameters.Add("@ExecutorName", SqlDbType.NVarChar, 50).Value = ExecutorName.Text
                .Parameters.Add("@ClientID", SqlDbType.Int).Value = ClientName.Tag
                .Parameters.Add("@UserID", SqlDbType.Int).Value = Module1.UserID
                '本地
                .Parameters.Add("@ExpiryDate", SqlDbType.DateTime).Value = ExpiryDate.Value
                ' No cycle chosen (-1) is stored as 0, the list's blank entry.
                .Parameters.Add("@WarnCycle", SqlDbType.TinyInt).Value = Math.Max(WarnCycle.SelectedIndex, 0)
                .ExecuteNonQuery()
            End With
            trans.Commit()
        Catch ex As Exception
            If trans IsNot Nothing Then trans.Rollback()
            BzMsg.ShowErr(ex.Message)
            ' Leaving here keeps the form open. The Finally block still closes the connection.
            Exit Sub
        Finally
            conn.Close()
            comm.Dispose()
            If trans IsNot Nothing Then trans.Dispose()
        End Try
        BzMsg.ShowMsg("保存成功！")
        Me.Close()
    End Sub

    Private Sub ClientName_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ClientName.KeyDown
        If e.KeyCode = Keys.Enter Then
            If ClientName.Text.Trim() <> "" Then
                ' Only supplier-type clients are offered.
                Dim dr = BzPop.PopClients(ClientName.Text.Trim, BzPop.ClientTypes.Supplier, False)
                If dr Is Nothing Then
                    ClientName.Text = ""
                    ClientName.Tag = 0
                Else
                    ClientName.Text = dr("ClientName")
                    ClientName.Tag = dr("ClientID")
                    ' Choosing a supplier replaces the executor with that supplier's StockUser.
                    ExecutorName.Text = dr("StockUser")
                    Things.Select()
                    Things.Focus()
                End If
            End If
        End If
    End Sub

    Private Sub ClientName_LostFocus(sender As Object, e As System.EventArgs) Handles ClientName.LostFocus
        ' Clearing the text resets the client ID to 0, the value saved when no supplier is chosen.
        If ClientName.Text.Trim() = "" Then
            ClientName.Tag = 0
        End If
    End Sub

    Private Sub Things_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Things.KeyDown
        ' Enter only moves focus to the submit button, so saving still needs a second press.
        If e.KeyCode = Keys.Enter Then
            SubMit.Select()
            SubMit.Focus()
        End If
    End Sub
End Class
