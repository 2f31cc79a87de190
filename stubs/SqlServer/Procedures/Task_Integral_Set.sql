-- Task_Integral_Set: saves the points of user @UserID for task @TaskID, a new row when @DetailID = 0, else updates it (stand-in procedure, SQLite dialect)
-- params: @DetailID int = 0, @TaskID int = 0, @UserID int = 0, @Integral int = 0, @Note nvarchar(500) = '', @CreatorID int = 0
INSERT INTO Task_Integral (TaskID, UserID, Integral, Note, CreatorID) SELECT @TaskID, @UserID, @Integral, @Note, @CreatorID WHERE @DetailID = 0;
UPDATE Task_Integral SET UserID = @UserID, Integral = @Integral, Note = @Note WHERE DetailID = @DetailID AND @DetailID <> 0;
