-- PutOn_Track_Get: vending-machine track stock with the product and batch shelved on it; @NoEqual=1 keeps tracks whose count differs from the shelved quantity (stand-in procedure, SQLite dialect)
-- params: @PCode nvarchar(50) = '', @Batch nvarchar(50) = '', @NoEqual tinyint = 0
SELECT v.tname, v.productName, v.count, v.matname, v.name, v.serial, l.PName, l.Model, l.FromPlace, l.Alias,
       b.Batch, b.ExpiryDate, v.Quantity, 0 AS flg, v.PID, v.PBID
FROM VendingTrackStock v
LEFT JOIN Level5Products l ON l.PID = v.PID
LEFT JOIN ProductBatches b ON b.PBID = v.PBID
WHERE (IFNULL(@PCode, '') = '' OR l.PCode5 LIKE @PCode || '%' OR l.PName LIKE '%' || @PCode || '%' OR l.PYName LIKE '%' || @PCode || '%')
  AND (IFNULL(@Batch, '') = '' OR b.Batch LIKE @Batch || '%')
  AND (IFNULL(@NoEqual, 0) = 0 OR v.count <> v.Quantity)
ORDER BY v.matname, v.tname;
