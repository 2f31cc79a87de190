Public Class frmTaskSet1
    Public RelatedID As Long = 0
    Public TaskID As Long = 0
End Class
