''' <summary>
''' A multi-select picker form. The caller sets dt, and optionally the size, title and OpName header
''' text, before showing it, because Load binds the grid from these values. Bind appends a tick
''' column named flg after the data columns. Ticks are committed as soon as they change, so
''' ReturnVal sees them at once. On submit, ReturnVal joins the ID and OpName values of the ticked
''' rows into comma-separated strings in IDs and OPNames. Cancel closes the form without changing
''' either string.
''' </summary>
Public Class popTypes
    Public dt As DataTable
    Public Ret As DataRow = Nothing

    Public frmWidth As Integer = 600
    Public frmHeight As Integer = 500
    Public frmText As String = ""
    Public OpName As String = ""
    Public IDs As String=""
    Public OPNames As String = ""

    Private Sub popTypes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Width = frmWidth
        Me.Height = frmHeight
        If frmText <> "" Then
            Me.Text = frmText
        End If
        Call Bind()
    End Sub

    ''' <summary>
    ''' The grid shows only the recognised columns, and every other dt column is kept hidden. The
    ''' OpName column takes its header from the OpName field, so that field must be set before the
    ''' form loads.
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

            .DataSource = dt.DefaultView
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False

            Dim col As DataGridViewTextBoxColumn
            For i As Integer = 0 To dt.Columns.Count - 1
                Select Case dt.Columns(i).ColumnName
                    Case "ID"
                        .Columns.Add(BzDgv.NewTextColumn("ID", "ID", 70, True, "", False, True, False))
                    Case "OpName"
                        .Columns.Add(BzDgv.NewTextColumn(OpName, "OpName", 220, True, "", True, True, False))
                    Case "Model"
                        .Columns.Add(BzDgv.NewTextColumn("规格", "Model", 60, True, "", True, True, False))
                    Case "FromPlace"
                        .Columns.Add(BzDgv.NewTextColumn("生产厂商", "FromPlace", 120, True, "", True, True, False))
                    Case "Things"
                        .Columns.Add(BzDgv.NewTextColumn("商品记事", "Things", 360, True, "", True, True, False))
                    Case "ExpiryDate"
                        .Columns.Add(BzDgv.NewTextColumn("有效期", "ExpiryDate", 80, True, "yyyy-MM-dd", True, True, False))
                    Case "IsWarn"
                        .Columns.Add(BzDgv.NewCheckColumn("提醒", "IsWarn", 40, True))
                    Case "IsOver"
                        .Columns.Add(BzDgv.NewCheckColumn("完成", "IsOver", 40, True))
                    Case "ExecutorName"
                        .Columns.Add(BzDgv.NewTextColumn("负责人", "ExecutorName", 80, True, "", True, True, False))
                    Case "LastExecutDate"
                        .Columns.Add(BzDgv.NewTextColumn("执行时间", "LastExecutDate", 80, True, "yyyy-MM-dd", True, True, False))
                    Case "LastExecutName"
                        .Columns.Add(BzDgv.NewTextColumn("记录人", "LastExecutName", 80, True, "", True, True, False))
                    Case "LastTaxTotal"
                        .Columns.Add(BzDgv.NewTextColumn("金额", "LastTaxTotal", 80, True, "0.00##", True, True, False))
                    Case "NoteDate"
                        .Columns.Add(BzDgv.NewTextColumn("最后时间", "NoteDate", 80, True, "yyyy-MM-dd", True, True, False))
                    Case Else
                        col = New DataGridViewTextBoxColumn()
                        col.DataPropertyName = dt.Columns(i).ColumnName
                        col.Name = dt.Columns(i).ColumnName
                        col.Visible = False
                        .Columns.Add(col)
                End Select
            Next
            ' Added after the loop so it is always present and always last. ReturnVal reads the
            ' ticks from it by the name "flg".
            .Columns.Add(BzDgv.NewCheckColumn("选择", "flg", 40, False))
        End With

        ' This is called after every column, including the tick column, has been added, so it
        ' applies to all of them.
        BzDgv.SetDgvHeadCenter(Dgv)

        If dt.Rows.Count > 0 Then
            Dgv.Rows(0).Selected = True
        End If
        Dgv.Focus()
    End Sub

     ''' <summary>
     ''' A checkbox cell otherwise stays in edit mode until focus leaves it. Committing on the dirty
     ''' state writes the tick to the cell value right away, so a tick made just before clicking
     ''' submit is still counted.
     ''' </summary>
     Private Sub Dgv_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles Dgv.CurrentCellDirtyStateChanged
        If Dgv.IsCurrentCellDirty Then

            Dgv.CommitEdit(DataGridViewDataErrorContexts.Commit)

        End If
    End Sub

    ''' <summary>
    ''' Each grid row is checked in display order, and every ticked row appends its ID and name,
    ''' each followed by a comma, to the existing strings. For example, ticked rows with IDs 3 and 7
    ''' and names A and B produce "3,7," and "A,B,", which are trimmed below to "3,7" and "A,B".
    ''' </summary>
    Public Sub ReturnVal()
        If dt.Rows.Count <> 0 Then
            '勾选了的
            For i As Integer = 0 To Dgv.Rows.Count - 1
                If Dgv.Rows(i).Cells("flg").Value = 1 Then
                    IDs= IDs & Dgv.Rows(i).Cells("ID").Value.ToString & ","
                    OPNames = OPNames + (Dgv.Rows(i).Cells("OPName").Value + ",")
                End If
            Next
            ' Each ticked row adds exactly one comma to both strings, so the single length check
            ' on IDs is enough to trim the last character of both.
            If IDs.Length > 0 Then
                IDs = IDs.Substring(0, IDs.Length - 1)
                OPNames = OPNames.Substring(0, OPNames.Length - 1)
            End If
        End If

        Me.Close()
    End Sub
    ''' <summary>
    ''' Closing here leaves IDs and OPNames as they were before the form was shown.
    ''' </summary>
    Public Sub RetCancel()
        Me.Close()
    End Sub
    Private Sub btnSubmit_Click(sender As Object, e As EventArgs) Handles btnSubmit.Click
        ReturnVal()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        RetCancel()
    End Sub

  
End Class
