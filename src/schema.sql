-- SQL Server tables that the service's named SQL reads and writes.

CREATE TABLE Customer (
    CustName NVARCHAR(100) NOT NULL PRIMARY KEY,
    Contact NVARCHAR(100) NULL,
    MainPhone NVARCHAR(30) NULL,
    OtherPhone NVARCHAR(30) NULL,
    Email1 NVARCHAR(80) NULL,
    Email2 NVARCHAR(80) NULL,
    Country NVARCHAR(10) NULL,
    Email3 NVARCHAR(80) NULL,
    Address NVARCHAR(100) NULL,
    City NVARCHAR(30) NULL,
    State NVARCHAR(30) NULL,
    Zip NVARCHAR(20) NULL,
    Fax NVARCHAR(30) NULL,
    TaxID NVARCHAR(30) NULL,
    CreditLimit DECIMAL(38, 20) NULL,
    CustDiscPerc DECIMAL(38, 20) NULL,
    TaxLiability BIT NULL,
    Currency NVARCHAR(10) NULL,
    LastDateModified DATETIME NULL,
    PaymentTerms NVARCHAR(10) NULL,
    WebSite NVARCHAR(80) NULL,
    TaxRegNo NVARCHAR(30) NULL,
    IncludeInShopify BIT NULL,
    PaymentMethod NVARCHAR(10) NULL,
    ShipMethod NVARCHAR(10) NULL,
    FolderLink NVARCHAR(250) NULL,
    CustGroup NVARCHAR(20) NULL,
    SellerCode NVARCHAR(20) NULL,
    Blocked BIT NULL,
    PricesInclVAT BIT NULL
);

CREATE TABLE CustomerContact (
    CustName NVARCHAR(100) NOT NULL,
    ContactNo NVARCHAR(20) NOT NULL,
    PRIMARY KEY (CustName, ContactNo)
);

CREATE TABLE UOM (
    UOMName NVARCHAR(10) NOT NULL PRIMARY KEY,
    UPCCode NVARCHAR(50) NULL,
    ModifiedOn DATETIME NULL
);

CREATE TABLE Location (
    LocationName NVARCHAR(10) NOT NULL PRIMARY KEY,
    Company NVARCHAR(100) NULL,
    ModifiedOn DATETIME NULL
);
