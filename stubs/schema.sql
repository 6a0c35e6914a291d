-- Stand-in for the host's SQL Server database: the tables and columns that the plug-in and the
-- stand-ins in this folder read. Dates are text yyyy-MM-dd; NULL reads as "", but a bill without an order has no order attributes.
CREATE TABLE Store (StoreCode INTEGER PRIMARY KEY, StoreBrandName TEXT, Address1 TEXT, Address2 TEXT, Address3 TEXT,
    CityName TEXT, Pincode TEXT, LandLine TEXT, TINNumber TEXT, CSTNumber TEXT, BillFooterMessage1 TEXT, BillFooterMessage2 TEXT);
CREATE TABLE Customer (CustomerCode INTEGER PRIMARY KEY, CustomerName TEXT, BAAddress1 TEXT, BAAddress2 TEXT, BAAddress3 TEXT,
    BACity TEXT, BAPinCode TEXT, BAMobile TEXT);
-- A walk-in bill has no CustomerCode; a bill made from a customer order names the order.
CREATE TABLE BillHeader (StoreCode INTEGER, BillDate TEXT, BillSeries TEXT, BillNumber INTEGER, CustomerCode INTEGER,
    BillTime TEXT, TotalItems INTEGER, ROD REAL, OrderDate TEXT, OrderNumber INTEGER, OrderSeries TEXT,
    PRIMARY KEY (StoreCode, BillDate, BillSeries, BillNumber));
CREATE TABLE BillDetail (StoreCode INTEGER, BillDate TEXT, BillSeries TEXT, BillNumber INTEGER, LineNumber INTEGER,
    ProductName TEXT, Quantity NUMERIC, MRP REAL, Amount REAL, Discount REAL);
CREATE TABLE OrderHeader (StoreCode INTEGER, OrderDate TEXT, OrderSeries TEXT, OrderNumber INTEGER, CustomerName TEXT,
    BillingAddress1 TEXT, BillingAddress2 TEXT, BillingAddress3 TEXT, BillingCity TEXT, ContactNumber TEXT, AdvanceAmount REAL);
CREATE TABLE OptionGroup (OptionGroupID INTEGER PRIMARY KEY, OptionGroupDescription TEXT);
CREATE TABLE OptionParameter (OptionGroupID INTEGER, ParameterID INTEGER, ParameterKey TEXT, ParameterValue TEXT,
    PRIMARY KEY (OptionGroupID, ParameterID));
CREATE TABLE Option4Store (OptionGroupID INTEGER, ParameterID INTEGER, StoreCode INTEGER, StoreSpecificValue TEXT,
    PRIMARY KEY (OptionGroupID, ParameterID, StoreCode));
CREATE TABLE NumberSeries (SeriesName TEXT PRIMARY KEY);
CREATE TABLE Setup (ClientName TEXT);
