-- MakeUp_ReceiveList_Get: lists a store's price-difference receipts (FormTypeID 111) by date, supplier, number and the number of a document they pay (stand-in procedure, SQLite dialect)
-- params: @StartDate datetime = NULL, @EndDate datetime = NULL, @StoreID int = 0, @ClientCode nvarchar(50) = '', @FormNumber nvarchar(50) = '', @C_FormNumber nvarchar(50) = ''
SELECT c.ClientCode, c.ClientName, f.FormNumber, u.UserName, f.SystemDate, pt.PayTypeName, f.TaxSum, f.FID
FROM MakeUp_Form f JOIN Clients c ON c.ClientID = f.ClientID
LEFT JOIN Users u ON u.UserID = f.CreatorID
LEFT JOIN PayTypes pt ON pt.PayTypeID = f.PayTypeID
WHERE f.FormTypeID = 111 AND f.StoreID = @StoreID
AND (@StartDate IS NULL OR substr(f.SystemDate, 1, 10) >= substr(@StartDate, 1, 10))
AND (@EndDate IS NULL OR substr(f.SystemDate, 1, 10) <= substr(@EndDate, 1, 10))
AND (IFNULL(@ClientCode, '') = '' OR c.ClientCode LIKE @ClientCode || '%' OR c.ClientName LIKE '%' || @ClientCode || '%')
AND (IFNULL(@FormNumber, '') = '' OR CAST(f.FormNumber AS TEXT) LIKE '%' || @FormNumber || '%')
AND (IFNULL(@C_FormNumber, '') = '' OR EXISTS (SELECT 1 FROM MakeUp_Detail d JOIN MakeUp_Form m ON m.FID = d.RelatedID WHERE d.FID = f.FID
     AND CAST(m.FormNumber AS TEXT) LIKE '%' || @C_FormNumber || '%'))
ORDER BY f.FID;
