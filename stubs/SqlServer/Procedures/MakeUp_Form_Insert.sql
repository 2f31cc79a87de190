-- MakeUp_Form_Insert: inserts a price-difference document, reversal or receipt header and returns its FID and a new number yyyyMMdd#### (stand-in procedure, SQLite dialect)
-- params: @FormTypeID int = 110, @RelatedFID int = 0, @StoreID int = 0, @ClientID int = 0, @SystemDate datetime = NULL, @SystemTime datetime = NULL, @CreatorID int = 0, @PurDate datetime = NULL, @RuleType int = 0, @PayTypeID int = 0, @TaxSum money = 0, @NoTaxSum money = 0, @Note nvarchar(500) = '', @FID int = 0 OUTPUT, @FormNumber bigint = 0 OUTPUT
SELECT CAST(strftime('%Y%m%d', IFNULL(@SystemTime, 'now')) AS INTEGER) * 10000 AS "@FormNumber";
SELECT IFNULL((SELECT MAX(FormNumber) FROM MakeUp_Form WHERE FormNumber / 10000 = @FormNumber / 10000), @FormNumber) + 1 AS "@FormNumber";
INSERT INTO MakeUp_Form (FormNumber, FormTypeID, RelatedFID, StoreID, ClientID, SystemDate, SystemTime, CreatorID, PurDate, RuleType, PayTypeID, TaxSum, NoTaxSum, Note)
VALUES (@FormNumber, @FormTypeID, @RelatedFID, @StoreID, @ClientID, @SystemDate, @SystemTime, @CreatorID, @PurDate, @RuleType, @PayTypeID, @TaxSum, @NoTaxSum, @Note);
SELECT last_insert_rowid() AS "@FID";
