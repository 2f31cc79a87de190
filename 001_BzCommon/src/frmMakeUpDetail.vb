Public Class frmMakeUpDetail
    Public FID As Long
End Class
