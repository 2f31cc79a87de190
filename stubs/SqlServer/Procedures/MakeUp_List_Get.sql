-- MakeUp_List_Get: lists a store's price-difference documents (FormTypeID 110) by date, supplier, product and number (stand-in procedure, SQLite dialect)
-- params: @StartDate datetime = NULL, @EndDate datetime = NULL, @StoreID int = 0, @ClientCode nvarchar(50) = '', @PCode nvarchar(50) = '', @FormNumber nvarchar(50) = ''
SELECT c.ClientCode, c.ClientName, f.FormNumber, u.UserName, f.SystemDate, f.PurDate, pt.PayTypeName, f.TaxSum, rt.RuleTypeName, f.Note, f.FID
FROM MakeUp_Form f JOIN Clients c ON c.ClientID = f.ClientID
LEFT JOIN Users u ON u.UserID = f.CreatorID
LEFT JOIN PayTypes pt ON pt.PayTypeID = f.PayTypeID
LEFT JOIN RuleTypes rt ON rt.RuleTypeID = f.RuleType
WHERE f.FormTypeID = 110 AND f.StoreID = @StoreID
AND (@StartDate IS NULL OR substr(f.SystemDate, 1, 10) >= substr(@StartDate, 1, 10))
AND (@EndDate IS NULL OR substr(f.SystemDate, 1, 10) <= substr(@EndDate, 1, 10))
AND (IFNULL(@ClientCode, '') = '' OR c.ClientCode LIKE @ClientCode || '%' OR c.ClientName LIKE '%' || @ClientCode || '%')
AND (IFNULL(@FormNumber, '') = '' OR CAST(f.FormNumber AS TEXT) LIKE '%' || @FormNumber || '%')
AND (IFNULL(@PCode, '') = '' OR EXISTS (SELECT 1 FROM MakeUp_Detail d JOIN Products p ON p.PID = d.PID WHERE d.FID = f.FID
     AND (p.PCode LIKE @PCode || '%' OR p.PName LIKE '%' || @PCode || '%')))
ORDER BY f.FID;
