-- Task_Get: tasks whose name or code contains @TaskName, for a picker (stand-in procedure, SQLite dialect)
-- params: @TaskName nvarchar(100) = ''
SELECT f.TaskCode, f.TaskName, t.TaskTypeName, f.BeginDate, f.EndDate, f.TaskID
FROM Task_Form f LEFT JOIN TaskTypes t ON t.TaskTypeID = f.TaskTypeID
WHERE f.TaskName LIKE '%' || @TaskName || '%' OR f.TaskCode LIKE '%' || @TaskName || '%'
ORDER BY f.TaskCode, f.TaskID;
