-- LossCheckList_Get: lists a store's loss-check documents by date, supplier, number and a line's product (stand-in procedure, SQLite dialect)
-- params: @StartDate datetime = NULL, @EndDate datetime = NULL, @StoreID int = 0, @ClientCode nvarchar(50) = '', @FormNumber nvarchar(50) = '', @PCode nvarchar(50) = ''
SELECT c.ClientCode, c.ClientName, f.FormNumber, u.UserName, f.SystemDate, f.PayDate, pt.PayTypeName, f.TaxSum, f.FID
FROM LossCheck_Form f JOIN Clients c ON c.ClientID = f.ClientID
LEFT JOIN Users u ON u.UserID = f.CreatorID
LEFT JOIN PayTypes pt ON pt.PayTypeID = f.PayTypeID
WHERE f.StoreID = @StoreID
AND (@StartDate IS NULL OR substr(f.SystemDate, 1, 10) >= substr(@StartDate, 1, 10))
AND (@EndDate IS NULL OR substr(f.SystemDate, 1, 10) <= substr(@EndDate, 1, 10))
AND (IFNULL(@ClientCode, '') = '' OR c.ClientCode LIKE @ClientCode || '%' OR c.ClientName LIKE '%' || @ClientCode || '%')
AND (IFNULL(@FormNumber, '') = '' OR CAST(f.FormNumber AS TEXT) LIKE '%' || @FormNumber || '%')
AND (IFNULL(@PCode, '') = '' OR EXISTS (SELECT 1 FROM LossCheck_Detail d JOIN ProductBatches pb ON pb.PBID = d.PBID JOIN Products p ON p.PID = pb.PID
     WHERE d.FID = f.FID AND (p.PCode LIKE @PCode || '%' OR p.PName LIKE '%' || @PCode || '%')))
ORDER BY f.FID;
