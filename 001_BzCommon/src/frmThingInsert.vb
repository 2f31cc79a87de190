' A form for creating or editing a note tied to a product and, optionally, a supplier client, with
' date, warning and done flags. The caller sets ID or PID before showing it, and Load then fills
' the fields through BindThing. The product and client are picked by typing a name and pressing
' Enter, which opens a picker; the chosen keys are kept in the Tag of PName and ClientName.
' SubMit_Click checks those keys, saves everything through one stored procedure inside a
' transaction on the shared connection, and then closes the form.
Imports System.Data.SqlClient
Public Class frmThingInsert
    Public ID As Long = 0
    ''' <summary>
    ''' Product key; when nonzero, BindThing looks up by product instead of by ID and disables
    ''' GroupBox2.
    ''' </summary>
    Public PID As Long = 0
    Private Sub frmThingInsert_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' PName.Tag holds the chosen product key, and 0 means none chosen; SubMit_Click refuses to
        ' save while it is 0.
        PName.Tag = 0
        If ID <> 0 Or PID <> 0 Then
            BindThing()
            ' Read-only also stops PName_KeyDown from swapping in a different product.
            PName.ReadOnly = True
        End If
    End Sub

    Sub BindThing()
        Try
            ' PID takes precedence over ID: with ID=5 and PID=3 the text becomes "
            ' Product_Thing_Get  @PID=3".
            Dim sql As String = " Product_Thing_Get "
            If PID <> 0 Then
                sql &= " @PID=" & PID
                GroupBox2.Enabled = False
            Else
                sql &= " @ID=" & ID
            End If
            ' Only the first row is read; an empty result throws here and is shown by the Catch,
            ' leaving the fields blank.
            Dim row As DataRow = BzSQL.GetDataTable(sql).Rows(0)
            PName.Tag = row.Item("PID")
            PName.Text = row.Item("PName")
            Model.Text = row.Item("Model")
            FromPlace.Text = row.Item("FromPlace")
            PCode.Text = row.Item("PCode")
            ExpiryDate.Value = row.Item("ExpiryDate")
            NoteDate.Value = row.Item("NoteDate")
            IsWarn.Checked = row.Item("IsWarn")
            IsOver.Checked = row.Item("IsOver")
            Things.Text = row.Item("Things")
            WarnCycle.SelectedIndex = row.Item("WarnCycle")
            ' Only these nullable columns get defaults; a DBNull in any column above throws into
            ' the Catch, leaving the fields after it unfilled.
            ExecutorName.Text = CNull(row.Item("ExecutorName"), "")
            ClientName.Tag = CNull3(row.Item("ClientID"), 0)
            ClientName.Text = CNull(row.Item("ClientName"), "")
        Catch ex As Exception
            Module1.ShowErr(ex.Message)
        End Try
    End Sub

    Private Sub PName_KeyDown(sender As Object, e As KeyEventArgs) Handles PName.KeyDown
        ' A read-only box (an opened note) keeps its product.
        If e.KeyCode = Keys.Enter AndAlso Not PName.ReadOnly Then
            If PName.Text.Trim <> "" Then
                ' A Nothing result means no product was chosen, so both the key and the text are
                ' cleared.
                Dim row As DataRow = BzPop.PopProducts(PName.Text, -1, False, False, False, False)
                If row Is Nothing Then
                    PName.Tag = 0
                    PName.Text = ""
                    Exit Sub
                End If
                PName.Tag = row("PID")
                PName.Text = row("PName")
                Model.Text = row("Model")
                FromPlace.Text = row("FromPlace")
                PCode.Text = row("PCode")
                ' Focus moves on to the client box, the next field to fill.
                ClientName.Select()
                ClientName.Focus()
            End If
        End If
    End Sub
    Private Sub PName_LostFocus(sender As Object, e As EventArgs) Handles PName.LostFocus
        ' Clearing the text also clears the key, so a blank name cannot be saved with an old
        ' product.
        If PName.Text.Trim = "" Then
            PName.Tag = 0
        End If
    End Sub

    Private Sub SubMit_Click(sender As Object, e As EventArgs) Handles SubMit.Click
        If Things.Text.Trim = "" Then
            BzMsg.ShowErr("记事内容不能为空")
            Exit Sub
        End If
        If PName.Tag = 0 Then
            BzMsg.ShowErr("先输入商品信息")
            Exit Sub
        End If
        Dim cmd As New SqlCommand
        Dim tran As SqlTransaction = Nothing
        Try
            ' conn is opened here and closed in Finally, so each save has its own open and close
            ' around the transaction.
            conn.Open()
            cmd.Connection = conn
            tran = conn.BeginTransaction
            cmd.Transaction = tran

            With cmd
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
                ' A client that was cleared sends 0 here.
                .Parameters.Add("@ClientID", SqlDbType.Int).Value = ClientName.Tag
                .Parameters.Add("@UserID", SqlDbType.Int).Value = UserID
                .Parameters.Add("@ExpiryDate", SqlDbType.DateTime).Value = ExpiryDate.Value
                ' No cycle chosen (-1) is stored as 0, the list's blank entry.
                .Parameters.Add("@WarnCycle", SqlDbType.TinyInt).Value = Math.Max(WarnCycle.SelectedIndex, 0)

                .ExecuteNonQuery()
            End With
            tran.Commit()
        Catch ex As Exception
            ' tran is still Nothing if Open or BeginTransaction failed, so there is nothing to
            ' roll back.
            If tran IsNot Nothing Then
                tran.Rollback()
            End If
            BzMsg.ShowErr(ex.Message)
            ' Leaving here skips the success message and keeps the form open for a retry; Finally
            ' still closes the connection.
            Exit Sub
        Finally
            conn.Close()
            cmd.Dispose()
            If tran IsNot Nothing Then
                tran.Dispose()
            End If
        End Try
        BzMsg.ShowMsg("保存成功！")
        Me.Close()

    End Sub

    Private Sub ClientName_KeyDown(sender As Object, e As KeyEventArgs) Handles ClientName.KeyDown
        If e.KeyCode = Keys.Enter Then
            If ClientName.Text.Trim <> "" Then
                ' Only supplier-type clients are offered.
                Dim row As DataRow = BzPop.PopClients(ClientName.Text.Trim, BzPop.ClientTypes.Supplier, False)
                If row Is Nothing Then
                    ClientName.Text = ""
                    ClientName.Tag = 0
                    Exit Sub
                End If
                ClientName.Text = row("ClientName")
                ClientName.Tag = row("ClientID")
                ' The executor is overwritten with the supplier's StockUser.
                ExecutorName.Text = row("StockUser")
                Things.Select()
                Things.Focus()
            End If
        End If
    End Sub
    Private Sub ClientName_LostFocus(sender As Object, e As EventArgs) Handles ClientName.LostFocus
        If ClientName.Text.Trim = "" Then
            ClientName.Tag = 0
        End If
    End Sub

    Private Sub Things_KeyDown(sender As Object, e As KeyEventArgs) Handles Things.KeyDown
        ' Enter moves focus to the save button instead of staying in the note text.
        If e.KeyCode = Keys.Return Then
            SubMit.Select()
            SubMit.Focus()
        End If
    End Sub
End Class
