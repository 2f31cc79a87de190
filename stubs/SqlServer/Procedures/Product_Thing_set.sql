-- Product_Thing_set: saves a product note, a new one when @ID = 0 (creator @UserID, Status 0), else updates note @ID (UpdateID, UpdateDate); @ClientID 0 = none (stand-in procedure, SQLite dialect)
-- params: @PID int = 0, @ID int = 0, @NoteDate datetime = NULL, @Things nvarchar(4000) = '', @IsWarn bit = 0, @IsOver bit = 0, @ExecutorName nvarchar(50) = '', @ClientID int = 0, @UserID int = 0, @ExpiryDate datetime = NULL, @WarnCycle tinyint = 0
INSERT INTO Product_Thing (PID, ClientID, CreatorID, Things, NoteDate, ExpiryDate, IsWarn, IsOver, WarnCycle, ExecutorName, LastTaxTotal, Status)
SELECT @PID, nullif(@ClientID, 0), @UserID, @Things, @NoteDate, @ExpiryDate, @IsWarn, @IsOver, @WarnCycle, @ExecutorName, 0, 0 WHERE @ID = 0;
UPDATE Product_Thing SET PID = @PID, ClientID = nullif(@ClientID, 0), Things = @Things, NoteDate = @NoteDate, ExpiryDate = @ExpiryDate,
  IsWarn = @IsWarn, IsOver = @IsOver, WarnCycle = @WarnCycle, ExecutorName = @ExecutorName, UpdateID = @UserID,
  UpdateDate = strftime('%Y-%m-%d %H:%M:%f', 'now', 'localtime')
WHERE ID = @ID AND @ID <> 0;
