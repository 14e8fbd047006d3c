-- The offline cash-up sync queue of the back-office database: the local changes waiting to go up
-- (tbOfflineSync), the tokens of changes already taken from the server (tbOfflineSyncToken) and
-- the current offline float value of each entity (tbOfflineFloatValue), with the procedures
-- OfflineServiceShared and OfflineServiceClient call. Installed by DatabaseIntallerService.
IF OBJECT_ID(N'dbo.tbOfflineSync', N'U') IS NULL
CREATE TABLE dbo.tbOfflineSync (OfflineSyncID int IDENTITY(1,1) NOT NULL PRIMARY KEY, EntityID bigint NOT NULL, SynchronisationType nvarchar(50) NOT NULL,
    HeaderID bigint NOT NULL, SyncToken uniqueidentifier NOT NULL DEFAULT (NEWID()), Complete bit NOT NULL DEFAULT 0)
GO
IF OBJECT_ID(N'dbo.tbOfflineSyncToken', N'U') IS NULL
CREATE TABLE dbo.tbOfflineSyncToken (SyncToken nvarchar(36) NOT NULL PRIMARY KEY, Status int NOT NULL, Received datetime NOT NULL)
GO
IF OBJECT_ID(N'dbo.tbOfflineFloatValue', N'U') IS NULL
CREATE TABLE dbo.tbOfflineFloatValue (EntityID bigint NOT NULL PRIMARY KEY, FloatNumber nvarchar(20) NULL, FloatValue decimal(19,4) NOT NULL, Type int NOT NULL, TimeStamp datetime NULL)
GO
IF OBJECT_ID(N'dbo.qryRENVATECOfflineSync_Insert', N'P') IS NOT NULL DROP PROCEDURE dbo.qryRENVATECOfflineSync_Insert
GO
CREATE PROCEDURE dbo.qryRENVATECOfflineSync_Insert (@EntityId bigint, @SyncType nvarchar(50), @HeaderId bigint)
AS
INSERT INTO dbo.tbOfflineSync (EntityID, SynchronisationType, HeaderID) VALUES (@EntityId, @SyncType, @HeaderId)
SELECT SCOPE_IDENTITY()
GO
IF OBJECT_ID(N'dbo.qryRENVATECOfflineSync_CountReady', N'P') IS NOT NULL DROP PROCEDURE dbo.qryRENVATECOfflineSync_CountReady
GO
CREATE PROCEDURE dbo.qryRENVATECOfflineSync_CountReady (@EntityID bigint)
AS
SELECT COUNT(*) FROM dbo.tbOfflineSync WHERE EntityID = @EntityID AND Complete = 0
GO
IF OBJECT_ID(N'dbo.qryRENVATECOfflineSync_GetNext', N'P') IS NOT NULL DROP PROCEDURE dbo.qryRENVATECOfflineSync_GetNext
GO
CREATE PROCEDURE dbo.qryRENVATECOfflineSync_GetNext (@EntityID bigint, @SearchFromSyncID bigint)
AS
SELECT TOP 1 OfflineSyncID, HeaderID, SynchronisationType, SyncToken FROM dbo.tbOfflineSync
WHERE EntityID = @EntityID AND Complete = 0 AND OfflineSyncID > @SearchFromSyncID ORDER BY OfflineSyncID
GO
IF OBJECT_ID(N'dbo.qryRENVATECOfflineSync_SetComplete', N'P') IS NOT NULL DROP PROCEDURE dbo.qryRENVATECOfflineSync_SetComplete
GO
CREATE PROCEDURE dbo.qryRENVATECOfflineSync_SetComplete (@SyncToken uniqueidentifier)
AS
UPDATE dbo.tbOfflineSync SET Complete = 1 WHERE SyncToken = @SyncToken
GO
IF OBJECT_ID(N'dbo.qryRENVATECOfflineSyncToken_Exists', N'P') IS NOT NULL DROP PROCEDURE dbo.qryRENVATECOfflineSyncToken_Exists
GO
CREATE PROCEDURE dbo.qryRENVATECOfflineSyncToken_Exists (@SyncToken nvarchar(36))
AS
SELECT COUNT(*) FROM dbo.tbOfflineSyncToken WHERE SyncToken = @SyncToken
GO
IF OBJECT_ID(N'dbo.qryRENVATECOfflineSyncToken_Insert', N'P') IS NOT NULL DROP PROCEDURE dbo.qryRENVATECOfflineSyncToken_Insert
GO
CREATE PROCEDURE dbo.qryRENVATECOfflineSyncToken_Insert (@SyncToken nvarchar(36), @Status int)
AS
INSERT INTO dbo.tbOfflineSyncToken (SyncToken, Status, Received) VALUES (@SyncToken, @Status, GETDATE())
GO
IF OBJECT_ID(N'dbo.qryRENVATECOffline_GetOfflineValues', N'P') IS NOT NULL DROP PROCEDURE dbo.qryRENVATECOffline_GetOfflineValues
GO
CREATE PROCEDURE dbo.qryRENVATECOffline_GetOfflineValues (@EntityID bigint)
AS
SELECT FloatNumber, FloatValue, Type, TimeStamp FROM dbo.tbOfflineFloatValue WHERE EntityID = @EntityID
GO
IF OBJECT_ID(N'dbo.qryRENVATECOffline_UpdateOfflineValues', N'P') IS NOT NULL DROP PROCEDURE dbo.qryRENVATECOffline_UpdateOfflineValues
GO
CREATE PROCEDURE dbo.qryRENVATECOffline_UpdateOfflineValues (@EntityID bigint, @FloatNumber nvarchar(20), @FloatValue decimal(19,4), @Type int, @TimeStamp datetime)
AS
IF EXISTS (SELECT 1 FROM dbo.tbOfflineFloatValue WHERE EntityID = @EntityID)
    UPDATE dbo.tbOfflineFloatValue SET FloatNumber = @FloatNumber, FloatValue = @FloatValue, Type = @Type, TimeStamp = @TimeStamp WHERE EntityID = @EntityID
ELSE
    INSERT INTO dbo.tbOfflineFloatValue (EntityID, FloatNumber, FloatValue, Type, TimeStamp) VALUES (@EntityID, @FloatNumber, @FloatValue, @Type, @TimeStamp)
GO
