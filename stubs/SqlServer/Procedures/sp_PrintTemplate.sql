-- sp_PrintTemplate: stores the report designer's saved template for template @TID in RPT_PrintTemplate (stand-in procedure, SQLite dialect)
-- params: @TID int = 0, @Template image = NULL
UPDATE RPT_PrintTemplate SET Template = @Template WHERE TID = @TID;
