-- MakeUp_Detail_Insert: inserts one line of a price-difference document, reversal or receipt and returns its DetailID (stand-in procedure, SQLite dialect)
-- params: @DetailID int = 0 OUTPUT, @FID int = 0, @RelatedID int = 0, @PID int = 0, @Quantity money = 0, @Quantity2 money = 0, @NoTaxPrice money = 0, @TaxPrice money = 0, @NoTaxTotal money = 0, @TaxTotal money = 0, @SubNote nvarchar(50) = '', @bReverse tinyint = 0
INSERT INTO MakeUp_Detail (FID, RelatedID, PID, Quantity, Quantity2, NoTaxPrice, TaxPrice, NoTaxTotal, TaxTotal, SubNote, bReverse)
VALUES (@FID, @RelatedID, @PID, @Quantity, @Quantity2, @NoTaxPrice, @TaxPrice, @NoTaxTotal, @TaxTotal, @SubNote, @bReverse);
SELECT last_insert_rowid() AS "@DetailID";
