-- A distributor's database (AlphaDist; BetaDist.sql and GarveVan.sql link here): the outsourced items it stocks.
-- Plain schema and seed data for the SQL Server stand-in (stubs/sqlserver).
CREATE TABLE Products (SKU varchar(20) PRIMARY KEY, Category varchar(20), Brand varchar(20), Model varchar(20),
  Description varchar(100), MSRP money, NetPrice money, ShipWeight smallint, Quantity int,
  AllowanceID tinyint, Allowance money, DiscountID tinyint, Discount float);
CREATE TABLE AllowancesDiscounts (AllowDiscID tinyint PRIMARY KEY, AllowanceDiscount varchar(50));
INSERT INTO AllowancesDiscounts VALUES (1, 'Cooperative advertising'), (2, 'Volume purchase');

-- The outsourced items of IXVERA_Prod (every fifth ItemID); every seventh is out of stock.
WITH RECURSIVE n(i) AS (SELECT 5 UNION ALL SELECT i + 5 FROM n WHERE i < 695)
INSERT INTO Products SELECT substr('AMPLCAMCCASDCDPLDVDPRCVARCVHSPKASPKBSPKFSPKSTVRC', (i - 1) % 12 * 4 + 1, 4) || '-' || printf('%04d', i),
  substr('AMPLCAMCCASDCDPLDVDPRCVARCVHSPKASPKBSPKFSPKSTVRC', (i - 1) % 12 * 4 + 1, 4),
  CASE WHEN i % 15 = 0 THEN 'KORVA' WHEN i % 3 = 1 THEN 'ALTRO' ELSE 'BENTA' END, 'M' || printf('%04d', i), 'Item ' || i,
  round((49.99 + i * 37 % 900) * 1.25, 2), round((49.99 + i * 37 % 900) * 0.6, 2), 1 + i % 40,
  CASE WHEN i % 7 = 0 THEN 0 ELSE 50 END, i % 2, CASE WHEN i % 2 = 1 THEN 5 ELSE 0 END, CASE WHEN i % 3 = 0 THEN 2 ELSE 0 END, CASE WHEN i % 3 = 0 THEN 0.05 ELSE 0 END FROM n;
