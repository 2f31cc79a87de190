-- Stand-in seed of the main database (catalog BzMain) for the SQL Server stand-in: sample data, not the real product's.
-- Enough rows to try every screen; dates as 'yyyy-MM-dd HH:mm:ss.fff'. Store 1 (warehouse 1), user 1 = administrator.
INSERT INTO Stores (StoreID, StoreName) VALUES (1,'总店'),(2,'东城分店');
-- UserGroupID 2 = sales (c_Sales_GroupID); user 5 has left (Status 0).
INSERT INTO Users (UserID, LoginID, UserName, PYName, StoreID, Status, UserGroupID) VALUES
 (1,'admin','管理员','gly',1,1,1),(2,'zhangsan','张三','zs',1,1,2),(3,'lisi','李四','ls',1,1,2),
 (4,'wangwu','王五','ww',2,1,3),(5,'zhaoliu','赵六','zl',1,0,2);
INSERT INTO c_SystemOptions (OptionName, OptionValue) VALUES ('c_Sales_GroupID','2');
INSERT INTO Option_Text (OpTypeID, OpValue, OpName) VALUES (0,0,'未设置'),
 (1,0,'其他'),(6,1,'电话沟通'),(6,2,'上门拜访'),(6,3,'收款'),
 (7,0,''),(7,1,'每天'),(7,2,'每周'),(7,3,'每月'),(7,4,'每季度'),(7,5,'每半年'),(7,6,'每年'),
 (11,1,'现款结算'),(11,2,'月结'),(11,3,'货到付款'),
 (12,1,'按单价补差'),(12,2,'按比例补差');
INSERT INTO ClientTypes (ClientTypeID, ClientType) VALUES (1,'医院'),(2,'药店'),(3,'诊所');
INSERT INTO Areas (AreaID, AreaName, ParentID, TypeID) VALUES (1,'华东',0,1),(2,'上海',1,1),(3,'杭州',1,1),(4,'华北',0,1),(5,'北京',4,1);
-- Suppliers 1001-1003, customers 2001-2003 (2003 stopped), 3001 both.
INSERT INTO Clients (ClientID, ClientCode, ClientName, PYName, bCustomer, bSupplier, Status, StockUser, Area, ClientTypeID) VALUES
 (1,'1001','华润医药有限公司','hryy',0,1,1,'张三','上海',0),
 (2,'1002','国药控股股份有限公司','gykg',0,1,1,'李四','北京',0),
 (3,'1003','九州通医药集团','jztyy',0,1,1,'张三','杭州',0),
 (4,'2001','第一人民医院','dyrmyy',1,0,1,'','上海',1),
 (5,'2002','康德大药房','kddyf',1,0,1,'','杭州',2),
 (6,'2003','仁和诊所','rhzs',1,0,0,'','北京',3),
 (7,'3001','同仁堂药业','trtyy',1,1,1,'李四','北京',2);
INSERT INTO ClientPriceTypes (ClientID, StoreID, SettlementType) VALUES (4,1,2),(5,1,1);

INSERT INTO ProductParents (ParentID, ParentName) VALUES (1,'西药'),(2,'中成药'),(3,'医疗器械');
-- Product 6 is stopped (Status 0).
INSERT INTO Products (PID, PCode, PCode5, PName, PYName, Model, FromPlace, ShortFromPlace, BaseUnit, UnitType, MidUnitRate, PuRate, ParentID, Status) VALUES
 (1,'1001','100001','阿莫西林胶囊','amxljn','0.25g*24粒','石药集团欧意药业有限公司','石家庄','盒','胶囊剂',10,13,1,1),
 (2,'1002','100002','布洛芬缓释胶囊','blfhsjn','0.3g*20粒','中美天津史克制药有限公司','天津','盒','胶囊剂',10,13,1,1),
 (3,'1003','100003','板蓝根颗粒','blgkl','10g*20袋','广州白云山和记黄埔中药有限公司','广州','袋','颗粒剂',20,13,2,1),
 (4,'1004','100004','感冒灵颗粒','gmlkl','10g*9袋','华润三九医药股份有限公司','深圳','盒','颗粒剂',10,13,2,1),
 (5,'1005','100005','医用外科口罩','yywkkz','10只/包','稳健医疗用品股份有限公司','深圳','包','器械',50,13,3,1),
 (6,'1006','100006','维生素C片','wsscp','0.1g*100片','东北制药集团股份有限公司','沈阳','瓶','片剂',20,13,1,0);
-- OldPCode5 '√' marks the products of the active plans below.
INSERT INTO Level5Products (PID, PCode, PCode5, PName, PYName, Model, FromPlace, BaseUnit, UnitType, PuRate, Alias, RetailUnitRate, RetailUnit, NBYB_YBTypeID, OldPCode5, Status)
 SELECT PID, PCode5, PCode5, PName, PYName, Model, FromPlace, BaseUnit, UnitType, PuRate, '国药准字H2026000' || PID, 1, BaseUnit, 1,
  CASE WHEN PID IN (2,4,5) THEN '√' ELSE '' END, Status FROM Products;
INSERT INTO ProductPrices (pID, PriceTypeID, ProductPrice) VALUES (1,1,25.00),(2,1,32.50),(3,1,15.00),(4,1,12.80),(5,1,9.90),(6,1,8.00);
INSERT INTO StoreProducts (StoreID, PID, LastPrice, LastInDate, LastPurClientID1) VALUES
 (1,1,18.50,'2026-11-20 10:00:00.000',1),(1,2,24.00,'2026-11-22 15:30:00.000',2),(1,3,10.20,'2026-11-20 10:00:00.000',1);
INSERT INTO ProductBatches (PBID, PID, Batch, ExpiryDate) VALUES
 (1,1,'20260301','2028-02-28 00:00:00.000'),(2,1,'20260615','2028-06-14 00:00:00.000'),(3,2,'B2605','2028-04-30 00:00:00.000'),
 (4,3,'K2604','2027-09-30 00:00:00.000'),(5,4,'G2608','2028-07-31 00:00:00.000'),(6,5,'M2609','2029-08-31 00:00:00.000');
-- Warehouse 1: product 1 holds 100 + (50-10) = 140.
INSERT INTO Inventory (WarehouseID, PBID, PID, Quantity, Quantity2) VALUES
 (1,1,1,100,0),(1,2,1,50,10),(1,3,2,80,0),(1,4,3,200,0),(1,5,4,60,0),(1,6,5,500,0);

-- Stock-in documents; lines 1 and 2 lost 2 and 5 units (Quantity2 - Quantity), line 3 none.
INSERT INTO Stock (StockID, FormNumber, StoreID, ClientID, SystemDate) VALUES
 (1,202611200001,1,1,'2026-11-20 00:00:00.000'),(2,202611220001,1,2,'2026-11-22 00:00:00.000');
INSERT INTO CostPrices (CostID, CostPrice) VALUES (1,18.50),(2,24.00),(3,10.20);
INSERT INTO StockDetail (DetailID, StockID, PBID, CostID, Quantity, Quantity2, PaidTaxTotal) VALUES
 (1,1,1,1,98,100,37.00),(2,1,4,3,195,200,51.00),(3,2,3,2,80,80,NULL);
-- Stock-in 3 of supplier 3: line 4 lost 3 units at 12.00 (36.00) and nothing of it is collected yet.
INSERT INTO Stock (StockID, FormNumber, StoreID, ClientID, SystemDate) VALUES (3,202612050001,1,3,'2026-12-05 00:00:00.000');
INSERT INTO CostPrices (CostID, CostPrice) VALUES (4,12.00);
INSERT INTO StockDetail (DetailID, StockID, PBID, CostID, Quantity, Quantity2, PaidTaxTotal) VALUES (4,3,5,4,57,60,NULL);
INSERT INTO PayTypes (PayTypeID, PayTypeName) VALUES (1,'现金'),(2,'银行转账'),(3,'冲抵货款');
-- A loss-check document of supplier 1 collecting the losses of stock lines 1 and 2.
INSERT INTO LossCheck_Form (FID, FormNumber, FormTypeID, RelatedFID, StoreID, ClientID, PayTypeID, PayDate, SystemDate, SystemTime, CreatorID, TaxSum, NoTaxSum) VALUES
 (1,202612010001,111,0,1,1,1,'2026-12-01 00:00:00.000','2026-12-01 00:00:00.000','2026-12-01 10:15:00.000',1,88.00,77.88);
INSERT INTO LossCheck_Detail (DetailID, FID, RelatedID, PBID, TaxTotal, NoTaxTotal, SubNote, bReverse) VALUES
 (1,1,1,1,37.00,32.74,'',NULL),(2,1,2,4,51.00,45.14,'',NULL);

INSERT INTO RuleTypes (RuleTypeID, RuleTypeName) VALUES (1,'按单价补差'),(2,'按比例补差');
-- Contract 1 (supplier 1) has a RuleType 1 rule for its product 1; contract 2 (supplier 2) has none of type 1.
INSERT INTO Contract (ContractID, ClientID, StoreID, ContractNumber, SystemDate) VALUES
 (1,1,1,202611150001,'2026-11-15 00:00:00.000'),(2,2,1,202611160001,'2026-11-16 00:00:00.000');
INSERT INTO ContractDetail (DetailID, ContractID, PID, Quantity, TaxPrice, TaxTotal) VALUES
 (1,1,1,100,20.00,2000.00),(2,1,3,200,11.00,2200.00),(3,2,2,50,26.00,1300.00);
INSERT INTO MakeUp_Rule (FID, ClientID, PID, RuleType, RulePara, SystemDate, CreatorID, Status) VALUES
 (1,1,1,1,1.50,'2026-11-01 00:00:00.000',1,0),(2,2,2,2,5.00,'2026-11-01 00:00:00.000',1,0);
-- Document 1 (type 110, contract line 1) is partly paid by receipt 2 (type 111, its line points at FID 1).
INSERT INTO MakeUp_Form (FID, FormNumber, FormTypeID, RelatedFID, StoreID, ClientID, SystemDate, SystemTime, CreatorID, PurDate, RuleType, PayTypeID, TaxSum, NoTaxSum, TaxPaidSum, Note) VALUES
 (1,202612020001,110,0,1,1,'2026-12-02 00:00:00.000','2026-12-02 09:30:00.000',1,'2026-11-15 00:00:00.000',1,0,150.00,132.74,50.00,'合同补差'),
 (2,202612030001,111,0,1,1,'2026-12-03 00:00:00.000','2026-12-03 11:00:00.000',1,NULL,0,2,50.00,0,NULL,'');
INSERT INTO MakeUp_Detail (DetailID, FID, RelatedID, PID, Quantity, Quantity2, TaxPrice, NoTaxPrice, TaxTotal, NoTaxTotal, SubNote, bReverse) VALUES
 (1,1,1,1,100,0,1.50,1.3274,150.00,132.74,'',NULL),(2,2,1,0,0,0,0,0,50.00,0,'',NULL);

-- Print templates for the print types used (55 price difference, 56 receipt, 57 loss check); SystemTemplate is the fallback.
INSERT INTO RPT_PrintTemplate (printID, TID, TemplateName, Template) VALUES
 (55,1,'采购补差单',CAST('stand-in template 1: MakeUp document' AS BLOB)),
 (56,2,'补差收款单',CAST('stand-in template 2: MakeUp receipt' AS BLOB)),
 (57,3,'报损收款单',CAST('stand-in template 3: loss check' AS BLOB));
INSERT INTO SystemTemplate (TID, Template) VALUES (1,CAST('stand-in system template' AS BLOB));

INSERT INTO SalePlanType (PlanTypeID, PlanTypeName) VALUES (1,'单品优惠'),(2,'组合优惠');
-- Plan 1 (type 1, product 2): the 2nd unit at 5/10 of the price. Plan 2 (type 2): buy 2 of product 4, get 1 of product 5.
INSERT INTO SalePlan (FID, StoreID, TypeID, PlanTitle, BeginDate, EndDate, Status, CreatorID, SystemDate, PID) VALUES
 (1,1,1,'布洛芬第二件半价','2026-01-01 00:00:00.000','2099-12-31 00:00:00.000',0,1,'2026-12-01 09:00:00.000',2),
 (2,1,2,'买感冒灵送口罩','2026-01-01 00:00:00.000','2099-12-31 00:00:00.000',0,1,'2026-12-01 09:10:00.000',0);
INSERT INTO SalePlanDetail (FID, PID, SalePrice, SaleRebate, SaleOrder, Quantity) VALUES
 (1,2,0,0,1,1),(1,2,0,5,2,2),(2,4,1,0,1,2),(2,5,0,0,0,1);
-- Products 7 and 8, in no plan yet: the purchase conditions of the sale-plan tests' combination plan.
INSERT INTO Products (PID, PCode, PCode5, PName, PYName, Model, FromPlace, ShortFromPlace, BaseUnit, UnitType, MidUnitRate, PuRate, ParentID, Status) VALUES
 (7,'1007','100007','复方甘草片','ffgcp','100片','北京双鹤药业股份有限公司','北京','瓶','片剂',10,13,1,1),
 (8,'1008','100008','创可贴','ckt','100片','云南白药集团股份有限公司','昆明','盒','器械',10,13,3,1);
INSERT INTO Level5Products (PID, PCode, PCode5, PName, PYName, Model, FromPlace, BaseUnit, UnitType, PuRate, Alias, RetailUnitRate, RetailUnit, NBYB_YBTypeID, OldPCode5, Status)
 SELECT PID, PCode5, PCode5, PName, PYName, Model, FromPlace, BaseUnit, UnitType, PuRate, '国药准字H2026000' || PID, 1, BaseUnit, 1, '', Status FROM Products WHERE PID IN (7,8);
INSERT INTO SaleLimits (StoreID, PID, ClientID, TypeID, Note, UserID) VALUES (1,1,4,1,'商品限制销售',1),(1,3,5,2,'商品只限销售',1);
-- Vending machines: track A02 holds 3 on sale against 4 shelved (count differs from Quantity).
INSERT INTO VendingTrackStock (matname, tname, productName, name, serial, count, PID, PBID, Quantity) VALUES
 ('1号售药机','A01','1号售药机','阿莫西林胶囊','100001',5,1,1,5),
 ('1号售药机','A02','1号售药机','布洛芬缓释胶囊','100002',3,2,3,4),
 ('2号售药机','B01','2号售药机','板蓝根颗粒','100003',10,3,4,10);

INSERT INTO Product_Thing (ID, PID, ClientID, CreatorID, Things, NoteDate, ExpiryDate, IsWarn, IsOver, WarnCycle, ExecutorName, LastExecutDate, LastExecutID, LastTaxTotal, Status) VALUES
 (1,1,1,1,'与华润确认阿莫西林年度返利','2026-12-01 00:00:00.000','2026-12-31 00:00:00.000',1,0,2,'张三','2026-12-05 00:00:00.000',2,200.00,0),
 (2,3,NULL,2,'板蓝根冬季备货','2026-12-02 00:00:00.000','2027-01-31 00:00:00.000',0,0,3,'李四',NULL,NULL,0,0);
INSERT INTO Product_Thing_Detail (FID, ExecutType, ExecutDate, SystemDate, TaxTotal, TaxNumber, PayMode, CreatorID, UpdateID, Note) VALUES
 (1,3,'2026-12-05 00:00:00.000','2026-12-05 14:20:00.000',200.00,'FP20261205001','银行转账',2,NULL,'收到第一笔返利');

INSERT INTO TaskTypes (TaskTypeID, TaskTypeName) VALUES (1,'采购任务'),(2,'销售任务'),(3,'日常事务');
-- Task 1 (top level) has steps 2 and 3; step 3 waits for step 2. Task 4 is another top-level task.
INSERT INTO Task_Form (TaskID, TaskCode, TaskName, TaskTypeID, BeginDate, EndDate, DelayTime, Note, RelatedID, Status) VALUES
 (1,'T001','年末盘点',3,'2026-12-01 00:00:00.000','2026-12-31 00:00:00.000',0,'全店盘点',0,0),
 (2,'T001-1','药品区盘点',3,'2026-12-10 00:00:00.000','2026-12-20 00:00:00.000',0,'',1,0),
 (3,'T001-2','器械区盘点',3,NULL,'2026-12-25 00:00:00.000',2,'',1,0),
 (4,'T002','春季采购计划',1,NULL,'2027-02-28 00:00:00.000',0,'',0,0);
INSERT INTO Task_PreTaskDetail (TaskID, RTaskID, Note) VALUES (3,2,'药品区完成后开始');
INSERT INTO Task_Detail (TaskID, Note, Progress, UserID, SystemDate, FileName, Status) VALUES
 (2,'西药货架已盘点',40,2,'2026-12-11 17:00:00.000','',0);
INSERT INTO Task_Integral (TaskID, UserID, Integral, Note, CreatorID) VALUES (1,2,10,'按时完成',1);
