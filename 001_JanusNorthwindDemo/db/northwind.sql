-- Northwind sample schema and a small made-up data set for MariaDB.
-- Dates are relative to CURDATE(), so "this month" always has orders.
SET NAMES utf8mb4;
SET @img = X'89504E470D0A1A0A0000000D4948445200000001000000010802000000907753DE0000000C4944415478DA63F8FFFF3F0005FE02FE331295140000000049454E44AE426082';
SET @d0 = CURDATE();
SET @m0 = @d0 - INTERVAL (DAYOFMONTH(@d0) - 1) DAY;

CREATE TABLE CountriesFlag (Country VARCHAR(30) PRIMARY KEY, Flag BLOB);

CREATE TABLE Categories (CategoryID INT AUTO_INCREMENT PRIMARY KEY, CategoryName VARCHAR(30) NOT NULL,
  Description TEXT, Picture BLOB, SmallIcon BLOB);

CREATE TABLE Customers (CustomerID VARCHAR(5) PRIMARY KEY, CompanyName VARCHAR(40) NOT NULL,
  ContactName VARCHAR(30), ContactTitle VARCHAR(30), Address VARCHAR(60), City VARCHAR(15),
  Region VARCHAR(15), PostalCode VARCHAR(10), Country VARCHAR(30), Phone VARCHAR(24), Fax VARCHAR(24));

CREATE TABLE Employees (EmployeeID INT AUTO_INCREMENT PRIMARY KEY, LastName VARCHAR(20) NOT NULL,
  FirstName VARCHAR(10) NOT NULL, Title VARCHAR(30), TitleOfCourtesy VARCHAR(25), BirthDate DATETIME,
  HireDate DATETIME, Address VARCHAR(60), City VARCHAR(15), Region VARCHAR(15), PostalCode VARCHAR(10),
  Country VARCHAR(30), HomePhone VARCHAR(24), Extension VARCHAR(4), Photo BLOB, Notes TEXT, ReportsTo INT NULL,
  FOREIGN KEY (ReportsTo) REFERENCES Employees (EmployeeID));

CREATE TABLE Shippers (ShipperID INT AUTO_INCREMENT PRIMARY KEY, CompanyName VARCHAR(40) NOT NULL,
  Phone VARCHAR(24), SmallIcon BLOB);

CREATE TABLE Suppliers (SupplierID INT AUTO_INCREMENT PRIMARY KEY, CompanyName VARCHAR(40) NOT NULL,
  ContactName VARCHAR(30), ContactTitle VARCHAR(30), Address VARCHAR(60), City VARCHAR(15),
  Region VARCHAR(15), PostalCode VARCHAR(10), Country VARCHAR(30), Phone VARCHAR(24), Fax VARCHAR(24),
  HomePage VARCHAR(255));

CREATE TABLE Products (ProductID INT AUTO_INCREMENT PRIMARY KEY, ProductName VARCHAR(40) NOT NULL,
  QuantityPerUnit VARCHAR(20), UnitPrice DECIMAL(10,2) DEFAULT 0, UnitsInStock INT DEFAULT 0,
  UnitsOnOrder INT DEFAULT 0, ReorderLevel INT DEFAULT 0, Discontinued TINYINT(1) NOT NULL DEFAULT 0);

CREATE TABLE Product_Categories (ProductID INT NOT NULL, CategoryID INT NOT NULL,
  PRIMARY KEY (ProductID, CategoryID),
  FOREIGN KEY (ProductID) REFERENCES Products (ProductID) ON DELETE CASCADE,
  FOREIGN KEY (CategoryID) REFERENCES Categories (CategoryID));

CREATE TABLE Suppliers_Products (SupplierID INT NOT NULL, ProductID INT NOT NULL,
  PRIMARY KEY (SupplierID, ProductID),
  FOREIGN KEY (SupplierID) REFERENCES Suppliers (SupplierID) ON DELETE CASCADE,
  FOREIGN KEY (ProductID) REFERENCES Products (ProductID) ON DELETE CASCADE);

CREATE TABLE Orders (OrderID INT AUTO_INCREMENT PRIMARY KEY, CustomerID VARCHAR(5), EmployeeID INT,
  OrderDate DATETIME, RequiredDate DATETIME, ShippedDate DATETIME, ShipVia INT, Freight DECIMAL(10,2) DEFAULT 0,
  ShipName VARCHAR(40), ShipAddress VARCHAR(60), ShipCity VARCHAR(15), ShipRegion VARCHAR(15),
  ShipPostalCode VARCHAR(10), ShipCountry VARCHAR(30), Paid TINYINT(1) NOT NULL DEFAULT 0,
  FOREIGN KEY (CustomerID) REFERENCES Customers (CustomerID),
  FOREIGN KEY (EmployeeID) REFERENCES Employees (EmployeeID),
  FOREIGN KEY (ShipVia) REFERENCES Shippers (ShipperID));

CREATE TABLE `Order Details` (OrderID INT NOT NULL, ProductID INT NOT NULL,
  UnitPrice DECIMAL(10,2) NOT NULL DEFAULT 0, Quantity INT NOT NULL DEFAULT 1, Discount FLOAT NOT NULL DEFAULT 0,
  PRIMARY KEY (OrderID, ProductID),
  FOREIGN KEY (OrderID) REFERENCES Orders (OrderID) ON DELETE CASCADE,
  FOREIGN KEY (ProductID) REFERENCES Products (ProductID));

CREATE TABLE AppointmentCategories (AppointmentCategoryID INT PRIMARY KEY, CategoryName VARCHAR(30) NOT NULL);

CREATE TABLE Appointments (AppointmentID INT AUTO_INCREMENT PRIMARY KEY, OwnerID INT, CustomerID VARCHAR(5),
  AppointmentCategoryID INT, StartDate DATETIME NOT NULL, EndDate DATETIME NOT NULL, Subject VARCHAR(255),
  Description TEXT, Location VARCHAR(60), AppointmentLayout TEXT, RecurrencePattern VARCHAR(255),
  FOREIGN KEY (OwnerID) REFERENCES Employees (EmployeeID) ON DELETE CASCADE,
  FOREIGN KEY (CustomerID) REFERENCES Customers (CustomerID),
  FOREIGN KEY (AppointmentCategoryID) REFERENCES AppointmentCategories (AppointmentCategoryID));

CREATE VIEW EmployeeList AS SELECT EmployeeID, CONCAT_WS(' ', FirstName, LastName) AS Name, Photo FROM Employees;
CREATE VIEW CustomerList AS SELECT CustomerID, CompanyName FROM Customers;
CREATE VIEW ProductList AS SELECT ProductID, ProductName, UnitPrice FROM Products;
CREATE VIEW SuppliersList AS SELECT SupplierID, CompanyName FROM Suppliers;
CREATE VIEW OrderDetailsExtended AS
  SELECT d.OrderID, d.ProductID, o.OrderDate, o.CustomerID, o.EmployeeID, d.UnitPrice, d.Quantity, d.Discount,
    CAST(d.UnitPrice * d.Quantity * (1 - d.Discount) AS DECIMAL(12,2)) AS ExtendedPrice
  FROM `Order Details` d JOIN Orders o ON o.OrderID = d.OrderID;
CREATE VIEW OrdersExtended AS
  SELECT o.OrderID, o.CustomerID, c.CompanyName, o.EmployeeID, o.OrderDate, o.ShippedDate,
    CAST(COALESCE(SUM(d.UnitPrice * d.Quantity * (1 - d.Discount)), 0) AS DECIMAL(12,2)) AS Subtotal
  FROM Orders o LEFT JOIN Customers c ON c.CustomerID = o.CustomerID
  LEFT JOIN `Order Details` d ON d.OrderID = o.OrderID GROUP BY o.OrderID;

INSERT INTO CountriesFlag VALUES ('Germany', @img), ('France', @img), ('UK', @img), ('USA', @img),
  ('Spain', @img), ('Mexico', @img), ('Italy', @img), ('Japan', @img), ('Brazil', @img), ('Sweden', @img);

INSERT INTO Categories (CategoryName, Description, Picture, SmallIcon) VALUES
  ('Beverages', 'Soft drinks, coffees, teas', @img, @img),
  ('Condiments', 'Sauces, spreads and seasonings', @img, @img),
  ('Confections', 'Desserts, candies and sweet breads', @img, @img),
  ('Dairy Products', 'Cheeses', @img, @img),
  ('Seafood', 'Fish and shellfish', @img, @img);

INSERT INTO Customers VALUES
  ('ALPHA', 'Alpha Feinkost', 'Anna Berger', 'Sales Representative', 'Hauptstr. 5', 'Berlin', NULL, '10115', 'Germany', '030-123456', '030-123457'),
  ('BLUEC', 'Blue Coast Market', 'Carl Dunn', 'Owner', '12 Harbor Rd.', 'Seattle', 'WA', '98101', 'USA', '(206) 555-0101', NULL),
  ('CORNE', 'Corner Bistro', 'Claire Morel', 'Marketing Manager', '8 rue Verte', 'Lyon', NULL, '69001', 'France', '04.72.00.11.22', NULL),
  ('DELIS', 'Delicias del Sur', 'Diego Ramos', 'Owner', 'Calle Mayor 20', 'Madrid', NULL, '28013', 'Spain', '(91) 555 11 22', NULL),
  ('EAGLE', 'Eagle Foods', 'Emma Stone', 'Accounting Manager', '3 King St.', 'London', NULL, 'EC2 5NT', 'UK', '(171) 555-0199', '(171) 555-0198'),
  ('FIEST', 'Fiesta Grande', 'Luis Ortega', 'Sales Agent', 'Av. Reforma 100', 'Mexico D.F.', NULL, '05022', 'Mexico', '(5) 555-3392', NULL),
  ('GUSTO', 'Gusto Italiano', 'Marco Rossi', 'Sales Representative', 'Via Roma 7', 'Torino', NULL, '10100', 'Italy', '011-4988260', NULL),
  ('NORDK', 'Nordic Kitchen', 'Sara Lind', 'Order Administrator', 'Storgatan 2', 'Lulea', NULL, 'S-958 22', 'Sweden', '0921-12 34 65', NULL);

INSERT INTO Employees (EmployeeID, LastName, FirstName, Title, TitleOfCourtesy, BirthDate, HireDate, Address, City, Region, PostalCode, Country, HomePhone, Extension, Photo, Notes, ReportsTo) VALUES
  (1, 'Fuller', 'Andrew', 'Vice President, Sales', 'Dr.', '1962-02-19', '2012-08-14', '908 W. Capital Way', 'Tacoma', 'WA', '98401', 'USA', '(206) 555-9482', '3457', @img, 'Leads the sales team.', NULL),
  (2, 'Davolio', 'Nancy', 'Sales Representative', 'Ms.', '1978-12-08', '2013-05-01', '507 20th Ave. E.', 'Seattle', 'WA', '98122', 'USA', '(206) 555-9857', '5467', @img, 'Key accounts on the west coast.', 1),
  (3, 'Leverling', 'Janet', 'Sales Representative', 'Ms.', '1983-08-30', '2014-04-01', '722 Moss Bay Blvd.', 'Kirkland', 'WA', '98033', 'USA', '(206) 555-3412', '3355', @img, 'Food and beverage specialist.', 1),
  (4, 'Buchanan', 'Steven', 'Sales Manager', 'Mr.', '1975-03-04', '2013-10-17', '14 Garrett Hill', 'London', NULL, 'SW1 8JR', 'UK', '(71) 555-4848', '3453', @img, 'Manages the European office.', 1),
  (5, 'Suyama', 'Michael', 'Sales Representative', 'Mr.', '1983-07-02', '2015-10-17', 'Coventry House', 'London', NULL, 'EC2 7JR', 'UK', '(71) 555-7773', '428', @img, 'Covers the UK.', 4),
  (6, 'Dodsworth', 'Anne', 'Sales Representative', 'Ms.', '1986-01-27', '2016-11-15', '7 Houndstooth Rd.', 'London', NULL, 'WG2 7LT', 'UK', '(71) 555-4444', '452', @img, 'Speaks French and German.', 4);

INSERT INTO Shippers (CompanyName, Phone, SmallIcon) VALUES
  ('Speedy Express', '(503) 555-9831', @img), ('United Package', '(503) 555-3199', @img), ('Federal Shipping', '(503) 555-9931', @img);

INSERT INTO Suppliers (CompanyName, ContactName, ContactTitle, Address, City, Region, PostalCode, Country, Phone, Fax, HomePage) VALUES
  ('Exotic Liquids', 'Charlotte Cooper', 'Purchasing Manager', '49 Gilbert St.', 'London', NULL, 'EC1 4SD', 'UK', '(171) 555-2222', NULL, NULL),
  ('New Orleans Cajun Delights', 'Shelley Burke', 'Order Administrator', 'P.O. Box 78934', 'New Orleans', 'LA', '70117', 'USA', '(100) 555-4822', NULL, NULL),
  ('Tokyo Traders', 'Yoshi Nagase', 'Marketing Manager', '9-8 Sekimai', 'Tokyo', NULL, '100', 'Japan', '(03) 3555-5011', NULL, NULL),
  ('Cooperativa de Quesos', 'Antonio del Valle', 'Export Administrator', 'Calle del Rosal 4', 'Oviedo', 'Asturias', '33007', 'Spain', '(98) 598 76 54', NULL, NULL),
  ('Heli Suesswaren', 'Petra Winkler', 'Sales Manager', 'Tiergartenstr. 5', 'Berlin', NULL, '10785', 'Germany', '(010) 9984510', NULL, NULL),
  ('Refrescos Americanas', 'Carlos Diaz', 'Marketing Manager', 'Av. das Americanas 12', 'Sao Paulo', NULL, '5442', 'Brazil', '(11) 555 4640', NULL, NULL);

INSERT INTO Products (ProductName, QuantityPerUnit, UnitPrice, UnitsInStock, UnitsOnOrder, ReorderLevel, Discontinued) VALUES
  ('Chai', '10 boxes x 20 bags', 18.00, 39, 0, 10, 0),
  ('Chang', '24 - 12 oz bottles', 19.00, 17, 40, 25, 0),
  ('Aniseed Syrup', '12 - 550 ml bottles', 10.00, 13, 70, 25, 0),
  ('Cajun Seasoning', '48 - 6 oz jars', 22.00, 53, 0, 0, 0),
  ('Ikura', '12 - 200 ml jars', 31.00, 31, 0, 0, 0),
  ('Queso Cabrales', '1 kg pkg.', 21.00, 22, 30, 30, 0),
  ('Schoggi Schokolade', '100 - 100 g pieces', 43.90, 49, 0, 30, 0),
  ('Guarana Fantastica', '12 - 355 ml cans', 4.50, 20, 0, 0, 1);

INSERT INTO Product_Categories VALUES (1,1), (2,1), (3,2), (4,2), (5,5), (6,4), (7,3), (8,1), (3,3);
INSERT INTO Suppliers_Products VALUES (1,1), (1,2), (1,3), (2,4), (3,5), (4,6), (5,7), (6,8), (3,1);

INSERT INTO Orders (CustomerID, EmployeeID, OrderDate, RequiredDate, ShippedDate, ShipVia, Freight, ShipName, ShipAddress, ShipCity, ShipRegion, ShipPostalCode, ShipCountry, Paid)
SELECT c.CustomerID, x.e, x.od, x.od + INTERVAL 28 DAY, IF(x.sd < 0, NULL, x.od + INTERVAL x.sd DAY), x.sv, x.fr,
       c.CompanyName, c.Address, c.City, c.Region, c.PostalCode, c.Country, x.paid
FROM (
  SELECT 1 n, 'ALPHA' c, 2 e, @m0 - INTERVAL 4 MONTH + INTERVAL 3 DAY od, 4 sd, 1 sv, 32.38 fr, 1 paid UNION ALL
  SELECT 2, 'BLUEC', 3, @m0 - INTERVAL 4 MONTH + INTERVAL 17 DAY, 6, 2, 11.61, 1 UNION ALL
  SELECT 3, 'CORNE', 4, @m0 - INTERVAL 3 MONTH + INTERVAL 5 DAY, 3, 3, 65.83, 1 UNION ALL
  SELECT 4, 'DELIS', 5, @m0 - INTERVAL 3 MONTH + INTERVAL 20 DAY, 7, 1, 41.34, 1 UNION ALL
  SELECT 5, 'EAGLE', 6, @m0 - INTERVAL 2 MONTH + INTERVAL 2 DAY, 5, 2, 51.30, 1 UNION ALL
  SELECT 6, 'FIEST', 2, @m0 - INTERVAL 2 MONTH + INTERVAL 14 DAY, 2, 3, 58.17, 0 UNION ALL
  SELECT 7, 'GUSTO', 1, @m0 - INTERVAL 2 MONTH + INTERVAL 25 DAY, 9, 1, 22.98, 1 UNION ALL
  SELECT 8, 'NORDK', 3, @m0 - INTERVAL 1 MONTH + INTERVAL 1 DAY, 3, 2, 148.33, 1 UNION ALL
  SELECT 9, 'ALPHA', 4, @m0 - INTERVAL 1 MONTH + INTERVAL 10 DAY, 4, 3, 13.97, 0 UNION ALL
  SELECT 10, 'BLUEC', 5, @m0 - INTERVAL 1 MONTH + INTERVAL 22 DAY, 6, 1, 81.91, 1 UNION ALL
  SELECT 11, 'CORNE', 6, @m0, 2, 2, 140.51, 0 UNION ALL
  SELECT 12, 'EAGLE', 2, @d0 - INTERVAL LEAST(5, DAYOFMONTH(@d0) - 1) DAY, -1, 3, 3.25, 0 UNION ALL
  SELECT 13, 'GUSTO', 3, @d0 - INTERVAL LEAST(2, DAYOFMONTH(@d0) - 1) DAY, -1, 1, 55.09, 0 UNION ALL
  SELECT 14, 'DELIS', 4, @d0, -1, 2, 3.05, 0
) x JOIN Customers c ON c.CustomerID = x.c ORDER BY x.n;

INSERT INTO `Order Details` VALUES
  (1,1,18.00,12,0), (1,3,10.00,10,0), (2,5,31.00,5,0.1), (3,2,19.00,20,0.05), (3,7,43.90,6,0),
  (4,6,21.00,15,0.15), (5,4,22.00,8,0), (5,8,4.50,24,0), (6,1,18.00,30,0.2), (7,7,43.90,2,0),
  (8,2,19.00,40,0.25), (8,5,31.00,10,0), (9,3,10.00,6,0), (10,6,21.00,25,0.1), (10,4,22.00,12,0),
  (11,1,18.00,10,0), (11,8,4.50,50,0.05), (12,7,43.90,3,0), (13,2,19.00,9,0), (14,5,31.00,4,0), (14,6,21.00,7,0);

INSERT INTO AppointmentCategories VALUES (1, 'Business'), (2, 'Personal'), (3, 'Important'), (4, 'Travel'), (5, 'Phone Call');

INSERT INTO Appointments (OwnerID, CustomerID, AppointmentCategoryID, StartDate, EndDate, Subject, Description, Location, AppointmentLayout, RecurrencePattern) VALUES
  (2, 'BLUEC', 1, @d0 + INTERVAL 9 HOUR, @d0 + INTERVAL 10 HOUR, 'Visit Blue Coast Market', 'Present the new beverages.', 'Seattle', NULL, NULL),
  (2, NULL, 5, @d0 + INTERVAL 1 DAY + INTERVAL 14 HOUR, @d0 + INTERVAL 1 DAY + INTERVAL 870 MINUTE, 'Call supplier', NULL, NULL, NULL, NULL),
  (3, NULL, 3, @d0 + INTERVAL 11 HOUR, @d0 + INTERVAL 12 HOUR, 'Weekly sales meeting', 'Review the pipeline.', 'Room 2', NULL, 'Weekly;Interval=1'),
  (3, 'EAGLE', 4, @d0 + INTERVAL 2 DAY + INTERVAL 8 HOUR, @d0 + INTERVAL 2 DAY + INTERVAL 17 HOUR, 'Trip to London', NULL, 'London', NULL, NULL),
  (4, 'CORNE', 1, @d0 - INTERVAL 1 DAY + INTERVAL 15 HOUR, @d0 - INTERVAL 1 DAY + INTERVAL 16 HOUR, 'Contract review', NULL, 'Lyon', NULL, NULL),
  (1, NULL, 2, @d0 + INTERVAL 13 HOUR, @d0 + INTERVAL 14 HOUR, 'Lunch', NULL, NULL, NULL, 'Daily;Interval=1;Count=5');
