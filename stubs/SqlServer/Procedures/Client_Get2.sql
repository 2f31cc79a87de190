-- Client_Get2: customers matched by code/name/initials, client type and a quoted area list (stand-in procedure, SQLite dialect)
-- params: @ClientCode nvarchar(50) = '', @ClientTypeID int = 0, @Area nvarchar(4000) = ''''''
SELECT c.ClientCode, c.ClientName, 0 AS flg, c.ClientID
FROM Clients c
WHERE c.bCustomer = 1
  AND (@ClientCode = '' OR c.ClientCode LIKE @ClientCode || '%' OR c.ClientName LIKE '%' || @ClientCode || '%' OR c.PYName LIKE '%' || @ClientCode || '%')
  AND (IFNULL(@ClientTypeID, 0) = 0 OR c.ClientTypeID = @ClientTypeID)
  AND (IFNULL(@Area, '''''') = '''''' OR instr(',' || @Area || ',', ',''' || replace(c.Area, '''', '''''') || ''',') > 0)
ORDER BY c.ClientCode;
