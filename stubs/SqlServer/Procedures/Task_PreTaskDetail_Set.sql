-- Task_PreTaskDetail_Set: saves a pre-task @RTaskID of task @TaskID, a new one when @DetailID = 0, else updates it (stand-in procedure, SQLite dialect)
-- params: @DetailID int = 0, @TaskID int = 0, @RTaskID int = 0, @Note nvarchar(1000) = ''
INSERT INTO Task_PreTaskDetail (TaskID, RTaskID, Note) SELECT @TaskID, @RTaskID, ifnull(@Note, '') WHERE @DetailID = 0;
UPDATE Task_PreTaskDetail SET TaskID = @TaskID, RTaskID = @RTaskID, Note = ifnull(@Note, '') WHERE DetailID = @DetailID AND @DetailID <> 0;
