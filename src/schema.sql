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

CREATE TABLE SyncStatus (
    TableKey NVARCHAR(50) NOT NULL PRIMARY KEY,
    LastSyncd DATETIME NULL
);

CREATE TABLE ItemLocQty (
    LocationCode NVARCHAR(10) NOT NULL,
    ItemNo NVARCHAR(20) NOT NULL,
    QtyOnHand DECIMAL(38, 20) NULL,
    QtyAvailable DECIMAL(38, 20) NULL,
    QtyOnSalesOrder DECIMAL(38, 20) NULL,
    QtyOnPurchOrder DECIMAL(38, 20) NULL,
    QtyInTransit DECIMAL(38, 20) NULL,
    QtyOnHold DECIMAL(38, 20) NULL,
    QtyOffsite DECIMAL(38, 20) NULL,
    PRIMARY KEY (LocationCode, ItemNo)
);

CREATE TABLE ShipAgent (
    Code NVARCHAR(10) NOT NULL PRIMARY KEY,
    Name NVARCHAR(50) NULL,
    ModifiedAt DATETIME NULL
);

-- Documents made on the handhelds, waiting (Status 'Pending') to be sent to the API.
CREATE TABLE HandDocHeader (
    DocNo NVARCHAR(20) NOT NULL,
    UserName NVARCHAR(50) NOT NULL,
    DocType NVARCHAR(20) NOT NULL,
    CustomerNo NVARCHAR(20) NULL,
    ExternalDocNo NVARCHAR(35) NULL,
    DocDate DATETIME NULL,
    Status NVARCHAR(20) NOT NULL,
    ERPDocNo NVARCHAR(20) NULL,
    SentAt DATETIME NULL,
    PRIMARY KEY (DocNo, UserName)
);

CREATE TABLE HandDocLine (
    DocNo NVARCHAR(20) NOT NULL,
    UserName NVARCHAR(50) NOT NULL,
    LineNumber INT NOT NULL,
    ItemNo NVARCHAR(20) NOT NULL,
    UnitOfMeasure NVARCHAR(10) NULL,
    Quantity DECIMAL(38, 20) NOT NULL,
    UnitPrice DECIMAL(38, 20) NOT NULL,
    PRIMARY KEY (DocNo, UserName, LineNumber)
);

CREATE TABLE ShipMethod (
    Code NVARCHAR(10) NOT NULL PRIMARY KEY,
    BCID UNIQUEIDENTIFIER NULL,
    Description NVARCHAR(100) NULL,
    BCModTime DATETIME NULL
);

CREATE TABLE ReasonCode (
    Code NVARCHAR(10) NOT NULL PRIMARY KEY,
    Description NVARCHAR(100) NULL,
    Type NVARCHAR(30) NULL,
    AffectsStockLevel BIT NULL,
    DefaultLocationCode NVARCHAR(10) NULL,
    RcDiscount DECIMAL(38, 20) NULL
);

CREATE TABLE TaxCode (
    ID NVARCHAR(20) NOT NULL PRIMARY KEY,
    Description NVARCHAR(20) NULL,
    Rate DECIMAL(38, 20) NULL,
    Status NVARCHAR(30) NULL,
    LastSyncd DATETIME NULL
);

CREATE TABLE SalesRep (
    SystemUserId NVARCHAR(20) NOT NULL PRIMARY KEY,
    Email NVARCHAR(100) NULL,
    Modified DATETIME NULL
);

CREATE TABLE CustPriceGroup (
    CustomerPriceGroupId NVARCHAR(10) NOT NULL PRIMARY KEY,
    DisplayValue NVARCHAR(100) NULL,
    PublicValue BIT NULL,
    Favourite BIT NULL,
    IsDefault BIT NULL
);

CREATE TABLE SalesPrice (
    Article NVARCHAR(20) NOT NULL,
    ValidFromDate NVARCHAR(30) NOT NULL,
    Price DECIMAL(38, 20) NULL,
    ValidFromTime DATETIME NULL,
    Note NVARCHAR(10) NOT NULL,
    Modified DATETIME NULL,
    Created DATETIME NULL,
    Imported BIT NULL,
    Exported BIT NULL,
    AccountNum NVARCHAR(20) NOT NULL,
    SellingUnit DECIMAL(38, 20) NOT NULL,
    Currency NVARCHAR(10) NOT NULL,
    UnitId NVARCHAR(10) NOT NULL,
    Favourite BIT NULL,
    ExternalItemId NVARCHAR(50) NULL,
    PRIMARY KEY (Article, ValidFromDate, Note, AccountNum, SellingUnit, Currency, UnitId)
);
