-- STAND-IN for an accounting datafile: the tables and columns LanroZa reads, with a little
-- sample data. stubs/setup.sh turns it into the SQLite file Sample.myo, which Debian's SQLite
-- ODBC driver opens under the stand-in MYOB driver name.
CREATE TABLE DataFileInformation (DatabaseVersion REAL);
INSERT INTO DataFileInformation VALUES (19.5);

CREATE TABLE TaxCodes (TaxCodeID INTEGER PRIMARY KEY, TaxCode VARCHAR(3), TaxPercentageRate DOUBLE);
INSERT INTO TaxCodes VALUES (1, 'GST', 10), (2, 'FRE', 0);

CREATE TABLE CustomLists (CustomListID INTEGER PRIMARY KEY, CustomListText VARCHAR(30));
INSERT INTO CustomLists VALUES (1, 'Aisle 1'), (2, 'Aisle 2'), (3, 'Aisle 3'), (11, 'Hardware'), (12, 'Garden');

CREATE TABLE Items (ItemID INTEGER PRIMARY KEY, IsInactive VARCHAR(1), ItemName VARCHAR(30),
  ItemNumber VARCHAR(30), QuantityOnHand DOUBLE, ValueOnHand DOUBLE, SellOnOrder DOUBLE,
  PurchaseOnOrder DOUBLE, ItemIsSold VARCHAR(1), ItemIsBought VARCHAR(1),
  ItemIsInventoried VARCHAR(1), InventoryAccountID INTEGER, IncomeAccountID INTEGER,
  ExpenseAccountID INTEGER, Picture VARCHAR(255), ItemDescription VARCHAR(255),
  UseDescription VARCHAR(1), CustomList1ID INTEGER, CustomList2ID INTEGER, CustomList3ID INTEGER,
  CustomField1 VARCHAR(30), CustomField2 VARCHAR(30), CustomField3 VARCHAR(30),
  BaseSellingPrice DOUBLE, PriceIsInclusive VARCHAR(1), SellTaxCodeID INTEGER,
  SalesTaxCalcBasisID VARCHAR(1), SellUnitMeasure VARCHAR(5), SellUnitQuantity INTEGER,
  TaxInclusiveLastPurchasePrice DOUBLE, TaxExclusiveLastPurchasePrice DOUBLE,
  BuyTaxCodeID INTEGER, BuyUnitMeasure VARCHAR(5), BuyUnitQuantity INTEGER,
  PrimarySupplierID INTEGER, SupplierItemNumber VARCHAR(30), MinLevelBeforeReorder DOUBLE,
  DefaultReorderQuantity DOUBLE, ChangeControl VARCHAR(20));
INSERT INTO Items VALUES
  (1, 'N', 'Hammer', 'HW100', 12, 120, 0, 0, 'Y', 'Y', 'Y', 1, 2, 3, '', 'Claw hammer', 'N', 3, 11, 0, '930000000001', '123456', 'RED', 22.00, 'Y', 1, 'S', 'Each', 1, 11, 10, 1, 'Each', 1, 0, 'S-HW100', 2, 10, ''),
  (2, 'N', 'Garden Hose', 'GD200', 5, 100, 0, 0, 'Y', 'Y', 'Y', 1, 2, 3, '', '20 m hose', 'N', 1, 12, 0, '930000000002', '234567', 'GREEN', 40.00, 'N', 1, 'S', 'Each', 1, 22, 20, 1, 'Each', 1, 0, 'S-GD200', 1, 5, ''),
  (3, 'N', 'Seeds', 'GD300', 50, 50, 0, 0, 'Y', 'Y', 'Y', 1, 2, 3, '', 'Tomato seeds', 'N', 2, 12, 0, '930000000003', '345678', 'BROWN', 5.50, 'Y', 2, 'S', 'Each', 1, 1, 1, 2, 'Each', 1, 0, 'S-GD300', 10, 50, ''),
  (4, 'N', 'Bolt Pack', 'HW400', 30, 60, 0, 0, 'Y', 'Y', 'Y', 1, 2, 3, '', 'M6 bolts', 'N', 1, 11, 0, '930000000004', '456789', 'GREY', 8.00, 'N', 2, 'S', 'Each', 1, 2, 2, 2, 'Each', 1, 0, 'S-HW400', 5, 30, ''),
  (5, 'N', 'Builder''s Tape', 'HW''500', 20, 100, 0, 0, 'Y', 'Y', 'Y', 1, 2, 3, '', '8 m tape', 'N', 1, 11, 0, '930000000005', '567890', 'YELLOW', 12.00, 'Y', 1, 'S', 'Each', 1, 6, 5, 1, 'Each', 1, 0, 'S-HW500', 2, 10, '');
