-- Task_StepTask_Get: the steps of task @TaskID (the tasks whose RelatedID is @TaskID; 0 = the top-level tasks) (stand-in procedure, SQLite dialect)
-- params: @TaskID int = 0
SELECT f.TaskName, t.TaskTypeName, f.BeginDate, f.EndDate, f.DelayTime, f.Note, f.TaskID
FROM Task_Form f LEFT JOIN TaskTypes t ON t.TaskTypeID = f.TaskTypeID
WHERE f.RelatedID = @TaskID
ORDER BY f.TaskCode, f.TaskID;
