Public Class frmLossCheckSet
End Class
