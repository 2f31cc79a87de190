-- SaleLimit_Set: FunType 1 links a product to a client (if not yet linked), FunType 2 removes the link (stand-in procedure, SQLite dialect)
-- params: @FunType int = 0, @TypeID int = 1, @Note nvarchar(50) = '', @StoreID int = 0, @PID int = 0, @UserID int = 0, @ClientID int = 0
DELETE FROM SaleLimits
WHERE @FunType = 2 AND StoreID = @StoreID AND TypeID = @TypeID AND PID = @PID AND ClientID = @ClientID;
INSERT INTO SaleLimits (StoreID, PID, ClientID, TypeID, Note, UserID)
SELECT @StoreID, @PID, @ClientID, @TypeID, @Note, @UserID
WHERE @FunType = 1
  AND NOT EXISTS (SELECT 1 FROM SaleLimits WHERE StoreID = @StoreID AND TypeID = @TypeID AND PID = @PID AND ClientID = @ClientID);
