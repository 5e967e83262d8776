-- STAND-IN data for the SQL Server stand-in: the tables and columns DalroLio's SQL names, with a
-- little sample data (PDA sales in March 2026 for two of three sales users).
CREATE TABLE tTransHeader (Company_ID VARCHAR(10), StoreCode VARCHAR(10), PostingDate DATETIME, TransID VARCHAR(11), Till VARCHAR(3));

CREATE TABLE tVALBERO_PDA_Mobile_Config (ConfigID INTEGER PRIMARY KEY, SMTPServer VARCHAR(50), SMTPUser VARCHAR(50), SMTPPass VARCHAR(50), FROMEmail VARCHAR(100));
INSERT INTO tVALBERO_PDA_Mobile_Config VALUES (1, 'localhost', NULL, NULL, 'reports@shop.example');

CREATE TABLE tVALBERO_PDA_Mobile_Sales_Users (PDA_ID VARCHAR(10), Sales_User_Name VARCHAR(50), Sales_User_Email VARCHAR(100));
INSERT INTO tVALBERO_PDA_Mobile_Sales_Users VALUES ('PDA1', 'Alice', 'alice@shop.example'), ('PDA2', 'Bob', 'bob@shop.example'), ('PDA3', 'Carol', 'carol@shop.example');

CREATE TABLE tVALBERO_PDA_Mobile_Sales_Header (salesorder_id VARCHAR(20), original_id INTEGER, salesorder_date DATETIME, total_ex FLOAT, total_inc FLOAT, custom VARCHAR(10), customer_id VARCHAR(20), Customer_Name VARCHAR(50));
INSERT INTO tVALBERO_PDA_Mobile_Sales_Header VALUES
  ('SO1', 1, '2026-03-02 10:15:00', 22.00, 24.20, 'PDA1', 'C100', 'Corner Store'),
  ('SO2', 2, '2026-03-15 14:00:00', 11.00, 12.10, 'PDA1', 'C200', 'Garden Centre'),
  ('SO3', 3, '2026-03-20 09:30:00', 10.00, 11.00, 'PDA2', 'C100', 'Corner Store'),
  ('SO4', 4, '2026-04-10 11:00:00', 8.00, 8.80, 'PDA1', 'C300', 'Hardware Hub');

CREATE TABLE tVALBERO_PDA_Mobile_Sales_OrdersLine (salesorder_id VARCHAR(20), Stock_ID VARCHAR(30), quantity FLOAT, sell_ex FLOAT);
INSERT INTO tVALBERO_PDA_Mobile_Sales_OrdersLine VALUES
  ('SO1', 'HW100', 3, 4.00), ('SO1', 'GD200', 1, 10.00), ('SO2', 'GD300', 2, 5.50),
  ('SO3', 'HW400', 5, 2.00), ('SO4', 'HW100', 2, 4.00);

CREATE TABLE tItems (ItemNumber VARCHAR(30), ItemName VARCHAR(50));
INSERT INTO tItems VALUES ('HW100', 'Hammer'), ('GD200', 'Garden Hose'), ('GD300', 'Seeds'), ('HW400', 'Bolt Pack');
