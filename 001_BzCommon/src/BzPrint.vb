''' <summary>
''' Prints one record through a report template. The print type is mapped to a template ID, the
''' record's data is fetched with a stored procedure, and an RMPrint built from both is then
''' designed, printed or previewed depending on the user and PrintModel.
''' </summary>
Public Class BzPrint
    ''' <summary>
    ''' 微软 打印
    ''' </summary>
    ''' <param name="TypeID">模板ID</param>
    ''' <param name="TID">记录ID</param>
    ''' <param name="PrintModel">直接打印</param>
    Public Shared Sub MsPrint(ByVal TypeID As Integer, ByVal TID As Long, Optional ByVal PrintModel As String = "显示打印机选择")
        Dim TemplateID As Integer = BzSQL.GetDataScalar("select Isnull(TID,0) from dbo.RPT_PrintTemplate where  printID=" & TypeID)
        ' A missing or NULL template yields 0, which shows a message and stops before any data is
        ' fetched.
        If TemplateID = 0 Then ShowMsg("打印模板未设置") : Exit Sub
        Dim ds As DataSet = BzSQL.GetDataSet("Exec sp_GetPrintDetail @PTypeID=" & TemplateID & ",@TID=" & TID & ",@UserName='" & Replace(UserName, "'", "''") & "'", "gg")

        Dim MyPrint As New RMPrint(TemplateID, ds)

        ' User 1 always gets the template designer instead of output, whatever PrintModel is.
        If UserID = 1 Then MyPrint.PrintDesign() : Exit Sub

        ' PrintModel must match one of these three strings exactly, and any other value returns
        ' without printing.
        Select Case PrintModel
            Case "直接打印" : MyPrint.Print("")
            Case "显示打印预览" : MyPrint.PrintPreview()
            Case "显示打印机选择" : MyPrint.PrintShowDialog()
            Case Else : Exit Sub
        End Select
    End Sub

End Class
