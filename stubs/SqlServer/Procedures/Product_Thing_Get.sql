-- Product_Thing_Get: product notes with their product, client and last recorder (by @ID, by @PID, or the filtered list) and the warn-cycle choices (stand-in procedure, SQLite dialect)
-- params: @PCode nvarchar(50) = '', @ExecutorName nvarchar(50) = '', @IsOver int = NULL, @Status int = NULL, @PID int = 0, @ID int = 0
SELECT p.PCode, p.PName, p.Model, p.FromPlace, t.Things, t.ExpiryDate, t.IsWarn, t.WarnCycle, t.IsOver, t.ExecutorName,
  t.LastExecutDate, u.UserName AS LastExecutName, t.LastTaxTotal, t.NoteDate, t.ID, t.PID, t.ClientID, c.ClientName
FROM Product_Thing t JOIN Products p ON p.PID = t.PID
  LEFT JOIN Clients c ON c.ClientID = t.ClientID LEFT JOIN Users u ON u.UserID = t.LastExecutID
WHERE (@ID = 0 OR t.ID = @ID) AND (@PID = 0 OR t.PID = @PID)
  AND (@ID <> 0 OR @PID <> 0 OR ((@PCode = '' OR p.PCode LIKE @PCode || '%' OR p.PName LIKE '%' || @PCode || '%' OR p.PYName LIKE '%' || @PCode || '%')
    AND t.ExecutorName LIKE '%' || @ExecutorName || '%' AND (@IsOver IS NULL OR t.IsOver = @IsOver) AND (@Status IS NULL OR t.Status = @Status)))
ORDER BY t.Status, t.NoteDate DESC, t.ID DESC;
SELECT OpName, OpValue FROM Option_Text WHERE OpTypeID = 7 ORDER BY OpValue;
