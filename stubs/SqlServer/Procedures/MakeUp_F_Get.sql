-- MakeUp_F_Get: a contract's lines for a new price-difference document (set 0: those with a RuleType 1 rule of the contract's supplier, or all when @AlwaysShow = 1; set 1: the supplier) (stand-in procedure, SQLite dialect)
-- params: @ContractID int = 0, @AlwaysShow bit = 0
SELECT p.PCode, p.PName, p.Model, p.FromPlace, p.BaseUnit, p.UnitType, cd.Quantity, r.RulePara AS TaxPrice, ROUND(cd.Quantity * IFNULL(r.RulePara, 0), 2) AS TaxTotal, p.PuRate, p.PID, cd.DetailID AS RelatedID
FROM Contract c JOIN ContractDetail cd ON cd.ContractID = c.ContractID JOIN Products p ON p.PID = cd.PID
LEFT JOIN MakeUp_Rule r ON r.FID = (SELECT MAX(FID) FROM MakeUp_Rule x WHERE x.ClientID = c.ClientID AND x.PID = cd.PID AND x.RuleType = 1)
WHERE c.ContractID = @ContractID AND (IFNULL(@AlwaysShow, 0) = 1 OR r.FID IS NOT NULL)
ORDER BY cd.DetailID;
SELECT cl.ClientName, cl.ClientID FROM Contract c JOIN Clients cl ON cl.ClientID = c.ClientID WHERE c.ContractID = @ContractID;
