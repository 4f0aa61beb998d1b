-- IXVERA_Prod: products, their distributors and the purchase orders sent to them.
-- Plain schema and seed data for the SQL Server stand-in (stubs/sqlserver).
CREATE TABLE Products (ItemID int PRIMARY KEY, SKU varchar(20), Outsourced bit, NetPrice money, Cost money,
  ShipWeight smallint, BeginningInventory smallint, ReceivedInPeriod smallint, ShippedInPeriod smallint,
  CommittedNow smallint, BrandID varchar(10), Model varchar(20), Description varchar(100));
CREATE TABLE BrandDistributor (BrandID varchar(10), DistID varchar(4));
CREATE TABLE Distributors (DistID varchar(4) PRIMARY KEY, InventoryWS varchar(100), ServerName varchar(50),
  "Database" varchar(50), UserName varchar(50), Password varchar(50), OrderWS varchar(100));
CREATE TABLE PurchaseOrders (PurchID INTEGER PRIMARY KEY AUTOINCREMENT, OrderDate datetime, DistID varchar(4),
  ReferenceID int, RequiredShipDate datetime, ShipByID tinyint, ShipName varchar(50), ShipAddress varchar(50),
  ShipCity varchar(30), ShipState varchar(2), ShipZIPCode varchar(10), ShipPhone varchar(20),
  ShipToCustomer bit, PartialShipOK bit, CustInvoice text);
CREATE TABLE POLineItems (PurchID int, LineNo tinyint, Quantity smallint, SKU varchar(20), Cost money,
  Allowance money, Discount float, QuantityShipped smallint, QuantityBackordered smallint, StatusID tinyint);

-- Items 1-696 in twelve categories. Every fifth item is outsourced; every 13th house item is out of stock.
WITH RECURSIVE n(i) AS (SELECT 1 UNION ALL SELECT i + 1 FROM n WHERE i < 696)
INSERT INTO Products SELECT i, substr('AMPLCAMCCASDCDPLDVDPRCVARCVHSPKASPKBSPKFSPKSTVRC', (i - 1) % 12 * 4 + 1, 4) || '-' || printf('%04d', i),
  i % 5 = 0, 49.99 + i * 37 % 900, round((49.99 + i * 37 % 900) * 0.6, 2), 1 + i % 40,
  CASE WHEN i % 13 = 0 AND i % 5 <> 0 THEN 0 ELSE 20 + i % 30 END, CASE WHEN i % 13 = 0 THEN 0 ELSE i % 10 END, 0, 0,
  CASE WHEN i % 5 <> 0 THEN 'IXVERA' WHEN i % 15 = 0 THEN 'KORVA' WHEN i % 3 = 1 THEN 'ALTRO' ELSE 'BENTA' END,
  'M' || printf('%04d', i), 'Item ' || i FROM n;
INSERT INTO BrandDistributor VALUES ('ALTRO', 'ALPH'), ('BENTA', 'BETA'), ('KORVA', 'GAMM'), ('KORVA', 'ALPH');
INSERT INTO Distributors VALUES
  ('ALPH', 'http://localhost/AlphaADO/AlphaDist.asmx', '(local)', 'AlphaDist', 'alpha', 'alpha', 'http://localhost/AlphaADO/AlphaDist.asmx'),
  ('BETA', 'http://localhost/BetaADO/BetaDist.asmx', '(local)', 'BetaDist', 'beta', 'beta', 'http://localhost/BetaADO/BetaDist.asmx'),
  ('GAMM', 'http://localhost/GammaADO/GarveVan.asmx', '(local)', 'GarveVan', 'gamma', 'gamma', 'http://localhost/GammaADO/GarveVan.asmx');
