' Edits the title and date range of the sales plan chosen by FID, and then refreshes the product
' markers tied to that plan.
Imports System.Data.SqlClient
Imports Bz_Common.BzSQL

Public Class frmSalePlanUpdate
    ''' <summary>
    ''' FID must be set before the form loads, because Bind uses it to find the plan.
    ''' </summary>
    Public FID As Integer
    Private Sub frmSalePlanUpdate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Bind()
    End Sub
    Private Sub Bind()
        Dim dt As DataTable
        dt = GetDataTable("SELECT PlanTitle,BeginDate,EndDate FROM dbo.SalePlan where FID=" & FID)
        ' If no plan has this FID, the fields keep their designer defaults.
        If dt.Rows.Count > 0 Then
            PlanTitle.Text = dt.Rows(0)("PlanTitle")
            BeginDate.Value = dt.Rows(0)("BeginDate")
            EndDate.Value = dt.Rows(0)("EndDate")
        End If
    End Sub
    Private Sub Update_Click(sender As Object, e As EventArgs) Handles Update.Click
        Dim sql As String
        Dim plist As New List(Of SqlParameter)
        sql = " Update SalePlan set PlanTitle=@PlanTitle,BeginDate=@BeginDate,EndDate=@EndDate where FID=@FID"
        plist.Add(GetSqlParameter("PlanTitle", SqlDbType.NVarChar, 50, PlanTitle.Text))
        plist.Add(GetSqlParameter("BeginDate", SqlDbType.DateTime, BeginDate.Value))
        plist.Add(GetSqlParameter("EndDate", SqlDbType.DateTime, EndDate.Value))
        plist.Add(GetSqlParameter("FID", SqlDbType.Int, FID))
        ExecBySQL(sql, plist)

        Dim bll As New SalePlan_BLL
        ' Product markers depend on the plan's dates, so they are recomputed after the new dates
        ' have been saved.
        bll.UpdateProductStatus(FID)
        ShowMsg("信息修改成功！")
        Me.Close()
    End Sub
End Class
