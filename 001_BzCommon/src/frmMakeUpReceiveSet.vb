Public Class frmMakeUpReceiveSet
End Class
