' Applies the store's active sales promotion plans to a sales table that the caller sets in
' Saledt. CheckPlan loads every active plan, walks each distinct product in the sales table and
' checks each plan that lists it. Type 1 plans split units off at a special or discounted price
' through SplitSale, and type 2 plans add gift rows through AddSale. Both set PlayPlan, which
' makes CheckPlan show a confirmation dialog after each plan. A confirmed plan becomes the new
' baseline in OldSaledt, and a rejected one restores Saledt from it. The PIDs string is shared
' across these methods to mark products already handled.
Imports System.Data.SqlClient
Imports Bz_Common.BzSQL

Public Class SalePlan_BLL
    Public Property Saledt As DataTable  '钩子属性：用于实现在配方用药管理中用户不添加选中的商品，从外部将当前选中的商品数据表传递到这里。
    Dim OldSaledt As DataTable '钩子属性的副本，用于保存原始数据，在用户选择不使用方案后将原始数据，再传递回去
    Dim PlayPlan As Boolean = False '标识：表示已经把数据进行了修改，需要弹窗确认用户是否使用这个方案。
    Public UsePlan As Boolean = False  '是否使用促销 标识：表示用户确认使用优惠方案，将OldSaleDt传回给调用者。否则，传原始的数据表。
    Public Event popbatch As TransfDelegate '向产品目录管理器中请求用户选择的批号的数据。
    Public PriceTypeID As Integer
    Public WarehouseID As Integer
    Dim PlanTitle As String
    ''' <summary>
    ''' The list starts and ends with a comma, so a lookup for ",12," cannot match inside ",123,".
    ''' </summary>
    Dim PIDs As String = ","  '跟踪判断，用户是否手动选择了，而不必自动弹窗。

    Public Sub CheckPlan()
        ' Split rows and gift rows copy or repeat existing values, so any primary key is removed
        ' first to keep them from breaking it.
        Saledt.PrimaryKey = Nothing

        ' Saledt must be assigned before this call and must not already have an FID column. Rows
        ' with an empty FID are the ordinary sales lines that the plan checks may still use.
        Saledt.Columns.Add("FID")  'FID会在拆分时，赋值与计划表一致。
        OldSaledt = Saledt.Copy()  '记录优惠计划未执行前的所有选择的药品
        Dim dtPlan As DataTable = GetPlanData()
        Dim dvPlan As DataView = dtPlan.DefaultView
        If dvPlan.Count = 0 Then  '没有方案时直接返回销售表
            Exit Sub
        End If
        For i As Integer = 0 To Saledt.Rows.Count - 1  '遍历所有的销售项，看看是否存在满足销售的条件的项。
            Dim PID As Long = Saledt.Rows(i)("PID")

            If Not PIDs.Contains("," & PID & ",") Then  '标记未查找过的药品
                PIDs &= PID & ","
                dvPlan.RowFilter = "PID=" & PID  '多次使用到的药品计划过滤器的作用是 筛选出当前销售的药品，在系统事件内所有的销售计划。
                If dvPlan.Count > 0 Then  '存在当前的销售药品的计划，则进行检查，是否满足计划优惠条件。
                    ' The distinct FIDs are captured here, because the RowFilter is replaced just
                    ' below and ContrastPlan_2 replaces it again.
                    Dim dtFID As DataTable = dvPlan.ToTable(True, "FID")  '计算出销售药品存在多少个方案。
                    For k As Integer = 0 To dtFID.Rows.Count - 1 '未修正所有的存在的方案，执行检查，是否满足方案的优惠条件。
                        PlayPlan = False
                        ' The plan rows come in SaleOrder order, so dvPlan(0) gives the plan's
                        ' title and type.
                        dvPlan.RowFilter = "FID=" & dtFID.Rows(k)("FID")  '多次使用到的方案过滤器的作用是 筛选出当前的一个方案内的所有加赠和特价的产品信息。
                        PlanTitle = dvPlan(0)("PlanTitle")   ''获取到要执行检查的优惠方案的名称
                        If dvPlan(0)("TypeID") = 1 Then  '1:委托式优惠
                            ContrastPlan_1(dvPlan, dtFID.Rows(k)("FID"))
                        ElseIf dvPlan(0)("TypeID") = 2 Then  '2  交易式优惠
                            ContrastPlan_2(dvPlan, dtFID.Rows(k)("FID"), PID)

                        End If
                        If PlayPlan Then  '销售表是否需要显示出来，要求用户确认确认。
                            Dim planConfirm As New frmPlanConfirm
                            planConfirm.Text = PlanTitle & "-销售方案确认"
                            planConfirm.dt = Saledt
                            planConfirm.StartPosition = FormStartPosition.CenterScreen
                            planConfirm.ShowDialog()
                            If planConfirm.IsConfirm Then  '如果选择了执行计划，标记UsePlan标识，同时生成一个saleDT的副本供外部所用
                                UsePlan = True
                                ' After a confirmed plan, the baseline moves forward, so a later
                                ' rejection only undoes that later plan.
                                OldSaledt = Saledt.Copy()
                            Else
                                Saledt = OldSaledt.Copy()  '如果用户选择了不执行方案，则恢复到原始的数据表
                            End If
                            planConfirm.Dispose()

                        End If
                    Next
                End If
            End If
        Next
    End Sub

    '检查委托式优惠计划
    Private Sub ContrastPlan_1(ByVal dv As DataView, ByVal FID As Long)

        '计划捆绑的药品PID
        Dim PID As Long = dv(0)("PID")
        ' Single precision is used for the running quantity of the bundled product across all its
        ' sales rows.
        Dim PQuantity As Single
        '从销售表中过滤出优惠计划中，涉及的商品所有的相关行，统计优惠商品的销售数量
        Dim dvSale As DataView = Saledt.Copy.DefaultView

        dvSale.RowFilter = "PID=" & PID
        '当把优惠的商品同时多个价格项时，为了避免冲突，不检查。
        If dvSale.Count > 1 AndAlso dvSale.ToTable(True, "Price").Rows.Count > 1 Then
            Exit Sub
        End If
        Dim SalePrice As Double = dvSale(0)("Price")  '优惠药品的当前从产品目录中得到的正常价格。
        ' Example: Quantity sums of 2 and 1 give 3. Plan rows need 3, 2 and 1 in turn. The count
        ' drops by one after each row, so all three rows split off one unit each.
        PQuantity = Saledt.Compute("sum(Quantity)", "PID=" & PID)

        For i As Integer = 0 To dv.Count - 1  '从最优惠的折扣开始排序检查
            '判断数量是不是满足优惠方案。
            If PQuantity >= dv(i)("Quantity") Then  '当数量满足优惠条件时，只可能是赠送的商品，或是打折。
                If dv(i)("SalePrice") <> 0 Then  '按价格优惠
                    SplitSale(PID, dv(i)("SalePrice"), FID)
                ElseIf dv(i)("SaleRebate") <> 0 Then  '按折扣优惠
                    ' SaleRebate is read as tenths. For example, a price of 20 with a rebate of 8
                    ' gives 16.
                    SplitSale(PID, SalePrice * dv(i)("SaleRebate") / 10, FID)
                End If
            End If
            PQuantity -= 1 '在检查了一个计划后，计算出优惠剩下的数据，用于继续检查剩下的优惠计划。
        Next
    End Sub


    '检查交易式优惠计划  
    'dv  交易式优惠的所有项，包括加赠的和特价的。
    'FID 方案的ID
    '优惠药品的ID
    Private Sub ContrastPlan_2(ByVal dv As DataView, ByVal FID As Long, ByVal PID As Long)
        Dim MeetAll As Boolean = False
        Dim MetPIDs As String = ""  '满足条件的商品，全部满足时才标记为已检查
        ' Rows with SalePrice 1 are treated as purchase requirements and rows with SalePrice 0 as
        ' gifts. The caller's view keeps this filter after the method returns.
        dv.RowFilter = "SalePrice=1 and FID=" & FID
        '需要市区满足赠送药品数量的所有数量
        For k As Integer = 0 To dv.Count - 1
            MeetAll = False
            Dim PQuantity As Single = 0
            '判断数量是不是满足优惠方案。
            If dv(k)("PID") = PID Or Not PIDs.Contains("," & dv(k)("PID") & ",") Then '当商品是当前的正在搜索的PID的时候，或者从来没有读取过的商品都必须进行检查，是不是满足购买的条件，没有满足，才用查库存。
                ' Only lines not yet tied to a plan count, using IsNull(FID,0)=0. A product
                ' already in PIDs that is not the current PID keeps a quantity of 0.
                Dim SumQuantity As Object = Saledt.Compute("sum(Quantity)", "PID=" & dv(k)("PID") & " and isNull(FID,0)=0")
                If Not IsDBNull(SumQuantity) Then
                    PQuantity = SumQuantity
                End If
            End If
            If PQuantity >= dv(k)("Quantity") Then
                MetPIDs &= dv(k)("PID") & ","
                MeetAll = True
            Else
                ' The loop stops at the first unmet requirement. MeetAll therefore ends True only
                ' if every requirement row was met.
                Exit For
            End If
        Next
        '需要满足赠送药品的购买数量
        If MeetAll Then '全部满足赠送条件
            ' The products that met the requirements are added to PIDs, so CheckPlan's outer loop
            ' does not check them again.
            PIDs &= MetPIDs '标记已经检查过的商品
            dv.RowFilter = "SalePrice=0 and FID=" & FID   '目的：撑出需要增加赠品的数量，就是dv.Count值
            For J As Integer = 0 To dv.Count - 1
                AddSale(dv(J)("PID"), dv(J)("Quantity"), FID)
            Next
        End If
    End Sub



    Private Sub AddSale(ByVal PID As Long, ByVal Quantity As Double, ByVal FID As Long)
        Dim sql As String
        sql = "
        SELECT  CASE RetailUnitRate
                  WHEN 1 THEN BaseUnit
                  ELSE RetailUnit
                END AS RUnit,p2.ProductPrice AS Price,i.Inv,NBYB_YBTypeID AS Medicare
        FROM    Level5Products L
                LEFT JOIN (SELECT DISTINCT
                                    pID,ProductPrice
                           FROM     ProductPrices
                           WHERE    PriceTypeID = @PriceTypeID) p2 ON L.PID = p2.pID
                LEFT JOIN (SELECT   PID,SUM(Quantity) AS Inv
                           FROM     Inventory
                           WHERE    WarehouseID =@WarehouseID
                           GROUP BY PID
                           HAVING   SUM(Quantity) <> 0) i ON L.PID = i.PID
        WHERE   Inv <> 0
                AND L.PID = @PID"
        Dim plist As New List(Of SqlParameter)
        plist.Add(GetSqlParameter("PriceTypeID", SqlDbType.Int, PriceTypeID))
        plist.Add(GetSqlParameter("WarehouseID", SqlDbType.Int, WarehouseID))
        plist.Add(GetSqlParameter("PID", SqlDbType.Int, PID))
        ' The query returns a row only when the product has nonzero stock in WarehouseID. It also
        ' returns the price for PriceTypeID and the retail unit, which is BaseUnit when
        ' RetailUnitRate is 1.
        Dim dt As DataTable = GetDataTableBySQL(sql, plist)
        If dt.Rows.Count = 0 Then '不存在赠送的商品
            ShowErr(PlanTitle & "-不存在赠送的商品，请检查销售方案！")
            Exit Sub
        End If
        If dt.Rows(0)("Inv") < Quantity Then
            ShowErr(PlanTitle & "-赠送的商品库存不足！")
            Exit Sub
        End If


        Dim hasAdd As Boolean = False
        Dim drSelected As DataRow = Nothing

        ' The event handler receives drSelected by reference and fills in the chosen batch row. If
        ' it leaves the row as Nothing, no batch was chosen.
        RaiseEvent popbatch(PID, drSelected, PlanTitle)
        If drSelected IsNot Nothing Then
            Dim newr = Saledt.NewRow()
            newr("PName") = drSelected("PName")
            newr("Model") = drSelected("Model")
            newr("FromPlace") = drSelected("FromPlace")
            newr("BaseUnit") = dt.Rows(0)("RUnit")
            newr("RPrice") = Format(dt.Rows(0)("Price"), "0.00##")
            ' Gift rows carry a token price of 0.01, with the normal price kept in RPrice.
            newr("Price") = Format(0.01, "0.00")
            newr("Medicare") = dt.Rows(0)("Medicare")
            newr("PID") = PID
            newr("Batch") = drSelected("Batch")
            newr("InvPrice") = drSelected("InPrice")
            newr("TaxInPrice") = Format(drSelected("TaxInPrice"), "0.00")
            newr("ExpiryDate") = drSelected("ExpiryDate")
            newr("FID") = FID
            If drSelected("Quantity") >= Quantity Then
                newr("Quantity") = Quantity
                newr("Taxtotal") = Format(0.01 * Quantity, "0.00##")
                Saledt.Rows.Add(newr)
            Else
                newr("Quantity") = drSelected("Quantity")
                newr("Taxtotal") = Format(0.01 * drSelected("Quantity"), "0.00##")
                ' Example: if 5 are needed and the batch holds 3, a row with 3 units and a total
                ' of 0.03 is added. The remaining 2 go to the recursive call if the user agrees.
                Quantity -= drSelected("Quantity")
                Saledt.Rows.Add(newr)
                If ShowAsk(PlanTitle & "-当前选择赠品批号，数量不足，是否继续选择其他批号") Then
                    AddSale(PID, Quantity, FID)
                End If
            End If
            hasAdd = True
        End If
        If Not hasAdd Then
            If ShowAsk(PlanTitle & "-未选择赠送的商品，是否继续选择？") Then
                AddSale(PID, Quantity, FID)
            End If
        Else
            ' PlayPlan is set only when at least one gift row was added in this call.
            PlayPlan = True
        End If
    End Sub

    '拆分销售数量，调整销售数量和增加特价销售项目
    Private Sub SplitSale(ByVal PID As Long, ByVal NewPrice As Double, ByVal FID As Long)
        Dim hasSplit As Boolean = False
        For i As Integer = 0 To Saledt.Rows.Count - 1
            ' CNull3 decides which rows are not yet tied to a plan. Only such a row with more than
            ' one unit can be split, because the original row must keep at least one unit.
            If CNull3(Saledt.Rows(i)("FID"), 0) = 0 And Saledt.Rows(i)("PID") = PID And Saledt.Rows(i)("Quantity") > 1 Then
                Saledt.Rows(i)("Quantity") -= 1
                ' Example: a row of 5 units at a price of 10 becomes 4 units with a total of
                ' 40.00, and a copy of 1 unit at NewPrice is added under this FID.
                Saledt.Rows(i)("TaxTotal") = Format(Saledt.Rows(i)("Quantity") * Saledt.Rows(i)("Price"), "0.00##")
                Dim newr = Saledt.NewRow
                newr.ItemArray = Saledt.Rows(i).ItemArray.Clone()
                newr("Quantity") = 1
                newr("Price") = NewPrice
                newr("TaxTotal") = NewPrice
                newr("FID") = FID
                Saledt.Rows.Add(newr)
                hasSplit = True
                Exit For
            End If
        Next
        If Not hasSplit Then
            ShowErr(PlanTitle & "-优惠方案时拆分数量发生不可以预见的错误，请联系管理员处理。")
            Exit Sub
        End If
        PlayPlan = True
    End Sub

    '获取所有启用的优惠计划
    Public Function GetPlanData() As DataTable
        Dim sql As String
        Dim plist As New List(Of SqlParameter)
        ' Plans are filtered by StoreID, by Status 0, and by whether today falls in the plan's
        ' date range. The dates are compared as yyyy-mm-dd strings, using convert style 120.
        sql = "
SELECT s.PlanTitle, s.FID,s.TypeID,sd.PID,sd.SalePrice,sd.SaleRebate,sd.Quantity,sd.SaleOrder
FROM    dbo.SalePlan s
		JOIN dbo.SalePlanDetail sd ON sd.FID = s.FID
WHERE   s.StoreID=@StoreID
       ANd  s.Status = 0
        AND s.BeginDate <= CONVERT(NVARCHAR(10),GETDATE(),120)
        AND s.EndDate >= CONVERT(NVARCHAR(10),GETDATE(),120) order by s.SystemDate,s.FID,sd.SaleOrder"
        plist.Add(GetSqlParameter("StoreID", SqlDbType.Int, StoreID))
        Return GetDataTableBySQL(sql, plist)
    End Function

    Public Function GetPlanTitle(ByVal FID As Long) As String
        Dim sql As String = "SELECT PlanTitle FROM dbo.SalePlan WHERE FID=@FID "
        Dim plist As New List(Of SqlParameter)
        plist.Add(GetSqlParameter("FID", SqlDbType.Int, FID))
        ' Returns the first column of the first row as an Object, so the conversion to String
        ' happens here.
        Return GetDataScalarBySQL(sql, plist)
    End Function

    Public Sub UpdateProductStatus(ByVal FID As Long)
        Dim sql As String
        ' The first statement clears the marker on every product in the plan. The second sets '√'
        ' only if the plan is active today, and only on products whose detail row has a nonzero
        ' SaleOrder, or a SaleOrder of 0 with a nonzero SalePrice.
        sql = "UPDATE  dbo.Level5Products
SET     OldPCode5 = '' WHERE pID IN (SELECT PID FROM SalePlanDetail WHERE FID=@FID);
UPDATE  dbo.Level5Products
SET     OldPCode5 = '√'
WHERE   PID IN (
        SELECT DISTINCT
                PID
        FROM    dbo.SalePlanDetail
        WHERE   (SaleOrder <> 0
                 OR (SaleOrder = 0
                     AND SalePrice <> 0
                    )
                )
                AND fid IN (
                SELECT  fid
                FROM    dbo.SalePlan
                WHERE   BeginDate <= CONVERT(NVARCHAR(10),GETDATE(),120)
                        AND EndDate >= CONVERT(NVARCHAR(10),GETDATE(),120)
                        AND Status = 0 AND FID=@FID))"
        Dim plist As New List(Of SqlParameter)
        plist.Add(GetSqlParameter("FID", SqlDbType.Int, FID))
        ExecBySQL(sql, plist)
    End Sub

    ''' <summary>
    ''' The handler signature lets AddSale receive a batch row back through the ByRef dr parameter.
    ''' </summary>
    Public Delegate Sub TransfDelegate(ByVal PID As Long, ByRef dr As DataRow, ByVal Title As String)

End Class
