-- Product_Thing_Get: the local database's product notes, ids only (by @ID, by @PID, or the filtered list), and the warn-cycle choices (stand-in procedure, SQLite dialect)
-- params: @ExecutorName nvarchar(50) = '', @IsOver int = NULL, @Status int = NULL, @PID int = 0, @ID int = 0
SELECT ID, PID, ClientID, CreatorID, LastExecutID, Things, ExpiryDate, IsWarn, WarnCycle, IsOver, ExecutorName,
  LastExecutDate, LastTaxTotal, NoteDate
FROM Product_Thing
WHERE (@ID = 0 OR ID = @ID) AND (@PID = 0 OR PID = @PID)
  AND (@ID <> 0 OR @PID <> 0 OR (ExecutorName LIKE '%' || @ExecutorName || '%' AND (@IsOver IS NULL OR IsOver = @IsOver)
    AND (@Status IS NULL OR Status = @Status)))
ORDER BY Status, NoteDate DESC, ID DESC;
SELECT '' AS OpName, 0 AS OpValue UNION ALL SELECT '每天', 1 UNION ALL SELECT '每周', 2 UNION ALL SELECT '每月', 3
  UNION ALL SELECT '每季度', 4 UNION ALL SELECT '每半年', 5 UNION ALL SELECT '每年', 6;
