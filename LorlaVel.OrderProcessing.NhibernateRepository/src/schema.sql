-- The tables that Model.hbm.xml maps (MariaDB).
DROP TABLE IF EXISTS Items, Orders, Products, Customers;

CREATE TABLE Customers (
    Id CHAR(36) NOT NULL PRIMARY KEY,
    Name VARCHAR(50),
    Email VARCHAR(50),
    Street VARCHAR(50),
    City VARCHAR(50),
    County VARCHAR(50),
    PostCode VARCHAR(50)
);

CREATE TABLE Products (
    Id CHAR(36) NOT NULL PRIMARY KEY,
    Name VARCHAR(50),
    Price DECIMAL(19, 2),
    Stock INT
);

CREATE TABLE Orders (
    Id CHAR(36) NOT NULL PRIMARY KEY,
    Version INT NOT NULL,
    OrderDate DATETIME,
    CustomerId CHAR(36) REFERENCES Customers (Id),
    DespatchStreet VARCHAR(50),
    DespatchCity VARCHAR(50),
    DespatchCounty VARCHAR(50),
    DespatchPostCode VARCHAR(50),
    Status INT,
    ShippedDate DATETIME NULL
);

CREATE TABLE Items (
    Id CHAR(36) NOT NULL PRIMARY KEY,
    OrderId CHAR(36) REFERENCES Orders (Id),
    ProductId CHAR(36) REFERENCES Products (Id),
    Qty INT,
    Price DECIMAL(19, 2)
);
