Imports Brinofen.BusinessObjects
Imports Brinofen.Services
Imports Xunit

Public Class OfflineCashupTests
    Implements IClassFixture(Of BackOfficeDatabase)

    ''' <summary>
    ''' Kept for direct SQL reads and seeding; the fixture also points the services at the server.
    ''' </summary>
    Private ReadOnly _db As BackOfficeDatabase

    Public Sub New(ByVal db As BackOfficeDatabase)
        _db = db
    End Sub

    ''' <summary>
    ''' Builds a server-to-client message from a sync token, a starting-float amount and a sync
    ''' type, with a fixed float date and an empty user list, so only those three arguments vary
    ''' between tests.
    ''' </summary>
    Private Shared Function Message(ByVal token As Guid, ByVal floatValue As Decimal, ByVal type As OfflineSyncType) As OfflineCashManagementServerToClient
        Dim info As New OfflineCashManagementServerToClient()
        info.OfflineSync = New OfflineSync() With {.SyncToken = token, .SynchronisationType = type}
        info.OfflineValues = New OfflineFloatValue("1", floatValue, OfflineFloatValue.FloatType.StartingFloat, New DateTime(2024, 1, 2))
        info.Users = New FullUserList()
        Return info
    End Function

    <Fact>
    Public Sub ProcessOfflineData_AppliesAMessageOncePerSyncToken()
        ' A fresh token per test keeps tests independent, because a processed token stays recorded
        ' in the shared database.
        Dim token As Guid = Guid.NewGuid()
        Assert.True(OfflineServiceClient.ProcessOfflineData(11, Message(token, 150D, OfflineSyncType.ChangeRebank)))
        ' The same token again is acknowledged without being applied.
        Assert.True(OfflineServiceClient.ProcessOfflineData(11, Message(token, 999D, OfflineSyncType.ChangeRebank)))
        ' The stored float is 150 from the first message; the second message's 999 was never
        ' written.
        Assert.Equal(150D, Convert.ToDecimal(_db.Scalar("SELECT FloatValue FROM tbOfflineFloatValue WHERE EntityID = 11")))
        ' The service layer reads back the same value.
        Assert.Equal(150D, OfflineServiceShared.GetOfflineValues(11).FloatValue)
    End Sub

    <Fact>
    Public Sub ProcessOfflineData_RollsBackAFailedMessageAndLeavesItsTokenFree()
        Dim token As Guid = Guid.NewGuid()
        ' A reconciliation message without its banking fails half way, after the offline values.
        Assert.False(OfflineServiceClient.ProcessOfflineData(12, Message(token, 75D, OfflineSyncType.CashReconcilliation)))
        ' The offline values written before the failure are rolled back, so none exist for entity
        ' 12, and the token is not recorded, which leaves it free for a retry.
        Assert.Null(OfflineServiceShared.GetOfflineValues(12))
        Assert.False(OfflineServiceShared.DoesSyncTokenExist(token.ToString()))
    End Sub

    <Fact>
    Public Sub UploadQueue_HandsOutEachReadyRecordOnceAndMarksItSent()
        ' The token is bound as @p0 through Execute's positional parameters, and Complete 0 leaves
        ' each record waiting to be sent.
        _db.Execute("INSERT INTO tbOfflineSync (EntityID, SynchronisationType, HeaderID, SyncToken, Complete) VALUES (21, 'ChangeRebank', 5, @p0, 0)", Guid.NewGuid())
        _db.Execute("INSERT INTO tbOfflineSync (EntityID, SynchronisationType, HeaderID, SyncToken, Complete) VALUES (21, 'ChangeReceived', 6, @p0, 0)", Guid.NewGuid())
        ' Both incomplete records for entity 21 count as ready.
        Assert.Equal(2, OfflineServiceShared.GetNumberOfOfflineSyncsReady(21))

        ' The same variable goes to both calls, and the second returns the record with HeaderID 6,
        ' so each call moves past the record it has just handed out.
        Dim searchFrom As Long = -1
        Dim first As OfflineCashManagementClientToServer = OfflineServiceClient.GetOfflineCashManagementDataForUploading(21, searchFrom)
        Dim second As OfflineCashManagementClientToServer = OfflineServiceClient.GetOfflineCashManagementDataForUploading(21, searchFrom)
        Assert.Equal(OfflineSyncType.ChangeRebank, first.OfflineSync.SynchronisationType)
        Assert.Equal(6L, second.OfflineSync.HeaderId)

        OfflineServiceShared.SetSyncRecordComplete(first.OfflineSync)
        ' Handing a record out leaves it ready; only SetSyncRecordComplete drops the count from 2
        ' to 1.
        Assert.Equal(1, OfflineServiceShared.GetNumberOfOfflineSyncsReady(21))
    End Sub

    <Fact>
    Public Sub UploadQueue_HandsOutABankingFloatCountWhoseBankingHasNoDetails()
        _db.Execute("INSERT INTO tbOfflineSync (EntityID, SynchronisationType, HeaderID, SyncToken, Complete) VALUES (22, 'BankingFloatCount', 8, @p0, 0)", Guid.NewGuid())
        ' Adds a banking lookup that returns a header row with BankingID 70 for entity 22 and no
        ' detail rows.
        _db.Execute("CREATE PROCEDURE qryRENVATECOffline_GetBankingByFloatCount (@BankingFloatCountID bigint) AS SELECT 70 AS BankingID, 22 AS EntityID")

        ' The search starts from -1, as in the test above.
        Dim upload As OfflineCashManagementClientToServer = OfflineServiceClient.GetOfflineCashManagementDataForUploading(22, -1)
        Assert.Equal(70L, upload.Banking.BankingHeader.BankingID)
        ' A banking with no detail rows is still uploaded, with an empty detail list and no float
        ' count.
        Assert.Empty(upload.Banking.BankingDetail)
        Assert.Null(upload.FloatCount)
    End Sub

    <Fact>
    Public Sub CashierShiftDeposit_FailsWithoutAnOpenPosDay()
        ' No take-a-number counter for the entity: the day number is 0 and the deposit is refused.
        Dim ex As Exception = Record.Exception(Function() TransactionCashDepositService.CreateCashierShiftDeposit("POS", 31, 4, 1, "2024", Date.Today, Date.Today, 1, 7, "Clerk", "7 Clerk", 1, Date.Now))
        ' Record.Exception gives Nothing when no exception is thrown, so this check also fails if
        ' the deposit succeeds; the error must be an MxException whose message names the day
        ' lookup.
        Assert.IsType(Of RENVATEC.Utilities.MxException)(ex)
        Assert.Contains("Failed to get current day", ex.Message)
    End Sub

End Class
