Imports System.Data.SqlClient
Public Class MakeUp


    Public Shared Sub Add(ByVal ContractID As Int64, ByVal AlwaysShow As Boolean)
        Dim sqlcount As String = "Select count(*) from contract c join contractdetail cd on c.contractID=cd.ContractID 
             JOIN dbo.MakeUp_Rule mr ON c.ClientID = mr.ClientID
                                            AND cd.PID = mr.PID
                                            AND mr.RuleType = 1 WHERE c.ContractID=@ContractID"
        Dim paramsCount As List(Of SqlParameter) = New List(Of SqlParameter)
        paramsCount.Add(BzSQL.GetSqlParameter("ContractID", SqlDbType.Int, ContractID))
        Dim flg As Integer = CInt(BzSQL.GetDataScalarBySQL(sqlcount, paramsCount))
        ' Or does not short-circuit, so the count query runs even when AlwaysShow is set. Any
        ' matching joined row opens the dialog.
        If flg > 0 Or AlwaysShow Then
            Dim makeupForm As New frmMakeupSet
            makeupForm.AlwaysShow = AlwaysShow

            makeupForm.StartPosition = FormStartPosition.CenterScreen
            makeupForm.ContractID = ContractID
            ' This is modal and returns only after the dialog closes.
            makeupForm.ShowDialog()
        End If
    End Sub

End Class
