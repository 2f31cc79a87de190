-- sp_GetPrintDetail: header (set 0) and lines (set 1) of document @TID for the print type whose template is @PTypeID: 55 price-difference document, 56 receipt, 57 loss check (stand-in procedure, SQLite dialect)
-- params: @PTypeID int = 0, @TID int = 0, @UserName nvarchar(50) = '', @PrintID int = 0
SELECT printID AS "@PrintID" FROM RPT_PrintTemplate WHERE TID = @PTypeID;
SELECT f.FormNumber, c.ClientCode, c.ClientName, f.SystemDate, f.PurDate, u.UserName, pt.PayTypeName, f.TaxSum, f.NoTaxSum, f.Note, @UserName AS PrintUser
FROM MakeUp_Form f JOIN Clients c ON c.ClientID = f.ClientID LEFT JOIN Users u ON u.UserID = f.CreatorID LEFT JOIN PayTypes pt ON pt.PayTypeID = f.PayTypeID
WHERE f.FID = @TID AND @PrintID IN (55, 56)
UNION ALL
SELECT f.FormNumber, c.ClientCode, c.ClientName, f.SystemDate, f.PayDate, u.UserName, pt.PayTypeName, f.TaxSum, f.NoTaxSum, '', @UserName
FROM LossCheck_Form f JOIN Clients c ON c.ClientID = f.ClientID LEFT JOIN Users u ON u.UserID = f.CreatorID LEFT JOIN PayTypes pt ON pt.PayTypeID = f.PayTypeID
WHERE f.FID = @TID AND @PrintID = 57;
SELECT m.FormNumber AS RelatedNumber, p.PCode, p.PName, p.Model, p.FromPlace, p.BaseUnit, p.UnitType, d.Quantity, d.TaxPrice, d.TaxTotal, d.NoTaxTotal, d.SubNote, d.bReverse
FROM MakeUp_Detail d LEFT JOIN MakeUp_Form m ON m.FID = d.RelatedID AND @PrintID = 56 LEFT JOIN Products p ON p.PID = d.PID
WHERE d.FID = @TID AND @PrintID IN (55, 56)
UNION ALL
SELECT s.FormNumber, p.PCode, p.PName, p.Model, p.FromPlace, p.BaseUnit, p.UnitType, sd.Quantity2 - sd.Quantity, cp.CostPrice, d.TaxTotal, d.NoTaxTotal, d.SubNote, d.bReverse
FROM LossCheck_Detail d JOIN StockDetail sd ON sd.DetailID = d.RelatedID JOIN Stock s ON s.StockID = sd.StockID JOIN CostPrices cp ON cp.CostID = sd.CostID
JOIN ProductBatches pb ON pb.PBID = d.PBID JOIN Products p ON p.PID = pb.PID
WHERE d.FID = @TID AND @PrintID = 57
ORDER BY 1, 2;
