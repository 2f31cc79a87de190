-- Stand-in schema of the local database (catalog BzLocal) for the SQL Server stand-in: not the real product's schema.
-- Product notes kept locally: the same columns as in schema-main.sql; rows hold ids only (names come from the main database).
-- SQLite DDL with SQL Server type names; text COLLATE NOCASE; datetime as TEXT 'yyyy-MM-dd HH:mm:ss.fff'.
CREATE TABLE Product_Thing (ID INTEGER PRIMARY KEY AUTOINCREMENT, PID int DEFAULT 0, ClientID int, CreatorID int DEFAULT 0,
  Things nvarchar(4000) COLLATE NOCASE DEFAULT '', NoteDate datetime, ExpiryDate datetime, IsWarn bit DEFAULT 0,
  IsOver bit DEFAULT 0, WarnCycle tinyint DEFAULT 0, ExecutorName nvarchar(50) COLLATE NOCASE DEFAULT '',
  LastExecutDate datetime, LastExecutID int, LastTaxTotal money DEFAULT 0, Status int DEFAULT 0,
  UpdateID int, UpdateDate datetime);
CREATE TABLE Product_Thing_Detail (DetailID INTEGER PRIMARY KEY AUTOINCREMENT, FID int, ExecutType tinyint DEFAULT 0,
  ExecutDate datetime, SystemDate datetime, TaxTotal money DEFAULT 0, TaxNumber nvarchar(225) COLLATE NOCASE DEFAULT '',
  PayMode nvarchar(50) COLLATE NOCASE DEFAULT '', CreatorID int DEFAULT 0, UpdateID int,
  Note nvarchar(4000) COLLATE NOCASE DEFAULT '');
