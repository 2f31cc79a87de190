-- LossCheck_Form_Insert: inserts a loss-check header and returns its FID and a new FormNumber (yyyyMMdd + 4-digit sequence) (stand-in procedure, SQLite dialect)
-- params: @FormTypeID int = 111, @RelatedFID int = 0, @StoreID int = 0, @ClientID int = 0, @SystemDate datetime = NULL, @SystemTime datetime = NULL, @CreatorID int = 0, @PayTypeID int = 0, @PayDate datetime = NULL, @TaxSum money = 0, @NoTaxSum money = 0, @FID int = 0 OUTPUT, @FormNumber bigint = 0 OUTPUT
SELECT COALESCE(MAX(FormNumber), CAST(strftime('%Y%m%d', 'now', 'localtime') AS INTEGER) * 10000) + 1 AS "@FormNumber"
  FROM LossCheck_Form WHERE FormNumber / 10000 = CAST(strftime('%Y%m%d', 'now', 'localtime') AS INTEGER);
INSERT INTO LossCheck_Form (FormNumber, FormTypeID, RelatedFID, StoreID, ClientID, PayTypeID, PayDate, SystemDate, SystemTime, CreatorID, TaxSum, NoTaxSum)
  VALUES (@FormNumber, @FormTypeID, @RelatedFID, @StoreID, @ClientID, @PayTypeID, @PayDate,
    COALESCE(@SystemDate, strftime('%Y-%m-%d 00:00:00.000', 'now', 'localtime')), COALESCE(@SystemTime, strftime('%Y-%m-%d %H:%M:%f', 'now', 'localtime')),
    @CreatorID, @TaxSum, @NoTaxSum);
SELECT last_insert_rowid() AS "@FID";
