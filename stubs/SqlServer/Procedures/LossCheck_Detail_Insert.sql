-- LossCheck_Detail_Insert: inserts one line of a loss-check document or its reversal and returns its DetailID (stand-in procedure, SQLite dialect)
-- params: @DetailID int = 0 OUTPUT, @FID int = 0, @PBID int = 0, @RelatedID int = 0, @TaxTotal money = 0, @NoTaxTotal money = 0, @SubNote nvarchar(50) = '', @bReverse tinyint = 0
INSERT INTO LossCheck_Detail (FID, PBID, RelatedID, TaxTotal, NoTaxTotal, SubNote, bReverse)
VALUES (@FID, @PBID, @RelatedID, @TaxTotal, @NoTaxTotal, @SubNote, @bReverse);
SELECT last_insert_rowid() AS "@DetailID";
