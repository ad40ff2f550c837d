-- BrivoRix database schema: the tables the program's data layer (src/clsDbSM*.vb) reads and writes.
-- Plain T-SQL: run it as is in an empty database named BrivoRix on SQL Server. The SQL Server
-- stand-in (stubs/SqlServer) builds its SQLite database from this same file.
-- Column lengths are not stated anywhere in the program, so text columns are nvarchar(max).

CREATE TABLE [dbo].[Customer] (
    [CustomerID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Name] nvarchar(max) NOT NULL,
    [CustomerTypeID] int NULL,
    [UpdatedOn] datetime NULL,
    [UpdatedBy] nvarchar(max) NULL,
    [CreatedOn] datetime NULL,
    [CreatedBy] nvarchar(max) NULL,
    [Version] int NOT NULL,
    [System] tinyint NULL,
    [ExternalReference] nvarchar(max) NULL,
    [CurrencyID] int NOT NULL,
    [TaxCodeID] int NULL,
    [PaymentTermsID] int NULL,
    [EDIFileFormat] int NULL,
    [EDIReference] nvarchar(max) NULL,
    [EDIEMail] nvarchar(max) NULL,
    [EDISubjectHeaderSuffix] nvarchar(max) NULL
);
GO

CREATE TABLE [dbo].[Supplier] (
    [SupplierID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Name] nvarchar(max) NOT NULL,
    [SupplierTypeID] int NULL,
    [CurrencyID] int NOT NULL,
    [ExternalReference] nvarchar(max) NULL,
    [TaxCodeID] int NULL,
    [CreatedBy] nvarchar(max) NULL,
    [CreatedOn] datetime NULL,
    [UpdatedBy] nvarchar(max) NULL,
    [UpdatedOn] datetime NULL,
    [System] tinyint NOT NULL,
    [SystemKey] tinyint NOT NULL,
    [Version] int NOT NULL,
    [PaymentTermsID] int NULL,
    [IsMill] bit NOT NULL,
    [IsTransport] bit NOT NULL,
    [EDIFileFormat] int NULL,
    [EDIReference] nvarchar(max) NULL,
    [EDIEMail] nvarchar(max) NULL,
    [EDISubjectHeaderSuffix] nvarchar(max) NULL,
    [RollRefReference] nvarchar(max) NULL,
    [RollRefEDIEmail] nvarchar(max) NULL,
    [RollReferenceInterface] int NULL,
    [POEDIReference] nvarchar(max) NULL,
    [POEDIEmail] nvarchar(max) NULL,
    [POEDIInterfaceOut] int NULL,
    [POEDIInterfaceIn] int NULL,
    [POEDIReferenceReturn] nvarchar(max) NULL,
    [POEDIEmailReturn] nvarchar(max) NULL,
    [FacilityID] int NULL,
    [IsEstimateSupplier] bit NULL
);
GO

CREATE TABLE [dbo].[SalesInvoice] (
    [SalesInvoiceID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Name] nvarchar(max) NOT NULL,
    [Description] nvarchar(max) NULL,
    [SalesInvoiceTypeID] int NOT NULL,
    [InvoiceDate] datetime NOT NULL,
    [StatusID] int NOT NULL,
    [CustomerID] int NOT NULL,
    [CustomerBillingAddressID] int NULL,
    [CustomerReference] nvarchar(max) NULL,
    [OrderCategory] int NULL,
    [CurrencyID] int NULL,
    [ExchangeRateDate] datetime NULL,
    [ExchangeRate] float NULL,
    [PaymentTermsID] int NULL,
    [PaymentDueBy] datetime NULL,
    [TaxCodeID] int NULL,
    [ContractID] int NULL,
    [Notes] nvarchar(max) NULL,
    [Exported] bit NOT NULL,
    [ExportedBy] nvarchar(max) NULL,
    [ExportedOn] datetime NULL,
    [CreatedBy] nvarchar(max) NULL,
    [CreatedOn] datetime NULL,
    [UpdatedBy] nvarchar(max) NULL,
    [UpdatedOn] datetime NULL,
    [Version] int NOT NULL,
    [PaymentReceived] bit NOT NULL,
    [PaymentReceivedBy] nvarchar(max) NULL,
    [PaymentReceivedOn] datetime NULL
);
GO

-- An address belongs to a customer (AddressSourceTypeID 2, SourceKey = CustomerID) or a
-- supplier (AddressSourceTypeID 3, SourceKey = SupplierID).
CREATE TABLE [dbo].[Address] (
    [AddressID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SourceKey] int NOT NULL,
    [AddressSourceTypeID] int NOT NULL,
    [Line1] nvarchar(max) NULL,
    [Line2] nvarchar(max) NULL,
    [Line3] nvarchar(max) NULL,
    [Line4] nvarchar(max) NULL,
    [Postcode] nvarchar(max) NULL,
    [Country] nvarchar(max) NULL
);
GO

-- A contact hangs off an address; GetCustomers/GetSuppliers take the one with PrimaryContact = 1.
CREATE TABLE [dbo].[Contact] (
    [ContactID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AddressID] int NOT NULL,
    [PrimaryContact] bit NOT NULL DEFAULT 0,
    [FirstName] nvarchar(max) NULL,
    [Surname] nvarchar(max) NULL,
    [CompanyNumber] nvarchar(max) NULL,
    [HomeNumber] nvarchar(max) NULL,
    [MobileNumber] nvarchar(max) NULL,
    [Fax] nvarchar(max) NULL,
    [Email1] nvarchar(max) NULL
);
GO
