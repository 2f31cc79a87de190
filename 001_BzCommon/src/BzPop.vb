''' <summary>
''' Turns a typed search term into one client or product row. Each function builds a SQL query from
''' the term and runs it through BzSQL.GetDataTable. Some single matches are returned directly;
''' otherwise the result table goes to a modal picker form, and that form's Ret becomes the return
''' value. The shape of the term decides the column searched: numeric text matches codes by prefix,
''' and other text matches names or PYName by substring.
''' </summary>
Public Class BzPop
    ''' <summary>
    ''' ClientTypes chooses which role flag filters the Clients query, and All adds no flag
    ''' condition.
    ''' </summary>
    Public Enum ClientTypes
        All = 0
        Customer = 1
        Supplier = 2
    End Enum
    ''' <summary>
    ''' 弹出客户
    ''' </summary>
    Public Shared Function PopClients(strSearch As String, ClientType As ClientTypes, Optional ByVal ShowStop As Boolean = False) As DataRow
        ' An empty search returns Nothing before any query runs or any message is shown.
        If strSearch = "" Then Return Nothing

        ' Single quotes are doubled so the term can sit inside the quoted LIKE literals below,
        ' while the unchanged strSearch is still used for the numeric and first-character tests.
        Dim strSafe As String = Replace(strSearch, "'", "''")
        ' WHERE 0=0 lets every later filter be appended the same way, as " And ...".
        Dim strSQL As String = "SELECT * FROM Clients WHERE 0=0 "
        If ClientType <> ClientTypes.All Then
            If ClientType = ClientTypes.Customer Then
                strSQL &= " And bCustomer = 1"
            Else
                strSQL &= " And bSupplier=1"
            End If
        End If

        ' Numeric terms are matched as code prefixes, so "102" matches ClientCode 1025 but not
        ' 3102.
        If IsNumeric(strSearch) Then
            strSQL &= " And ClientCode like '" & strSafe & "%'"
        Else
            ' Asc reads only the first character. It is negative for double-byte characters such
            ' as Chinese under a double-byte system code page, so those terms search ClientName,
            ' while Latin letters search PYName, both by substring.
            If Asc(strSearch) < 0 Then
                strSQL &= " And ClientName like '%" & strSafe & "%'"
            Else
                strSQL &= " And PYName like '%" & strSafe & "%' "
            End If
        End If

        Dim dt As DataTable = BzSQL.GetDataTable(strSQL)
        ' Zero rows shows a message and returns Nothing.
        If dt.Rows.Count = 0 Then
            ShowMsg("没有符合条件的往来户。")
            Return Nothing
        ElseIf dt.Rows.Count = 1 And ShowStop Then
            If dt.Rows(0)("Status") = 0 Then
                ShowMsg("客户已停售。")
                Return Nothing
            Else
                Return dt.Rows(0)
            End If
        End If

        ' The picker gets the table and ShowStop, and whatever it leaves in Ret after the modal
        ' dialog closes is returned, so callers must handle Nothing.
        Dim pop As New PopClients
        pop.dt = dt
        pop.ShowStop = ShowStop
        pop.StartPosition = FormStartPosition.CenterScreen

        pop.ShowDialog()
        Return pop.Ret
    End Function

    ''' <summary>
    ''' 弹出产品
    ''' </summary>
    ''' <param name="strSearch">查找商品</param>
    ''' <param name="WarehouseID">仓库ID，若需要显示库存希望大于0</param>
    ''' <param name="bShowNotZeroOnly">只显示库存大于0的商品</param>
    ''' <param name="bPopPriceList">弹出价格表</param> 
    ''' <param name="bStop">是否可以选择已经停售的商品</param>
    Public Shared Function PopProducts(strSearch As String,
                                       Optional ByVal WarehouseID As Integer = -1,
                                       Optional ByVal bShowNotZeroOnly As Boolean = False,
                                       Optional ByVal bPopPriceList As Boolean = False,
                                       Optional ByVal bStop As Boolean = False,
                                       Optional ByVal bSearch As Boolean = False) As DataRow
        If strSearch = "" Then Return Nothing

        Dim strSafe As String = Replace(strSearch, "'", "''")
        Dim strSQL As String
        ' With the default -1 the inventory join is left out, so the Quantity column exists only
        ' when a warehouse is given. Both queries join StoreProducts for the current StoreID to
        ' get the last price, last date and last client name.
        If WarehouseID = -1 Then
            strSQL = "SELECT l.*,x.LastPrice,x.LastInDate,x.LastClientName " &
                     "FROM Products l LEFT JOIN (SELECT s.*,c.ClientName As LastClientName From StoreProducts s LEFT JOIN Clients c ON s.LastPurClientID1=c.ClientID WHERE s.StoreID=" & StoreID & ") x ON l.PID =x.PID " &
                     ",ProductParents pp WHERE l.ParentID = pp.ParentID "
        Else
            strSQL = "SELECT l.*,y.Quantity,x.LastPrice,x.LastInDate,x.LastClientName " &
                     "FROM Products l LEFT JOIN (SELECT s.*,c.ClientName As LastClientName From StoreProducts s LEFT JOIN Clients c ON s.LastPurClientID1=c.ClientID WHERE s.StoreID=" & StoreID & ") x ON l.PID =x.PID " &
                     "LEFT JOIN (SELECT b.PID,Sum(Quantity-Quantity2) As Quantity FROM Inventory i,ProductBatches b WHERE i.PBID=b.PBID AND i.WarehouseID=" & WarehouseID & " Group By b.PID) y ON l.PID=y.PID " &
                     ",ProductParents pp WHERE l.ParentID = pp.ParentID "
        End If

        ' The column rule matches PopClients: numeric terms are PCode prefixes, and other terms
        ' match PName or PYName by substring.
        If IsNumeric(strSearch) Then
            strSQL &= " And l.PCode like '" & strSafe & "%'"
        Else
            If Asc(strSearch) < 0 Then
                strSQL &= " And l.PName like '%" & strSafe & "%'"
            Else
                strSQL &= " And l.PYName like '%" & strSafe & "%' "
            End If
        End If

        strSQL &= " Order by l.PCode "

        Dim dt As DataTable = BzSQL.GetDataTable(strSQL)
        If dt.Rows.Count = 0 Then
            ShowMsg("没有符合条件的商品。")
            Return Nothing
        ElseIf dt.Rows.Count = 1 Then
            If IsDBNull(dt.Rows(0)("Status")) Then dt.Rows(0)("Status") = 0
            Return dt.Rows(0)
        End If

        ' The display flags go to the picker, which returns the chosen row through Ret once the
        ' dialog closes.
        Dim pop As New PopProducts
        pop.dt = dt
        pop.bShowNotZeroOnly = bShowNotZeroOnly
        pop.bPopPriceList = bPopPriceList
        pop.bStop = bStop

        pop.StartPosition = FormStartPosition.CenterScreen

        pop.ShowDialog()
        Return pop.Ret
    End Function

    ''' <summary>
    ''' 弹出旧版产品
    ''' </summary>
    ''' <param name="strSearch">查找商品</param>
    ''' <param name="WarehouseID">仓库ID，若需要显示库存希望大于0</param>
    ''' <param name="bShowNotZeroOnly">只显示库存大于0的商品</param>
    ''' <param name="bPopPriceList">弹出价格表</param> 
    ''' <param name="bStop">是否可以选择已经停售的商品</param>
    Public Shared Function PopOldProducts(strSearch As String,
                                       Optional ByVal WarehouseID As Integer = -1,
                                       Optional ByVal bShowNotZeroOnly As Boolean = False,
                                       Optional ByVal bPopPriceList As Boolean = False,
                                       Optional ByVal bStop As Boolean = False,
                                       Optional ByVal bSearch As Boolean = False) As DataRow
        If strSearch = "" Then Return Nothing

        Dim strSafe As String = Replace(strSearch, "'", "''")
        Dim strSQL As String
        ' Without a warehouse this reads Level5Products alone, so only its columns come back. With
        ' a warehouse it uses the same Products query as PopProducts.
        If WarehouseID = -1 Then
            strSQL = "SELECT l.* " &
                     "FROM Level5Products l  WHERE 1=1 "

        Else
            strSQL = "SELECT l.*,y.Quantity,x.LastPrice,x.LastInDate,x.LastClientName " &
                     "FROM Products l LEFT JOIN (SELECT s.*,c.ClientName As LastClientName From StoreProducts s LEFT JOIN Clients c ON s.LastPurClientID1=c.ClientID WHERE s.StoreID=" & StoreID & ") x ON l.PID =x.PID " &
                     "LEFT JOIN (SELECT b.PID,Sum(Quantity-Quantity2) As Quantity FROM Inventory i,ProductBatches b WHERE i.PBID=b.PBID AND i.WarehouseID=" & WarehouseID & " Group By b.PID) y ON l.PID=y.PID " &
                     ",ProductParents pp WHERE l.ParentID = pp.ParentID "
        End If

        ' Code matching and ordering here use PCode5 instead of PCode.
        If IsNumeric(strSearch) Then
            strSQL &= " And l.PCode5 like '" & strSafe & "%'"
        Else
            If Asc(strSearch) < 0 Then
                strSQL &= " And l.PName like '%" & strSafe & "%'"
            Else
                strSQL &= " And l.PYName like '%" & strSafe & "%' "
            End If

        End If

        strSQL &= " Order by l.PCode5 "

        Dim dt As DataTable = BzSQL.GetDataTable(strSQL)
        If dt.Rows.Count = 0 Then
            ShowMsg("没有符合条件的商品。")
            Return Nothing
        ElseIf dt.Rows.Count = 1 Then
            If IsDBNull(dt.Rows(0)("Status")) Then dt.Rows(0)("Status") = 0
            Return dt.Rows(0)
        End If

        ' Results open in the same PopProducts picker with the same flags.
        Dim pop As New PopProducts
        pop.dt = dt
        pop.bShowNotZeroOnly = bShowNotZeroOnly
        pop.bPopPriceList = bPopPriceList
        pop.bStop = bStop

        pop.StartPosition = FormStartPosition.CenterScreen

        pop.ShowDialog()
        Return pop.Ret
    End Function
End Class
