-- MakeUp_Rule_Set: saves one supplier x product price-difference rule: updates rule @FID, or adds one when @FID is NULL or 0 (stand-in procedure, SQLite dialect)
-- params: @FID int = NULL, @ClientID int = 0, @PID int = 0, @RuleType int = 0, @RulePara money = 0, @SystemDate datetime = NULL, @CreatorID int = 0, @Status tinyint = 0
UPDATE MakeUp_Rule SET RuleType = @RuleType, RulePara = @RulePara, SystemDate = @SystemDate, CreatorID = @CreatorID, Status = @Status
WHERE FID = @FID AND IFNULL(@FID, 0) <> 0;
INSERT INTO MakeUp_Rule (ClientID, PID, RuleType, RulePara, SystemDate, CreatorID, Status)
SELECT @ClientID, @PID, @RuleType, @RulePara, @SystemDate, @CreatorID, @Status WHERE IFNULL(@FID, 0) = 0;
