-- Stand-in seed of the local database (catalog BzLocal) for the SQL Server stand-in: sample data, not the real product's.
-- Ids refer to the main database (seed-main.sql): product 2, supplier 2, users 1 and 3.
INSERT INTO Product_Thing (ID, PID, ClientID, CreatorID, Things, NoteDate, ExpiryDate, IsWarn, IsOver, WarnCycle, ExecutorName, LastExecutDate, LastExecutID, LastTaxTotal, Status) VALUES
 (1,2,2,1,'布洛芬到货后通知国药结算','2026-12-03 00:00:00.000','2027-01-15 00:00:00.000',1,0,3,'李四','2026-12-08 00:00:00.000',3,0,0);
INSERT INTO Product_Thing_Detail (FID, ExecutType, ExecutDate, SystemDate, TaxTotal, TaxNumber, PayMode, CreatorID, UpdateID, Note) VALUES
 (1,1,'2026-12-08 00:00:00.000','2026-12-08 09:45:00.000',0,'','',3,NULL,'已电话通知');
