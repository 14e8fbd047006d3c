-- The tables of the local LiveLink database as the repositories of this assembly read and write
-- them. LiveLinkService.InstallSchema runs this script once per assembly version; every table is
-- created only when it is missing.

IF OBJECT_ID(N'dbo.tbSalesMain', N'U') IS NULL
CREATE TABLE [dbo].[tbSalesMain] (
    [SalesMainID] bigint IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [RecordType] nvarchar(255) NULL,
    [TransactionID] bigint NULL,
    [RecordSubType] nvarchar(255) NULL,
    [EntityID] int NULL,
    [RegisterID] int NULL,
    [PollDate] nvarchar(20) NULL,
    [PollCount] float NULL,
    [PollAmount] money NULL,
    [ClerkID] int NULL,
    [ClerkName] nvarchar(255) NULL,
    [CustomerID] nvarchar(255) NULL,
    [Synced] int NULL DEFAULT (0),
    [PLUCodeID] bigint NULL,
    [PLUCode] nvarchar(255) NULL,
    [SequenceNo] int NULL,
    [Flag] int NULL,
    [ApplyTax] int NULL,
    [ItemTax] money NULL,
    [ItemDiscount] money NULL,
    [PriceLevel] nvarchar(255) NULL,
    [DateAdded] datetime NULL DEFAULT (GETDATE()),
    [SubTypeDescription] nvarchar(255) NULL,
    [POSTransactionID] bigint NULL,
    [TransactionVersion] int NULL DEFAULT (0),
    [SyncToken] varchar(36) NULL,
    [ParentId] bigint NULL,
    [BusinessDay] datetime NULL,
    [AdditionalInfo] xml NULL
)
GO

IF OBJECT_ID(N'dbo.tbExtendedPOSData', N'U') IS NULL
CREATE TABLE [dbo].[tbExtendedPOSData] (
    [ExtendedPOSId] bigint IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ActionTypeID] int NULL,
    [EntityId] int NULL,
    [POSTransactionId] bigint NULL,
    [BusinessDay] datetime NULL,
    [TransactionDate] datetime NULL,
    [DateAdded] datetime NULL,
    [POSData] varchar(max) NULL,
    [Synced] int NULL DEFAULT (0),
    [SyncToken] nvarchar(36) NULL
)
GO

IF OBJECT_ID(N'dbo.tbLiveLinkMapping', N'U') IS NULL
CREATE TABLE [dbo].[tbLiveLinkMapping] (
    [LiveLinkMappingId] bigint IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [MappingType] nvarchar(50) NULL,
    [Code] nvarchar(50) NULL,
    [Name] nvarchar(200) NULL,
    [Category] nvarchar(50) NULL
)
GO

IF OBJECT_ID(N'dbo.tbLiveSync', N'U') IS NULL
CREATE TABLE [dbo].[tbLiveSync] (
    [LiveSyncID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [EntityID] bigint NULL,
    [Type] nvarchar(100) NULL,
    [HeaderID] int NULL,
    [SyncToken] uniqueidentifier NULL,
    [Created] datetime NULL,
    [Updated] datetime NULL,
    [Synced] tinyint NOT NULL DEFAULT (0)
)
GO

IF OBJECT_ID(N'dbo.tbLocalUsers', N'U') IS NULL
CREATE TABLE [dbo].[tbLocalUsers] (
    [UserId] bigint NOT NULL PRIMARY KEY,
    [UserName] nvarchar(50) NULL,
    [UserPassword] nvarchar(150) NULL,
    [EntityID] bigint NULL,
    [FirstName] nvarchar(35) NULL,
    [LastName] nvarchar(35) NULL,
    [POSIDName] nvarchar(50) NULL,
    [EmployeeId] bigint NULL,
    [EmployeeNumber] nvarchar(50) NULL,
    [Fingerprint] varchar(max) NULL
)
GO

IF OBJECT_ID(N'dbo.tbPOSCommandType', N'U') IS NULL
CREATE TABLE [dbo].[tbPOSCommandType] (
    [POSCommandTypeID] smallint NOT NULL PRIMARY KEY,
    [Type] nvarchar(50) NULL,
    [Description] nvarchar(100) NULL
)
GO

IF OBJECT_ID(N'dbo.tbPOSCommandSettings', N'U') IS NULL
CREATE TABLE [dbo].[tbPOSCommandSettings] (
    [POSCommandSettingsID] int NOT NULL PRIMARY KEY,
    [POSCommandTypeID] smallint NULL,
    [Description] nvarchar(100) NULL,
    [CommandXML] nvarchar(max) NULL
)
GO

IF OBJECT_ID(N'dbo.tbPOSCommandData', N'U') IS NULL
CREATE TABLE [dbo].[tbPOSCommandData] (
    [POSCommandDataID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Type] nvarchar(50) NULL,
    [Options] nvarchar(100) NULL,
    [CommandData] nvarchar(max) NULL,
    [FilePath] nvarchar(256) NULL,
    [ApplyDate] datetime NULL,
    [DateAdded] datetime NULL
)
GO

IF OBJECT_ID(N'dbo.tbStoreInfo', N'U') IS NULL
CREATE TABLE [dbo].[tbStoreInfo] (
    [StoreID] smallint NULL,
    [RegisterID] smallint NULL,
    [UniqueIDCount] bigint NULL,
    [LastDate] nvarchar(40) NULL,
    [LastTransaction] bigint NULL,
    [LastAwake] datetime NULL,
    [Status] tinyint NULL
)
GO

IF OBJECT_ID(N'dbo.tbSessionCommandRequest', N'U') IS NULL
CREATE TABLE [dbo].[tbSessionCommandRequest] (
    [SessionCommandRequestID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SessionCommandId] int NULL,
    [MachineID] nvarchar(100) NULL,
    [CommandType] nvarchar(100) NULL,
    [CommandAction] nvarchar(100) NULL,
    [CommandText] nvarchar(max) NULL,
    [DateAdded] datetime NULL
)
GO

IF OBJECT_ID(N'dbo.tbSessionCommandResponse', N'U') IS NULL
CREATE TABLE [dbo].[tbSessionCommandResponse] (
    [SessionCommandResponseID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SessionCommandID] int NULL,
    [EntityID] bigint NULL,
    [MachineID] nvarchar(100) NULL,
    [ResponseID] int NULL,
    [ResponseDate] datetime NULL,
    [Response] nvarchar(max) NULL,
    [Status] tinyint NULL,
    [DateAdded] datetime NULL
)
GO
