-- The schema of Project2.accdb: every table and column the Cashier reads or writes. The build
-- makes the database from this text beside the exe when none is there (an SQLite file behind
-- the OleDb stand-in, stubs/OleDb). Column types use the Access names SQLite reads back as the
-- same .NET types (YESNO: Boolean, DOUBLE: Double, DATETIME: DateTime, OLEOBJECT: bytes).

-- One row '0': this install is not yet bound to a machine; the first start writes the board's serial.
CREATE TABLE licenseTable (license TEXT);
INSERT INTO licenseTable (license) VALUES ('0');

CREATE TABLE UsersTable (UserName TEXT, Password TEXT, Authorization TEXT);
CREATE TABLE CasherTable (UserName TEXT, Background DOUBLE, CashState YESNO, CasherDate DATETIME);
-- The shipped user: Admin, password admin, cashbox closed with no cash, its shift starting now.
INSERT INTO UsersTable (UserName, Password, Authorization) VALUES ('Admin', 'admin', 'Admin');
INSERT INTO CasherTable (UserName, Background, CashState, CasherDate) VALUES ('Admin', 0, 0, datetime('now', 'localtime'));

CREATE TABLE AttachmentsTable (ID INTEGER, ImageData OLEOBJECT);
-- Row ID=1: the logo the close-cash slip prints, the blank placeholder (Resources/blank.png) until Add Attatchment replaces it.
INSERT INTO AttachmentsTable (ID, ImageData) VALUES (1, X'89504e470d0a1a0a0000000d49484452000000100000001008060000001ff3ff610000001249444154789c63601805a360148c020800000410000155375ad00000000049454e44ae426082');
CREATE TABLE BillSoldTable (ID INTEGER PRIMARY KEY AUTOINCREMENT, TotalPrice DOUBLE, Discount DOUBLE, UserName TEXT, BillDate DATETIME);
CREATE TABLE ExpensesTable (ExpensesItem TEXT, ExpensesAmount DOUBLE, ExpensesDate DATETIME, UserName TEXT);
CREATE TABLE BillDeletedHistory (TotalPrice DOUBLE, BillDate DATETIME, UserName TEXT);
CREATE TABLE CashierMovementsStatementsTable (UserName TEXT, DateTimeFrom DATETIME, DateTimeTo DATETIME, CashierTime TEXT, CashBackground DOUBLE, TotalSales DOUBLE, TotalDiscount DOUBLE, TotalExpense DOUBLE, TotalBillsCount DOUBLE, TotalBillsDeletedAmount DOUBLE, Total DOUBLE);
CREATE TABLE CategoryTable (CategoryName TEXT);
CREATE TABLE ItemsTable (ItemName TEXT, CategoryName TEXT, Price DOUBLE);
CREATE TABLE RequestAndDeliveryTable (Details TEXT, Amount DOUBLE, RequestDate DATETIME, UserName TEXT);
