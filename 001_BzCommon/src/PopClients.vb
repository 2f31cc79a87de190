Public Class PopClients
    Public dt As DataTable
    Public ShowStop As Boolean = False
    Public Ret As DataRow = Nothing
End Class
