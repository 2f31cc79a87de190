' Looks up one client's settlement type for the current store in ClientPriceTypes and returns it
' as a Long. StoreID is not a parameter; it comes from whatever member of that name is in scope.
Imports System.Data.SqlClient
Imports System.Collections.Generic

Public Class SaleInformation
    ' ===========================================获取结算方式=============================================
    Public Shared Function GetSettlementType(ClientID As Long)
        Dim sql As String = "Select SettlementType from ClientPriceTypes cp where ClientID=@ClientID and StoreID=@StoreID"
        Dim paras = New List(Of SqlParameter)
        paras.Add(BzSQL.GetSqlParameter("@ClientID", SqlDbType.Int, ClientID))
        paras.Add(BzSQL.GetSqlParameter("@StoreID", SqlDbType.Int, StoreID))
        ' The scalar passes through CNull2 with 0 as its fallback before conversion to Long.
        Return CLng(CNull2(BzSQL.GetDataScalarBySQL(sql, paras), 0))
    End Function
End Class
