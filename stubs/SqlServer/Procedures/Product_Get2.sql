-- Product_Get2: products matched by code/name/initials and maker, for the sale-limit screen (stand-in procedure, SQLite dialect)
-- params: @PCode nvarchar(50) = '', @FromPlace nvarchar(50) = ''
SELECT p.PCode, p.PName, p.Model, p.FromPlace, 0 AS flg, p.PID
FROM Products p
WHERE (IFNULL(@PCode, '') = '' OR p.PCode LIKE @PCode || '%' OR p.PName LIKE '%' || @PCode || '%' OR p.PYName LIKE '%' || @PCode || '%')
  AND (IFNULL(@FromPlace, '') = '' OR p.FromPlace LIKE '%' || @FromPlace || '%')
ORDER BY p.PCode;
