''' <summary>
''' Area multi-picker of frmSalesPCLimit. The caller sets ParentIDs (the areas already chosen, comma
''' separated) and TypeID (the kind of areas listed from Areas), shows the form, then reads Domain:
''' the ticked areas, each followed by a comma, or "" when cancelled.
''' </summary>
Public Class PopAreas
    Public ParentIDs As String = ""
    Public TypeID As Integer = 0
    Public Domain As String = ""
    Dim dt As DataTable

    Private Sub PopAreas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call Bind()
    End Sub

    Sub Bind()
        Dim sql As String = "SELECT AreaName AS Area,0 AS flg FROM Areas WHERE TypeID=@TypeID ORDER BY ParentID,AreaID"
        Dim params As New List(Of SqlParameter)
        params.Add(BzSQL.GetSqlParameter("@TypeID", SqlDbType.Int, TypeID))
        dt = BzSQL.GetDataTableBySQL(sql, params)
        ' The areas already in the caller's box start ticked.
        Dim chosen As String = "," & ParentIDs & ","
        For Each dr As DataRow In dt.Rows
            If chosen.Contains("," & dr("Area") & ",") Then dr("flg") = 1
        Next
        With Dgv
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .DataSource = dt.DefaultView
            .Columns.Add(BzDgv.NewTextColumn("区域", "Area", 220, True, "", True, True, False))
            .Columns.Add(BzDgv.NewCheckColumn("选择", "flg", 40, False))
        End With
        BzDgv.SetDgvHeadCenter(Dgv)
    End Sub

    Private Sub Dgv_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles Dgv.CurrentCellDirtyStateChanged
        If Dgv.IsCurrentCellDirty Then
            Dgv.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Public Sub ReturnVal()
        Domain = ""
        For i As Integer = 0 To Dgv.Rows.Count - 1
            If CNull3(Dgv.Rows(i).Cells("flg").Value, 0) = 1 Then
                Domain &= Dgv.Rows(i).Cells("Area").Value & ","
            End If
        Next
        Me.Close()
    End Sub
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
