-- SaleLimit_Get: sale-limit links of a store and kind; FunType 1 clients of @PID, 2 products of @ClientID, 4 all linked clients, 5 all linked products (one result set holding both shapes' columns, the other shape's NULL) (stand-in procedure, SQLite dialect)
-- params: @FunType int = 0, @ClientID int = 0, @PID int = 0, @StoreID int = 0, @TypeID int = 1
SELECT c.ClientCode, c.ClientName, p.PCode, p.PName, p.Model, p.FromPlace, 0 AS flg, c.ClientID, p.PID
FROM (SELECT DISTINCT CASE WHEN @FunType IN (1, 4) THEN ClientID END AS ClientID,
                      CASE WHEN @FunType IN (2, 5) THEN PID END AS PID
      FROM SaleLimits
      WHERE StoreID = @StoreID AND TypeID = @TypeID AND @FunType IN (1, 2, 4, 5)
        AND (@FunType <> 1 OR PID = @PID) AND (@FunType <> 2 OR ClientID = @ClientID)) s
LEFT JOIN Clients c ON c.ClientID = s.ClientID
LEFT JOIN Products p ON p.PID = s.PID
ORDER BY c.ClientCode, p.PCode;
