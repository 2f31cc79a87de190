-- ServiceSouce_Get: names for the ids of the local database's rows, one result set per supplied list, in the order @PIDs (PID, PCode, PName, Model, FromPlace), @ClientIDs (ClientID, ClientName), @UserIDs and @LastExecutIDs (UserID, UserName), @ExecutTypes (OpValue, OpName); each set carries all those columns (stand-in procedure, SQLite dialect)
-- params: @PIDs nvarchar(4000) = NULL, @ClientIDs nvarchar(4000) = NULL, @UserIDs nvarchar(4000) = NULL, @LastExecutIDs nvarchar(4000) = NULL, @ExecutTypes nvarchar(4000) = NULL
DROP TABLE IF EXISTS temp.ServiceSouce;
CREATE TEMP TABLE ServiceSouce (Pos int, PID int, PCode nvarchar(20), PName nvarchar(100), Model nvarchar(50), FromPlace nvarchar(100),
  ClientID int, ClientName nvarchar(100), UserID int, UserName nvarchar(50), OpValue int, OpName nvarchar(50));
WITH RECURSIVE l(Kind, s) AS (SELECT 1, @PIDs UNION ALL SELECT 2, @ClientIDs UNION ALL SELECT 3, @UserIDs
    UNION ALL SELECT 4, @LastExecutIDs UNION ALL SELECT 5, @ExecutTypes),
  k(Kind, Pos) AS (SELECT Kind, (SELECT count(*) FROM l b WHERE b.s IS NOT NULL AND b.Kind < l.Kind) FROM l WHERE s IS NOT NULL),
  sp(Kind, Id, Rest) AS (SELECT Kind, '', s || ',' FROM l WHERE s IS NOT NULL
    UNION ALL SELECT Kind, trim(substr(Rest, 1, instr(Rest, ',') - 1)), substr(Rest, instr(Rest, ',') + 1) FROM sp WHERE Rest <> ''),
  ids(Kind, Pos, Id) AS (SELECT DISTINCT sp.Kind, k.Pos, CAST(sp.Id AS INTEGER) FROM sp JOIN k ON k.Kind = sp.Kind WHERE sp.Id <> '')
INSERT INTO temp.ServiceSouce
SELECT i.Pos, i.Id, p.PCode, p.PName, p.Model, p.FromPlace, NULL, NULL, NULL, NULL, NULL, NULL
  FROM ids i LEFT JOIN Products p ON p.PID = i.Id WHERE i.Kind = 1
UNION ALL SELECT i.Pos, NULL, NULL, NULL, NULL, NULL, i.Id, c.ClientName, NULL, NULL, NULL, NULL
  FROM ids i LEFT JOIN Clients c ON c.ClientID = i.Id WHERE i.Kind = 2
UNION ALL SELECT i.Pos, NULL, NULL, NULL, NULL, NULL, NULL, NULL, i.Id, u.UserName, NULL, NULL
  FROM ids i LEFT JOIN Users u ON u.UserID = i.Id WHERE i.Kind IN (3, 4)
UNION ALL SELECT i.Pos, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, i.Id,
    coalesce((SELECT OpName FROM Option_Text WHERE OpTypeID = 6 AND OpValue = i.Id), (SELECT OpName FROM Option_Text WHERE OpTypeID = 1 AND OpValue = i.Id))
  FROM ids i WHERE i.Kind = 5;
SELECT PID, PCode, PName, Model, FromPlace, ClientID, ClientName, UserID, UserName, OpValue, OpName FROM temp.ServiceSouce WHERE Pos = 0;
SELECT PID, PCode, PName, Model, FromPlace, ClientID, ClientName, UserID, UserName, OpValue, OpName FROM temp.ServiceSouce WHERE Pos = 1;
SELECT PID, PCode, PName, Model, FromPlace, ClientID, ClientName, UserID, UserName, OpValue, OpName FROM temp.ServiceSouce WHERE Pos = 2;
SELECT PID, PCode, PName, Model, FromPlace, ClientID, ClientName, UserID, UserName, OpValue, OpName FROM temp.ServiceSouce WHERE Pos = 3;
SELECT PID, PCode, PName, Model, FromPlace, ClientID, ClientName, UserID, UserName, OpValue, OpName FROM temp.ServiceSouce WHERE Pos = 4;
DROP TABLE temp.ServiceSouce;
