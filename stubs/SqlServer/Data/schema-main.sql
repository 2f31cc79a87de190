-- Stand-in schema of the main database (catalog BzMain) for the SQL Server stand-in: not the real product's schema.
-- SQLite DDL; column types are the SQL Server types the client expects (shared/inventory/db.md section 1).
-- Text is COLLATE NOCASE (SQL Server compares case-insensitively); identity columns are INTEGER PRIMARY KEY AUTOINCREMENT.
-- Only Status of Clients and Products is NOT NULL; defaults fill omitted columns. datetime values are TEXT 'yyyy-MM-dd HH:mm:ss.fff'. Some tables must NOT hold certain columns (noted), or the given joins become ambiguous.

-- Stores: no UserID or Status column (frmTaskAssessSet2 names them unqualified).
CREATE TABLE Stores (StoreID INTEGER PRIMARY KEY AUTOINCREMENT, StoreName nvarchar(50) COLLATE NOCASE DEFAULT '');
-- Users: no Note, Progress, DetailID, SystemDate, TaskID or Integral column (task screens name them unqualified).
CREATE TABLE Users (UserID INTEGER PRIMARY KEY AUTOINCREMENT, LoginID nvarchar(20) COLLATE NOCASE DEFAULT '',
  UserName nvarchar(50) COLLATE NOCASE DEFAULT '', PYName nvarchar(50) COLLATE NOCASE DEFAULT '',
  StoreID int DEFAULT 1, Status int DEFAULT 1, UserGroupID int DEFAULT 0);
CREATE TABLE c_SystemOptions (OptionName nvarchar(50) COLLATE NOCASE PRIMARY KEY, OptionValue nvarchar(200) COLLATE NOCASE);
-- OpTypeID 0: the blank choice shared by the option combos (OpValue 0); 1 and 6: execution types of product notes
-- (6 is what the detail list joins); 7: warn cycles (WarnCycle 0..6); 11: settlement types; 12: price-difference rule types.
CREATE TABLE Option_Text (OpTypeID int, OpValue int, OpName nvarchar(50) COLLATE NOCASE DEFAULT '',
  PRIMARY KEY (OpTypeID, OpValue));

CREATE TABLE ClientTypes (ClientTypeID INTEGER PRIMARY KEY AUTOINCREMENT, ClientType nvarchar(50) COLLATE NOCASE DEFAULT '');
CREATE TABLE Areas (AreaID INTEGER PRIMARY KEY AUTOINCREMENT, AreaName nvarchar(50) COLLATE NOCASE DEFAULT '',
  ParentID int DEFAULT 0, TypeID int DEFAULT 1);
-- Clients: suppliers (bSupplier=1) and customers (bCustomer=1); ClientCode holds digits; Status 0 = stopped.
CREATE TABLE Clients (ClientID INTEGER PRIMARY KEY AUTOINCREMENT, ClientCode nvarchar(20) COLLATE NOCASE DEFAULT '',
  ClientName nvarchar(100) COLLATE NOCASE DEFAULT '', PYName nvarchar(50) COLLATE NOCASE DEFAULT '',
  bCustomer bit DEFAULT 0, bSupplier bit DEFAULT 0, Status int NOT NULL DEFAULT 1,
  StockUser nvarchar(50) COLLATE NOCASE DEFAULT '', Area nvarchar(50) COLLATE NOCASE DEFAULT '',
  ClientTypeID int DEFAULT 0);
-- Settlement type per client and store (Option_Text 11).
CREATE TABLE ClientPriceTypes (ClientID int, StoreID int, SettlementType int DEFAULT 0,
  PRIMARY KEY (ClientID, StoreID));

CREATE TABLE ProductParents (ParentID INTEGER PRIMARY KEY AUTOINCREMENT, ParentName nvarchar(100) COLLATE NOCASE DEFAULT '');
-- Products: no Quantity, LastPrice, LastInDate or LastClientName column (BzPop adds them to l.*).
CREATE TABLE Products (PID INTEGER PRIMARY KEY AUTOINCREMENT, PCode nvarchar(20) COLLATE NOCASE DEFAULT '',
  PCode5 nvarchar(20) COLLATE NOCASE DEFAULT '', PName nvarchar(100) COLLATE NOCASE DEFAULT '',
  PYName nvarchar(50) COLLATE NOCASE DEFAULT '', Model nvarchar(50) COLLATE NOCASE DEFAULT '',
  FromPlace nvarchar(100) COLLATE NOCASE DEFAULT '', ShortFromPlace nvarchar(50) COLLATE NOCASE DEFAULT '',
  BaseUnit nvarchar(10) COLLATE NOCASE DEFAULT '', UnitType nvarchar(20) COLLATE NOCASE DEFAULT '',
  MidUnitRate decimal(18,4) DEFAULT 1, PuRate decimal(18,4) DEFAULT 13,
  ParentID int DEFAULT 0, Status int NOT NULL DEFAULT 1);
-- Level5Products: the product catalogue the sale plans use (same PIDs as Products); OldPCode5 '' or '√' (in an active plan).
CREATE TABLE Level5Products (PID int PRIMARY KEY, PCode nvarchar(20) COLLATE NOCASE DEFAULT '', PCode5 nvarchar(20) COLLATE NOCASE DEFAULT '',
  PName nvarchar(100) COLLATE NOCASE DEFAULT '', PYName nvarchar(50) COLLATE NOCASE DEFAULT '',
  Model nvarchar(50) COLLATE NOCASE DEFAULT '', FromPlace nvarchar(100) COLLATE NOCASE DEFAULT '',
  BaseUnit nvarchar(10) COLLATE NOCASE DEFAULT '', UnitType nvarchar(20) COLLATE NOCASE DEFAULT '',
  PuRate decimal(18,4) DEFAULT 13, Alias nvarchar(50) COLLATE NOCASE DEFAULT '',
  RetailUnitRate decimal(18,4) DEFAULT 1, RetailUnit nvarchar(10) COLLATE NOCASE DEFAULT '',
  NBYB_YBTypeID int DEFAULT 0, OldPCode5 nvarchar(20) COLLATE NOCASE DEFAULT '', Status int DEFAULT 1);
CREATE TABLE ProductPrices (pID int, PriceTypeID int, ProductPrice money DEFAULT 0,
  PRIMARY KEY (pID, PriceTypeID));
CREATE TABLE StoreProducts (StoreID int, PID int, LastPrice money, LastInDate datetime, LastPurClientID1 int,
  PRIMARY KEY (StoreID, PID));
-- ProductBatches: no Quantity or Quantity2 column (BzPop sums Inventory's unqualified).
CREATE TABLE ProductBatches (PBID INTEGER PRIMARY KEY AUTOINCREMENT, PID int,
  Batch nvarchar(50) COLLATE NOCASE DEFAULT '', ExpiryDate datetime);
CREATE TABLE Inventory (InventoryID INTEGER PRIMARY KEY AUTOINCREMENT, WarehouseID int, PBID int, PID int,
  Quantity decimal(18,4) DEFAULT 0, Quantity2 decimal(18,4) DEFAULT 0);

-- Stock-in documents; the loss check lists their lines (StockDetail.Quantity2 - Quantity at CostPrices.CostPrice).
CREATE TABLE Stock (StockID INTEGER PRIMARY KEY AUTOINCREMENT, FormNumber bigint DEFAULT 0, StoreID int DEFAULT 1,
  ClientID int DEFAULT 0, SystemDate datetime);
CREATE TABLE CostPrices (CostID INTEGER PRIMARY KEY AUTOINCREMENT, CostPrice money DEFAULT 0);
CREATE TABLE StockDetail (DetailID INTEGER PRIMARY KEY AUTOINCREMENT, StockID int, PBID int, CostID int,
  Quantity decimal(18,4) DEFAULT 0, Quantity2 decimal(18,4) DEFAULT 0, PaidTaxTotal money);
CREATE TABLE PayTypes (PayTypeID INTEGER PRIMARY KEY AUTOINCREMENT, PayTypeName nvarchar(50) COLLATE NOCASE DEFAULT '');
CREATE TABLE LossCheck_Form (FID INTEGER PRIMARY KEY AUTOINCREMENT, FormNumber bigint DEFAULT 0, FormTypeID int DEFAULT 0,
  RelatedFID int DEFAULT 0, StoreID int DEFAULT 1, ClientID int DEFAULT 0, PayTypeID int DEFAULT 0,
  PayDate datetime, SystemDate datetime, SystemTime datetime, CreatorID int DEFAULT 0,
  TaxSum money DEFAULT 0, NoTaxSum money DEFAULT 0);
CREATE TABLE LossCheck_Detail (DetailID INTEGER PRIMARY KEY AUTOINCREMENT, FID int, RelatedID int DEFAULT 0,
  PBID int DEFAULT 0, TaxTotal money DEFAULT 0, NoTaxTotal money DEFAULT 0,
  SubNote nvarchar(50) COLLATE NOCASE DEFAULT '', bReverse tinyint);

-- Price-difference documents: FormTypeID 110 = document (and its reversal), 111 = receipt (and its reversal).
CREATE TABLE RuleTypes (RuleTypeID INTEGER PRIMARY KEY AUTOINCREMENT, RuleTypeName nvarchar(50) COLLATE NOCASE DEFAULT '');
CREATE TABLE MakeUp_Form (FID INTEGER PRIMARY KEY AUTOINCREMENT, FormNumber bigint DEFAULT 0, FormTypeID int DEFAULT 110,
  RelatedFID int DEFAULT 0, StoreID int DEFAULT 1, ClientID int DEFAULT 0, SystemDate datetime,
  SystemTime datetime, CreatorID int DEFAULT 0, PurDate datetime, RuleType int DEFAULT 0, PayTypeID int DEFAULT 0,
  TaxSum money DEFAULT 0, NoTaxSum money DEFAULT 0, TaxPaidSum money,
  Note nvarchar(500) COLLATE NOCASE DEFAULT '');
-- RelatedID: receipt line -> MakeUp_Form.FID; reversal line -> original DetailID; new line -> ContractDetail.DetailID or 0.
CREATE TABLE MakeUp_Detail (DetailID INTEGER PRIMARY KEY AUTOINCREMENT, FID int, RelatedID int DEFAULT 0,
  PID int DEFAULT 0, Quantity decimal(18,4) DEFAULT 0, Quantity2 decimal(18,4) DEFAULT 0,
  TaxPrice money DEFAULT 0, NoTaxPrice money DEFAULT 0, TaxTotal money DEFAULT 0,
  NoTaxTotal money DEFAULT 0, SubNote nvarchar(50) COLLATE NOCASE DEFAULT '', bReverse tinyint);
CREATE TABLE MakeUp_Rule (FID INTEGER PRIMARY KEY AUTOINCREMENT, ClientID int, PID int, RuleType int DEFAULT 0,
  RulePara money DEFAULT 0, SystemDate datetime, CreatorID int DEFAULT 0, Status tinyint DEFAULT 0);
-- Purchase contracts (the given SQL writes contract / contractdetail; names match case-insensitively).
CREATE TABLE Contract (ContractID INTEGER PRIMARY KEY AUTOINCREMENT, ClientID int, StoreID int DEFAULT 1,
  ContractNumber bigint DEFAULT 0, SystemDate datetime);
CREATE TABLE ContractDetail (DetailID INTEGER PRIMARY KEY AUTOINCREMENT, ContractID int, PID int,
  Quantity decimal(18,4) DEFAULT 0, TaxPrice money DEFAULT 0, TaxTotal money DEFAULT 0);

-- Printing: printID = the print type (55, 56, 57), TID = the template id handed to sp_GetPrintDetail and RMPrint.
CREATE TABLE RPT_PrintTemplate (printID int PRIMARY KEY, TID int, TemplateName nvarchar(50) COLLATE NOCASE DEFAULT '',
  Template image);
CREATE TABLE SystemTemplate (TID INTEGER PRIMARY KEY AUTOINCREMENT, Template image);

-- Sale plans: TypeID 1 single product (price/rebate tiers), 2 combination (SalePrice 1 = purchase condition, 0 = gift).
CREATE TABLE SalePlanType (PlanTypeID int PRIMARY KEY, PlanTypeName nvarchar(50) COLLATE NOCASE DEFAULT '');
CREATE TABLE SalePlan (FID INTEGER PRIMARY KEY AUTOINCREMENT, StoreID int DEFAULT 1, TypeID tinyint DEFAULT 1,
  PlanTitle nvarchar(50) COLLATE NOCASE DEFAULT '', BeginDate datetime, EndDate datetime, Status tinyint DEFAULT 0,
  CreatorID int DEFAULT 0, SystemDate datetime, PID int DEFAULT 0);
CREATE TABLE SalePlanDetail (DetailID INTEGER PRIMARY KEY AUTOINCREMENT, FID int, PID int,
  SalePrice money DEFAULT 0, SaleRebate money DEFAULT 0, SaleOrder tinyint DEFAULT 0,
  Quantity money DEFAULT 0);
-- Sale limits: TypeID 1 restricted sale, 2 exclusive sale.
CREATE TABLE SaleLimits (ID INTEGER PRIMARY KEY AUTOINCREMENT, StoreID int, PID int, ClientID int,
  TypeID int, Note nvarchar(50) COLLATE NOCASE DEFAULT '', UserID int DEFAULT 0);
-- Vending-machine track stock (PutOn_Track_Get): machine matname, its track tname, the machine's product record
-- (productName, name, serial), count on sale in the machine; PID/PBID the product and batch, Quantity the shelved quantity.
CREATE TABLE VendingTrackStock (ID INTEGER PRIMARY KEY AUTOINCREMENT, matname nvarchar(50) COLLATE NOCASE DEFAULT '',
  tname nvarchar(50) COLLATE NOCASE DEFAULT '', productName nvarchar(100) COLLATE NOCASE DEFAULT '',
  name nvarchar(100) COLLATE NOCASE DEFAULT '', serial nvarchar(50) COLLATE NOCASE DEFAULT '',
  count int DEFAULT 0, PID int, PBID int, Quantity decimal(18,4) DEFAULT 0);

-- Product notes (also in the local database, same columns). WarnCycle 0..6: '', 每天, 每周, 每月, 每季度, 每半年, 每年.
CREATE TABLE Product_Thing (ID INTEGER PRIMARY KEY AUTOINCREMENT, PID int DEFAULT 0, ClientID int, CreatorID int DEFAULT 0,
  Things nvarchar(4000) COLLATE NOCASE DEFAULT '', NoteDate datetime, ExpiryDate datetime, IsWarn bit DEFAULT 0,
  IsOver bit DEFAULT 0, WarnCycle tinyint DEFAULT 0, ExecutorName nvarchar(50) COLLATE NOCASE DEFAULT '',
  LastExecutDate datetime, LastExecutID int, LastTaxTotal money DEFAULT 0, Status int DEFAULT 0,
  UpdateID int, UpdateDate datetime);
CREATE TABLE Product_Thing_Detail (DetailID INTEGER PRIMARY KEY AUTOINCREMENT, FID int, ExecutType tinyint DEFAULT 0,
  ExecutDate datetime, SystemDate datetime, TaxTotal money DEFAULT 0, TaxNumber nvarchar(225) COLLATE NOCASE DEFAULT '',
  PayMode nvarchar(50) COLLATE NOCASE DEFAULT '', CreatorID int DEFAULT 0, UpdateID int,
  Note nvarchar(4000) COLLATE NOCASE DEFAULT '');

-- Tasks: RelatedID = parent task (0 = top level), Status 9 = finished; Task_Detail.Status 99 = deleted, FileName a URL or ''.
CREATE TABLE TaskTypes (TaskTypeID INTEGER PRIMARY KEY AUTOINCREMENT, TaskTypeName nvarchar(50) COLLATE NOCASE DEFAULT '');
CREATE TABLE Task_Form (TaskID INTEGER PRIMARY KEY AUTOINCREMENT, TaskCode nvarchar(50) COLLATE NOCASE DEFAULT '',
  TaskName nvarchar(100) COLLATE NOCASE DEFAULT '', TaskTypeID int DEFAULT 0, BeginDate datetime, EndDate datetime,
  DelayTime int DEFAULT 0, Note nvarchar(1000) COLLATE NOCASE DEFAULT '', RelatedID int DEFAULT 0,
  Status int DEFAULT 0);
CREATE TABLE Task_Detail (DetailID INTEGER PRIMARY KEY AUTOINCREMENT, TaskID int, Note nvarchar(4000) COLLATE NOCASE DEFAULT '',
  Progress int DEFAULT 0, UserID int DEFAULT 0, SystemDate datetime,
  FileName nvarchar(255) COLLATE NOCASE DEFAULT '', Status int DEFAULT 0);
CREATE TABLE Task_Integral (DetailID INTEGER PRIMARY KEY AUTOINCREMENT, TaskID int, UserID int, Integral int DEFAULT 0,
  Note nvarchar(500) COLLATE NOCASE DEFAULT '', CreatorID int DEFAULT 0);
CREATE TABLE Task_PreTaskDetail (DetailID INTEGER PRIMARY KEY AUTOINCREMENT, TaskID int, RTaskID int,
  Note nvarchar(1000) COLLATE NOCASE DEFAULT '');
