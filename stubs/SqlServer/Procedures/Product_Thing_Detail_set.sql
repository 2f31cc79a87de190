-- Product_Thing_Detail_set: saves an execution record of note @FID, a new one when @DetailID = 0 (SystemDate now), else updates it; then sets the note's last execution (date, recorder, amount) from its latest record (stand-in procedure, SQLite dialect)
-- params: @DetailID int = 0, @FID int = 0, @ExecutType tinyint = 0, @ExecutDate datetime = NULL, @TaxTotal money = 0, @TaxNumber nvarchar(225) = '', @PayMode nvarchar(50) = '', @CreatorID int = 0, @UpdateID int = 0, @Note nvarchar(4000) = ''
INSERT INTO Product_Thing_Detail (FID, ExecutType, ExecutDate, SystemDate, TaxTotal, TaxNumber, PayMode, CreatorID, Note)
SELECT @FID, @ExecutType, @ExecutDate, strftime('%Y-%m-%d %H:%M:%f', 'now', 'localtime'), @TaxTotal, @TaxNumber, @PayMode, @CreatorID, @Note
WHERE @DetailID = 0;
UPDATE Product_Thing_Detail SET ExecutType = @ExecutType, ExecutDate = @ExecutDate, TaxTotal = @TaxTotal, TaxNumber = @TaxNumber,
  PayMode = @PayMode, UpdateID = @UpdateID, Note = @Note
WHERE DetailID = @DetailID AND @DetailID <> 0;
UPDATE Product_Thing SET
  LastExecutDate = (SELECT ExecutDate FROM Product_Thing_Detail WHERE FID = @FID ORDER BY ExecutDate DESC, DetailID DESC LIMIT 1),
  LastExecutID = (SELECT CreatorID FROM Product_Thing_Detail WHERE FID = @FID ORDER BY ExecutDate DESC, DetailID DESC LIMIT 1),
  LastTaxTotal = (SELECT TaxTotal FROM Product_Thing_Detail WHERE FID = @FID ORDER BY ExecutDate DESC, DetailID DESC LIMIT 1)
WHERE ID = @FID;
