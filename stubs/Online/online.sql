-- Stand-in for the online MySQL database that the company's apps enter orders into, for MariaDB
-- on this machine: one table for each entry type, whose columns are the grid columns that
-- Online_Data_Import_Export reads, with sample entries of the Evraro sample companies (evraro.sql).
-- Load it with: mysql < online.sql (it recreates the database onlineassist and the user assist).
DROP DATABASE IF EXISTS onlineassist;
CREATE DATABASE onlineassist;
CREATE USER IF NOT EXISTS 'assist'@'localhost' IDENTIFIED BY 'assist';
CREATE USER IF NOT EXISTS 'assist'@'127.0.0.1' IDENTIFIED BY 'assist';
GRANT ALL ON onlineassist.* TO 'assist'@'localhost';
GRANT ALL ON onlineassist.* TO 'assist'@'127.0.0.1';
USE onlineassist;

CREATE TABLE slip_entry (DbId INT AUTO_INCREMENT PRIMARY KEY, `Slip No` VARCHAR(20), `Bill Date` DATETIME,
  Transport VARCHAR(100), Company VARCHAR(100), Item VARCHAR(100), Rate DECIMAL(18,2), Party VARCHAR(100),
  `User Mo` VARCHAR(20), Nozzle VARCHAR(20), Liters DECIMAL(18,3), TotAmount DECIMAL(18,2));
CREATE TABLE sales (DbId INT AUTO_INCREMENT PRIMARY KEY, `Ord No` VARCHAR(20), `Bill Date` DATETIME, Company VARCHAR(100),
  Party VARCHAR(100), Broker VARCHAR(100), SubTotal DECIMAL(18,2), GstPer DECIMAL(18,2), GstAmt DECIMAL(18,2),
  TotDiscount DECIMAL(18,2), TotAmount DECIMAL(18,2), Remark VARCHAR(200), Products TEXT, `User Id` VARCHAR(20),
  `User Mo` VARCHAR(20), `Created Time` DATETIME, ImportStatus VARCHAR(20) DEFAULT 'Pending');
-- Sales orders are numbered on from the sales entries, so that one DbId names one entry.
CREATE TABLE sales_order LIKE sales;
ALTER TABLE sales_order AUTO_INCREMENT = 1001;

INSERT INTO slip_entry (`Slip No`, `Bill Date`, Transport, Company, Item, Rate, Party, `User Mo`, Nozzle, Liters, TotAmount) VALUES
  ('501', '2025-06-15 09:30:00', 'VRL LOGISTICS', 'ANAND SYNTHETICS', 'DIESEL', 90.50, 'KRISHNA TRADERS', '9825000001', 'N1', 100, 9050),
  ('502', '2025-06-16 11:00:00', 'PATEL ROADWAYS', 'ANAND SYNTHETICS', 'DIESEL', 90.50, 'MAHALAXMI SAREES', '9825000001', 'N2', 50, 4525);
INSERT INTO sales (`Ord No`, `Bill Date`, Company, Party, Broker, SubTotal, GstPer, GstAmt, TotDiscount, TotAmount, Remark, Products, `User Id`, `User Mo`, `Created Time`) VALUES
  ('601', '2025-06-15 10:00:00', 'ANAND SYNTHETICS', 'KRISHNA TRADERS', 'RAMESH BROKER', 9000, 5, 450, 0, 9450, 'same state',
   '[{"product":"RAYON 60 GSM","productdesc":"BLUE","productid":"12","price":45,"lossProfit":4500,"quantities":100},{"product":"RAYON 60 GSM","productdesc":"RED","productid":"12","price":45,"lossProfit":4500,"quantities":100}]',
   'U7', '9825000001', '2025-06-15 10:00:00'),
  ('602', '2025-06-16 10:00:00', 'ANAND SYNTHETICS', 'MAHALAXMI SAREES', 'RAMESH BROKER', 4500, 5, 225, 0, 4725, 'other state',
   '[{"product":"RAYON 60 GSM","productdesc":"GREEN","productid":"12","price":45,"lossProfit":4500,"quantities":100}]',
   'U7', '9825000001', '2025-06-16 10:00:00');
INSERT INTO sales_order (`Ord No`, `Bill Date`, Company, Party, Broker, SubTotal, GstPer, GstAmt, TotDiscount, TotAmount, Remark, Products, `User Id`, `User Mo`, `Created Time`) VALUES
  ('701', '2025-06-17 10:00:00', 'ANAND SYNTHETICS', 'KRISHNA TRADERS', 'RAMESH BROKER', 4500, 5, 225, 0, 4725, 'order',
   '[{"product":"RAYON 60 GSM","productdesc":"BLUE","productid":"12","price":45,"lossProfit":4500,"quantities":100}]',
   'U7', '9825000001', '2025-06-17 10:00:00'),
  ('702', '2025-06-18 10:00:00', 'ANAND SYNTHETICS', 'MAHALAXMI SAREES', 'RAMESH BROKER', 2250, 5, 112.5, 0, 2362.5, 'order',
   '[{"product":"RAYON 60 GSM","productdesc":"RED","productid":"12","price":45,"lossProfit":2250,"quantities":50}]',
   'U7', '9825000001', '2025-06-18 10:00:00');
