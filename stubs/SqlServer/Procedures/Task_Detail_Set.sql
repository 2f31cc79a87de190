-- Task_Detail_Set: saves a progress record of task @TaskID (new when @DetailID = 0, SystemDate now), starts the task (BeginDate) if not started and finishes it (Status 9) when @CompleteTask = 1; @ret is '' or why it was refused (a finished task) (stand-in procedure, SQLite dialect)
-- params: @DetailID int = 0, @TaskID int = 0, @Note nvarchar(4000) = '', @Progress int = 0, @UserID int = 0, @FileName nvarchar(255) = '', @CompleteTask tinyint = 0, @ret nvarchar(50) = '' OUTPUT
SELECT '' AS "@ret";
SELECT '该任务已经完结无法修改！' AS "@ret" FROM Task_Form WHERE TaskID = @TaskID AND Status = 9;
INSERT INTO Task_Detail (TaskID, Note, Progress, UserID, SystemDate, FileName, Status)
SELECT @TaskID, @Note, @Progress, @UserID, strftime('%Y-%m-%d %H:%M:%f', 'now', 'localtime'), ifnull(@FileName, ''), 0 WHERE @DetailID = 0 AND @ret = '';
UPDATE Task_Detail SET Note = @Note, Progress = @Progress, UserID = @UserID, FileName = ifnull(@FileName, '') WHERE DetailID = @DetailID AND @DetailID <> 0 AND @ret = '';
UPDATE Task_Form SET BeginDate = strftime('%Y-%m-%d %H:%M:%f', 'now', 'localtime') WHERE TaskID = @TaskID AND BeginDate IS NULL AND @ret = '';
UPDATE Task_Form SET Status = 9 WHERE TaskID = @TaskID AND @CompleteTask = 1 AND @ret = '';
