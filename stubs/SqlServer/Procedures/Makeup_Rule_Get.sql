-- Makeup_Rule_Get: lists supplier x product price-difference rules, with the pairs that have none unless @CheckSelect = 1 (stand-in procedure, SQLite dialect)
-- params: @ClientCode nvarchar(50) = '', @PCode nvarchar(50) = '', @FromPlace nvarchar(50) = '', @CheckSelect tinyint = 0
SELECT c.ClientCode, c.ClientName, p.PCode, p.PName, p.Model, p.FromPlace, p.BaseUnit, p.UnitType, r.RulePara, r.RuleType, 0 AS flg, r.FID, c.ClientID, p.PID
FROM Clients c JOIN Products p
LEFT JOIN MakeUp_Rule r ON r.FID = (SELECT MAX(FID) FROM MakeUp_Rule x WHERE x.ClientID = c.ClientID AND x.PID = p.PID AND x.Status = 0)
WHERE c.bSupplier = 1 AND c.Status <> 0 AND p.Status <> 0 AND (IFNULL(@CheckSelect, 0) = 0 OR r.FID IS NOT NULL)
AND (IFNULL(@ClientCode, '') = '' OR c.ClientCode LIKE @ClientCode || '%' OR c.ClientName LIKE '%' || @ClientCode || '%')
AND (IFNULL(@PCode, '') = '' OR p.PCode LIKE @PCode || '%' OR p.PName LIKE '%' || @PCode || '%')
AND (IFNULL(@FromPlace, '') = '' OR p.FromPlace LIKE '%' || @FromPlace || '%')
ORDER BY c.ClientCode, p.PCode;
