-- Task_PreTask_Get: the pre-tasks of task @TaskID with the picked task's name and dates (stand-in procedure, SQLite dialect)
-- params: @TaskID int = 0
SELECT f.TaskName, f.BeginDate, f.EndDate, f.DelayTime, d.Note, d.DetailID, d.RTaskID
FROM Task_PreTaskDetail d JOIN Task_Form f ON f.TaskID = d.RTaskID
WHERE d.TaskID = @TaskID
ORDER BY d.DetailID;
