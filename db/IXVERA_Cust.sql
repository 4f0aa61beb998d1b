-- IXVERA_Cust: customers, their cards and ship-to addresses, orders, line items and invoices.
-- Plain schema and seed data for the SQL Server stand-in (stubs/sqlserver).
-- Cards are those of OMB_Network's Authorize table: customers 1000007, 1000057, ... (k % 50 = 7) hold canceled
-- cards, 1000003, 1000023, ... (k % 20 = 3) have little credit left, and 1000011, 1000051, ... (k % 40 = 11) cards expired.
CREATE TABLE Customers (CustID int PRIMARY KEY, FirstName varchar(20), LastName varchar(30), Address varchar(50),
  City varchar(30), State varchar(2), ZIPCode varchar(10), Email varchar(50), UserName varchar(20),
  Password varchar(20), Phone varchar(20));
CREATE TABLE CustCards (CustID int, CardID tinyint, CardNumber varchar(20), CardType varchar(4), CardName varchar(50),
  ExpDate datetime, PRIMARY KEY (CustID, CardID));
CREATE TABLE ShipAddresses (CustID int, ShipToID tinyint, Name varchar(50), Address varchar(50), City varchar(30),
  State varchar(2), ZIPCode varchar(10), PRIMARY KEY (CustID, ShipToID));
CREATE TABLE Orders (OrderID INTEGER PRIMARY KEY AUTOINCREMENT, CustID int, OrderDate datetime, StatusID tinyint,
  RequiredShipDate datetime, PartialShipOK bit, CardID tinyint, ShipToID tinyint, ShipTypeID tinyint,
  SalesTaxApplies bit, LastStatusUpdate datetime, LastStatusMessage varchar(255), CCTransactionID varchar(50));
CREATE TABLE LineItems (OrderID int, ItemID tinyint, Quantity smallint, SKU varchar(20), Outsourced bit,
  UnitPrice money, Discount float, Allowance money, AllowType tinyint, StatusID tinyint, OrderFrom varchar(10),
  Deleted bit);
CREATE TABLE Invoices (InvoiceID INTEGER PRIMARY KEY AUTOINCREMENT, OrderID int, CustID int, OrderDate datetime,
  ShipDate datetime, ShipTypeID tinyint, TrackingID varchar(50), ShippingCharge money, SalesTax money,
  PartialShipment bit, CardDigits varchar(4), ShipToID tinyint, StatusID tinyint, CCTransactionID varchar(50));
CREATE TABLE OrdersInvoices (OrderID int, InvoiceID int);

WITH RECURSIVE n(k) AS (SELECT 0 UNION ALL SELECT k + 1 FROM n WHERE k < 25344)
INSERT INTO Customers SELECT 1000000 + k, trim(substr('Ann     Bob     Carla   Dan     Eva     Frank   Gina    Hal     Iris    Jack    ', k % 10 * 8 + 1, 8)),
  trim(substr('Adams   Baker   Clark   Davis   Evans   Fisher  Green   Hughes  Irwin   Jones   ', k / 10 % 10 * 8 + 1, 8)),
  (100 + k % 900) || ' Main St', trim(substr('Denver      Des Moines  Wichita     Kansas City Billings    Fargo       Omaha       Santa Fe    Tulsa       Sioux Falls Austin      Cheyenne    ', k % 12 * 12 + 1, 12)),
  substr('COIAKSMOMTNDNENMOKSDTXWY', k % 12 * 2 + 1, 2), substr('802503672641591581681875741571787820', k % 12 * 3 + 1, 3) || printf('%02d', k % 100),
  'cust' || k || '@example.com', 'cust' || k, 'pw' || k, '555-' || printf('%04d', k % 10000) FROM n;
WITH RECURSIVE c(n) AS (SELECT 1 UNION ALL SELECT n + 1 FROM c WHERE n < 3)
INSERT INTO CustCards SELECT CustID, n, substr('37605141', ((CustID - 1000000) + n) % 4 * 2 + 1, 2) || printf('%014d', (CustID - 1000000) * 3 + n),
  substr('AMEXDISCMASTVISA', ((CustID - 1000000) + n) % 4 * 4 + 1, 4), FirstName || ' ' || LastName,
  CASE WHEN (CustID - 1000000) % 40 = 11 THEN '2026-12-01 00:00:00' ELSE '2029-' || printf('%02d', 1 + CustID % 12) || '-01 00:00:00' END
  FROM Customers, c WHERE n <= 1 + (CustID - 1000000) % 3;
WITH RECURSIVE c(n) AS (SELECT 1 UNION ALL SELECT n + 1 FROM c WHERE n < 2)
INSERT INTO ShipAddresses SELECT CustID, n, FirstName || ' ' || LastName, CASE n WHEN 1 THEN Address ELSE (n * 10) || ' Oak Ave' END, City, State, ZIPCode
  FROM Customers, c WHERE n <= 1 + (CustID - 1000000) % 2;

-- 2001's shipped orders, for the crosstab reports.
WITH RECURSIVE n(o) AS (SELECT 1 UNION ALL SELECT o + 1 FROM n WHERE o < 2000)
INSERT INTO Orders SELECT o, 1000000 + o * 37 % 25345, datetime('2001-01-01', '+' || (o * 7 % 365) || ' days', '+' || (8 + o % 9) || ' hours'),
  51, NULL, 0, 1, 1, 1, 0, datetime('2001-01-01', '+' || (o * 7 % 365 + 1) || ' days'), 'Shipped', NULL FROM n;
WITH RECURSIVE j(i) AS (SELECT 1 UNION ALL SELECT i + 1 FROM j WHERE i < 3)
INSERT INTO LineItems SELECT OrderID, i, 1 + (OrderID + i) % 4,
  substr('AMPLCAMCCASDCDPLDVDPRCVARCVHSPKASPKBSPKFSPKSTVRC', ((OrderID * 13 + i * 7) % 696) % 12 * 4 + 1, 4) || '-' || printf('%04d', (OrderID * 13 + i * 7) % 696 + 1),
  ((OrderID * 13 + i * 7) % 696 + 1) % 5 = 0, 49.99 + ((OrderID * 13 + i * 7) % 696 + 1) * 37 % 900, 0, 0, 0, 51, NULL, 0
  FROM Orders, j WHERE i <= 1 + OrderID % 3;
