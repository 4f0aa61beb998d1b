-- OMB_Network: the bank's merchants, card authorizations and transactions.
-- Plain schema and seed data for the SQL Server stand-in (stubs/sqlserver). The cards are IXVERA_Cust's CustCards,
-- from the same formulas: k % 50 = 7 canceled, k % 20 = 3 little credit, k % 40 = 11 expired (k = CustID - 1000000).
CREATE TABLE Merchants (MerchantID int PRIMARY KEY, Name varchar(50));
CREATE TABLE Authorize (CardNumber varchar(20) PRIMARY KEY, Canceled bit, Issuer varchar(4), CardName varchar(50),
  ZipCode varchar(10), ExpDate datetime, Available money);
CREATE TABLE Transactions (TransactionID INTEGER PRIMARY KEY AUTOINCREMENT, MerchantID int, Reference int,
  CardNumber varchar(20), TransactionDate datetime, TransactionTypeID tinyint, Amount money,
  RelatedTransactionID int, AppliedToStatement datetime);
INSERT INTO Merchants VALUES (151203, 'IXVERA');

WITH RECURSIVE n(k) AS (SELECT 0 UNION ALL SELECT k + 1 FROM n WHERE k < 25344), c(n) AS (SELECT 1 UNION ALL SELECT n + 1 FROM c WHERE n < 3)
INSERT INTO Authorize SELECT substr('37605141', (k + n) % 4 * 2 + 1, 2) || printf('%014d', k * 3 + n), k % 50 = 7,
  substr('AMEXDISCMASTVISA', (k + n) % 4 * 4 + 1, 4),
  trim(substr('Ann     Bob     Carla   Dan     Eva     Frank   Gina    Hal     Iris    Jack    ', k % 10 * 8 + 1, 8)) || ' ' ||
  trim(substr('Adams   Baker   Clark   Davis   Evans   Fisher  Green   Hughes  Irwin   Jones   ', k / 10 % 10 * 8 + 1, 8)),
  substr('802503672641591581681875741571787820', k % 12 * 3 + 1, 3) || printf('%02d', k % 100),
  CASE WHEN k % 40 = 11 THEN '2026-12-01 00:00:00' ELSE '2029-' || printf('%02d', 1 + (1000000 + k) % 12) || '-01 00:00:00' END,
  CASE WHEN k % 20 = 3 THEN 25 ELSE 10000 END FROM n, c WHERE n <= 1 + k % 3;
