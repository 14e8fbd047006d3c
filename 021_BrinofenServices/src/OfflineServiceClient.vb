' Offline cash-management data on the client is read and written through shared methods that wrap
' data-layer calls. Most wrappers catch exceptions and pass them to the "Service Policy" exception
' policy, rethrowing only when the policy asks; otherwise they return a preset default such as
' Nothing, False, -1 or Short.MinValue. GetOfflineCashManagementDataForUploading builds an upload
' packet from the next pending sync record, choosing which records to attach by sync type.
' ProcessOfflineSettings and ProcessOfflineData apply packets sent by the server: the first
' replaces settings step by step, and the second writes data inside one database transaction
' guarded by a sync token so a resent packet is not applied twice. The private Clear methods share
' one fixed interval and take the caller's transaction.
Imports Brinofen.BusinessObjects
Imports Brinofen.Data
Imports System.Messaging
Imports Brinofen.BusinessObjects.Exceptions
Imports System.Exception
Imports System.Data.SqlClient
Imports RENVATEC.Utilities
Imports Framework = Microsoft.Practices.EnterpriseLibrary

Public Class OfflineServiceClient
    ''' <summary>
    ''' Every Clear query below gets this same value, so changing it changes the interval for all of
    ''' them together.
    ''' </summary>
    Private Const _clearInterval As Integer = 365 ' no need to be configurable as it does not affect user functionality

    ''' <summary>
    ''' Finds the currency for the entity and returns its denomination set. The result stays Nothing
    ''' if the policy swallows an error, including a NullReferenceException when no currency comes
    ''' back.
    ''' </summary>
    Public Shared Function GetDenominationSet(ByVal entityId As Long) As DenominationSet
        Dim _DenominationSet As Brinofen.BusinessObjects.DenominationSet = Nothing
        Try

            _DenominationSet = (CurrencyService.GetByEntity(entityId)).GetDenominationSet

        Catch ex As Exception
            If Framework.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return _DenominationSet
    End Function

    ''' <summary>
    ''' No lookup is made; the returned Period is a placeholder with no fiscal year and PeriodNo set
    ''' to Int32.MinValue, which callers can test for.
    ''' </summary>
    Public Shared Function GetCurrentPeriod() As Period
        Dim emptyPeriod As New Period()
        emptyPeriod.sFiscalYear = Nothing
        emptyPeriod.PeriodNo = Int32.MinValue
        Return emptyPeriod
    End Function

    ''' <summary>
    ''' Both dates are ByRef and go straight to the data call, so any values it assigns reach the
    ''' caller. The result stays -32768 (Short.MinValue) only when the policy swallows an error,
    ''' which lets callers tell that case apart from a returned count.
    ''' </summary>
    Public Shared Function GetStartOfDay(ByRef startofday As DateTime, ByRef businessday As DateTime) As Integer
        Dim affected As Integer = Short.MinValue
        Try
            affected = OfflineCashUpData.mxOfflineCashUp_StartOfDay(startofday, businessday)
        Catch ex As Exception
            If Framework.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return affected
    End Function

    ''' <summary>
    ''' Returns -1 when the policy swallows an error.
    ''' </summary>
    Public Shared Function CashierCashUpTotalsWithoutCashierOpen() As Integer
        Dim affected As Integer = -1
        Try
            affected = OfflineCashUpData.mxOfflineCashUp_CashiersWithoutCashierOpen()
        Catch ex As Exception
            If Framework.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return affected
    End Function

    ''' <summary>
    ''' Same pattern as CashierCashUpTotalsWithoutCashierOpen, with -1 on a swallowed error.
    ''' </summary>
    Public Shared Function CashierCashUpTotals() As Integer
        Dim affected As Integer = -1
        Try
            affected = OfflineCashUpData.mxOfflineCashUp_Cashiers()
        Catch ex As Exception
            If Framework.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return affected
    End Function

    'Cashier Clerk List Method for Offline Cash Up
    Public Shared Function GetCashiersForOfflineCashUp() As BusinessUserList
        Dim data As Brinofen.BusinessObjects.BusinessUserList = Nothing

        Try
            ' The reader is disposed when the Using block ends, so the BusinessUserList has to be
            ' built from it inside its constructor.
            Using r As IDataReader = OfflineCashUpData.mxOfflineCashUp_GetClerks_Reader()
                data = New BusinessUserList(r)
            End Using
        Catch ex As Exception
            If Framework.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return data
    End Function

    Public Shared Function IsBaseDataLoaded(ByVal registerFloatCheck As Boolean) As Boolean
        Dim isBaseDataAvailable As Boolean = False
        Try
            ' The registerFloatCheck flag is passed through unchanged; False comes back if the
            ' policy swallows an error.
            isBaseDataAvailable = OfflineDataClient.qryRENVATECOffline_IsBaseDataAvailable_Scalar(registerFloatCheck)
        Catch ex As Exception
            If Framework.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return isBaseDataAvailable

    End Function


    ''' <summary>
    ''' There is no Try here, so any data error reaches the caller. searchFromSyncId is ByRef and is
    ''' handed to GetNextRecordToSync, so its value after the call is whatever that method leaves in
    ''' it.
    ''' </summary>
    Public Shared Function GetOfflineCashManagementDataForUploading(ByVal entityID As Long, ByRef searchFromSyncId As Long) As OfflineCashManagementClientToServer
        Dim offlinedata As New OfflineCashManagementClientToServer

        'get the next header
        Dim sync As OfflineSync = OfflineServiceShared.GetNextRecordToSync(entityID, searchFromSyncId)
        offlinedata.OfflineSync = sync


        'get the offline values
        offlinedata.OfflineValues = OfflineServiceShared.GetOfflineValues(entityID)

        ' VB Select Case never falls through, so the CashReconcilliation branch behaves the same
        ' without Exit Select. Types with no branch here, such as UserUpdate, send only the sync
        ' header and offline values.
        Select Case sync.SynchronisationType
            Case OfflineSyncType.Banking
                offlinedata.Banking = OfflineServiceShared.GetOfflineBanking(sync.HeaderId)
                Dim BankingDeposit As BankingDeposit = OfflineServiceShared.GetOfflineBankingDeposit(sync.HeaderId)
                offlinedata.BankingDeposit = BankingDeposit
                ' For Banking, the float count is found through the banking header's CashCountID,
                ' not through the sync HeaderId.
                offlinedata.FloatCount = OfflineServiceShared.GetFloatCount(offlinedata.Banking.BankingHeader.CashCountID)
                Exit Select
            Case OfflineSyncType.CashReconcilliation
                offlinedata.Banking = OfflineServiceShared.GetOfflineBanking(sync.HeaderId)
                Dim BankingDeposit As BankingDeposit = OfflineServiceShared.GetOfflineBankingDeposit(sync.HeaderId)
                offlinedata.BankingDeposit = BankingDeposit
            Case OfflineSyncType.CashUp
                offlinedata.CashDeposit = OfflineServiceShared.GetCashUp(sync.HeaderId)
                ' CInt narrows the Long HeaderId and throws OverflowException if it is outside the
                ' Int32 range.
                offlinedata.RegisterFloatMovement = OfflineServiceShared.GetOfflineRegisterFloatMovement(entityID, RegisterFloatMovementType.ClosingFloatCount, CInt(sync.HeaderId))
                Exit Select

            Case OfflineSyncType.StartingFloatCount
                offlinedata.FloatMovement = OfflineServiceShared.GetOfflineFloatRecord(sync.HeaderId)
                ' Nothing passed for the movement type becomes the enum's zero value in VB.
                offlinedata.RegisterFloatMovement = OfflineServiceShared.GetOfflineRegisterFloatMovement(entityID, Nothing, CInt(sync.HeaderId))
                offlinedata.FloatCount = OfflineServiceShared.GetFloatCount(sync.HeaderId)
                Exit Select

            Case OfflineSyncType.SafeCount
                ' The float count has to be loaded first because its TransactionCashCountID is the
                ' key for the float movement on the next line.
                offlinedata.FloatCount = OfflineServiceShared.GetFloatCount(sync.HeaderId, True)
                offlinedata.FloatMovement = OfflineServiceShared.GetOfflineFloatRecord(offlinedata.FloatCount.CashCount.TransactionCashCountID)
                Exit Select

            Case OfflineSyncType.BankingFloatCount
                ' Here HeaderId identifies a float count, and the banking is looked up from it.
                offlinedata.Banking = OfflineServiceShared.GetOfflineBankingByFloatCount(sync.HeaderId)
                If offlinedata.Banking.BankingDetail.Count > 0 Then
                    ' The float count is reached through the first banking detail's
                    ' BankingFloatCountID. It and its movement are loaded only when details exist.
                    offlinedata.FloatCount = OfflineServiceShared.GetFloatCount(offlinedata.Banking.BankingDetail(0).Transaction.BankingFloatCountID)
                    offlinedata.FloatMovement = OfflineServiceShared.GetOfflineFloatRecord(offlinedata.FloatCount.CashCount.TransactionCashCountID)
                End If
                Exit Select

            Case OfflineSyncType.FourEyesPendingFloatCount
                offlinedata.FloatCount = OfflineServiceShared.GetFloatCount(sync.HeaderId)
                ' Same two-step load as SafeCount, without the True flag.
                offlinedata.FloatMovement = OfflineServiceShared.GetOfflineFloatRecord(offlinedata.FloatCount.CashCount.TransactionCashCountID)
                Exit Select

            Case OfflineSyncType.AuditMessage
                offlinedata.AuditItem = OfflineServiceShared.GetOfflineAuditItem(sync.HeaderId)
        End Select

        ' The whole packet is serialised to the trace log before it is returned.
        MxLogger.LogInformationToTrace(offlinedata.SerializeToXml)

        Return offlinedata
    End Function

    Public Shared Function ProcessOfflineSettings(ByVal entityID As Integer, ByVal offlineInfo As OfflineCashManagementServerToClient) As Boolean
        Dim result As Boolean = False
        Try
            result = ReplaceOfflineSettings(entityID, offlineInfo)
            ' AndAlso skips the entity status update once replacing settings has failed.
            result = result AndAlso OfflineSettingsService.UpdateEntityAndStatus(offlineInfo.EntityStatus)
            ' Offline values are applied only when present with a FloatValue of zero or more, so a
            ' negative FloatValue means there is nothing to apply. Any exception goes to the
            ' client handler and gives False, never a rethrow; no transaction is used here.
            If Not offlineInfo.OfflineValues Is Nothing AndAlso offlineInfo.OfflineValues.FloatValue >= 0 Then
                result = result AndAlso OfflineServiceShared.UpdateOfflineValues(entityID, offlineInfo.OfflineValues)
            End If
        Catch ex As Exception
            MxClientExceptionHandler.HandleException(ex, "Service Policy")
            result = False
        End Try
        Return result
    End Function

    Public Shared Function ProcessOfflineData(ByVal entityID As Integer, ByVal offlineInfo As OfflineCashManagementServerToClient) As Boolean

        ' This line and the token check are outside the Try, so a missing OfflineSync or a failing
        ' lookup throws to the caller instead of returning False.
        Dim syncToken = offlineInfo.OfflineSync.SyncToken.ToString("")
        'check if the sync token already exists
        If OfflineServiceShared.DoesSyncTokenExist(syncToken) Then
            ' A token that is already stored means this packet was applied before, so it is
            ' reported as success and nothing is written again.
            Return True
        End If

        'sync token does not exists, process the offline data.


        Dim transaction = DataUtility.BeginTransaction

        Dim result As Boolean
        result = False
        Try
            With offlineInfo
                'update offline values
                If Not .OfflineValues Is Nothing AndAlso .OfflineValues.FloatValue >= 0 Then
                    OfflineServiceShared.UpdateOfflineValues(entityID, .OfflineValues, transaction)
                End If

                ' Process OfflineSync records according to type
                Select Case offlineInfo.OfflineSync.SynchronisationType
                    Case OfflineSyncType.Banking
                        ' The float count is saved first so that its returned id can be set as the
                        ' header's CashCountID before the banking is written.
                        Dim floatCountID = OfflineServiceShared.ProcessFloatCount(.FloatCount, transaction)
                        .Banking.BankingHeader.CashCountID = floatCountID
                        Dim bankingID = OfflineServiceShared.ProcessBanking(.Banking, transaction)
                        ' The deposit is linked through the header's BankingID as it stands after
                        ' ProcessBanking, not through the bankingID returned above.
                        .BankingDeposit.BankingID = .Banking.BankingHeader.BankingID
                        OfflineServiceShared.ProcessBankingDeposit(.BankingDeposit, transaction)
                        Exit Select

                    Case OfflineSyncType.CashReconcilliation
                        'Just add and update banking records without updating float counts
                        OfflineServiceShared.ProcessCashReconcilliationBanking(.Banking.BankingHeader, .BankingDeposit, transaction)
                        Exit Select

                    Case OfflineSyncType.CashUp
                        ' The id returned for the new cash-up links the register float movements
                        ' saved next.
                        Dim cashUpId = OfflineServiceShared.ProcessCashUp(.CashDeposit, transaction)
                        OfflineServiceShared.ProcessRegisterMovement(entityID, .RegisterFloatMovement, cashUpId, transaction)
                        Exit Select

                    Case OfflineSyncType.SafeCount
                        OfflineServiceShared.ProcessFloatCount(.FloatCount, transaction)
                        ' The movement is linked through the float count's TransactionCashCountID,
                        ' not through a returned id as in StartingFloatCount.
                        OfflineServiceShared.ProcessFloatMovement(.FloatMovement, .FloatCount.CashCount.TransactionCashCountID, transaction)
                        Exit Select

                    Case OfflineSyncType.StartingFloatCount
                        Dim cashCountId = OfflineServiceShared.ProcessFloatCount(.FloatCount, transaction)
                        OfflineServiceShared.ProcessFloatMovement(.FloatMovement, cashCountId, transaction)
                        ' CInt throws OverflowException if the returned id is outside the Int32
                        ' range.
                        OfflineServiceShared.ProcessRegisterMovement(entityID, .RegisterFloatMovement, CInt(cashCountId), transaction)
                        Exit Select

                    Case OfflineSyncType.BankingFloatCount
                        OfflineServiceShared.ProcessFloatCount(.FloatCount, transaction)
                        ' Banking is saved only when it has details. The first detail is
                        ' re-pointed at this float count's TransactionCashCountID first, while the
                        ' float movement below is always saved.
                        If .Banking.BankingDetail.Count > 0 Then
                            .Banking.BankingDetail(0).Transaction.BankingFloatCountID = .FloatCount.CashCount.TransactionCashCountID
                            OfflineServiceShared.ProcessBanking(.Banking, transaction)
                        End If
                        OfflineServiceShared.ProcessFloatMovement(.FloatMovement, .FloatCount.CashCount.TransactionCashCountID, transaction)
                        Exit Select

                    Case OfflineSyncType.FourEyesPendingFloatCount
                        OfflineServiceShared.ProcessFloatCount(.FloatCount, transaction)
                        OfflineServiceShared.ProcessFloatMovement(.FloatMovement, .FloatCount.CashCount.TransactionCashCountID, transaction)
                        Exit Select

                    Case OfflineSyncType.UserUpdate
                        OfflineSettingsService.ReplaceAllUserInfo(.Users, .Groups, .GroupUsers, .EntityUsers)
                        Exit Select
                End Select

                ' The token is inserted inside the same transaction, so a rollback removes it too
                ' and a resent packet is then processed again.
                OfflineServiceShared.InsertSyncToken(syncToken, 1, transaction)

            End With

            DataUtility.CommitTransaction(transaction)
            result=True

            'return user list without passwords
            Dim users = New FullUserList()
            For Each user In offlineInfo.Users
                Dim tempUser = New FullUser()
                tempUser.UserID = user.UserID
                tempUser.UserName = user.UserName
                tempUser.EntityID = user.EntityID
                users.Add(tempUser)
            Next
            offlineInfo.Users = users
            ' Logs the packet after the user list has been stripped.
            MxLogger.LogInformationToTrace(offlineInfo.SerializeToXml)

        Catch ex As Exception
            MxClientExceptionHandler.HandleException(ex, "Service Policy")
            DataUtility.RollbackTransaction(transaction)
            result = False
        End Try
        Return result
    End Function

    Private Shared Function ReplaceOfflineSettings(ByVal entityid As Long, ByVal offlineCashupInfo As OfflineCashManagementServerToClient) As Boolean
        Dim replaceFailedResult As Integer = 1
        Dim result As Boolean = False
        With offlineCashupInfo
            ' The Integer 1 converts to True, so the chain is decided by the Replace calls alone.
            ' AndAlso stops at the first step that returns False, which leaves later settings
            ' unreplaced.
            result = replaceFailedResult AndAlso
                OfflineSettingsService.ReplaceCashupSettings(.OfflineCashUpSettings) AndAlso
                OfflineSettingsService.ReplaceBankingSettings(.OfflineBankingSettings) AndAlso
                OfflineSettingsService.ReplaceFloatCountSettings(.OfflineFloatCountSettings) AndAlso
                OfflineSettingsService.ReplaceBankingDepositSettings(.OfflineBankingDepositSettings) AndAlso
                OfflineSettingsService.ReplaceCustomisations(.OfflineCustomisations) AndAlso
                OfflineSettingsService.ReplaceCustomisationEntities(.OfflineCustomisationEntities) AndAlso
                OfflineSettingsService.ReplacePolledDataTranslations(.PolledDataTranslations) AndAlso
                OfflineSettingsService.ReplacePollPOS(.PollPos) AndAlso
                OfflineSettingsService.ReplaceControlInfo(.ControlInfo) AndAlso
                OfflineSettingsService.ReplaceControlInfoSystemCode(.ControlInfoSystemCode) AndAlso
                OfflineSettingsService.ReplaceAllUserInfo(.Users, .Groups, .GroupUsers, .EntityUsers) AndAlso
                OfflineSettingsService.ReplaceAllCurrencyInfo(.OfflineCurrency) AndAlso
                OfflineSettingsService.ReplaceAllSystemInfo(.OfflineSystem)
            ' The float movement and latest register movements are processed whether or not the
            ' chain succeeded, and their outcome does not affect the returned result.
            OfflineServiceShared.ProcessFloatMovement(.FloatMovement, Nothing)
            OfflineServiceShared.ProcessLatestRegisterMovements(entityid, .RegisterFloatMovement)
        End With

        Return result
    End Function

    Public Shared Sub InsertSyncRecordNoSession(ByVal syncType As OfflineSyncType, ByVal headerId As Long, ByVal entityId As Long)
        Try
            ' The sync type is stored as its enum name, for example "Banking", and no transaction
            ' is passed.
            OfflineSyncData.qryRENVATECOfflineSync_Insert_Scalar(entityId, syncType.ToString(), headerId, Nothing)
        Catch ex As Exception
            If Framework.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
    End Sub

    ''' <summary>
    ''' This method and the other Clear methods take the caller's transaction so several clears can
    ''' be committed or rolled back together; each passes the shared interval.
    ''' </summary>
    Private Shared Sub ClearBankingRecords(ByVal transaction As SqlTransaction)
        Try
            OfflineDataClient.qryRENVATECOffline_ClearBankingRecords(_clearInterval, transaction)
        Catch ex As Exception
            If Framework.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
    End Sub

    Private Shared Sub ClearBankingDepositRecords(ByVal transaction As SqlTransaction)
        Try
            OfflineDataClient.qryRENVATECOffline_ClearBankingDepositRecords(_clearInterval, transaction)
        Catch ex As Exception
            If Framework.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
    End Sub

    Private Shared Sub ClearCashDepositRecords(ByVal transaction As SqlTransaction)
        Try
            OfflineDataClient.qryRENVATECOffline_ClearCashDepositRecords(_clearInterval, transaction)
        Catch ex As Exception
            If Framework.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
    End Sub

    Private Shared Sub ClearFloatMovements(ByVal transaction As SqlTransaction)
        Try
            OfflineDataClient.qryRENVATECOffline_ClearFloatMovements(_clearInterval, transaction)
        Catch ex As Exception
            If Framework.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
    End Sub

    Private Shared Sub ClearRegisterFloatMovements(ByVal transaction As SqlTransaction)
        Try
            OfflineDataClient.qryRENVATECOffline_ClearRegisterFloatMovements(_clearInterval, transaction)
        Catch ex As Exception
            If Framework.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
    End Sub

    Private Shared Sub ClearFloatCounts(ByVal transaction As SqlTransaction)
        Try
            ' Clears cash counts and then banking float counts; if the first query throws, the
            ' second does not run.
            OfflineDataClient.qryRENVATECOffline_ClearCashCounts(_clearInterval, transaction)
            OfflineDataClient.qryRENVATECOffline_ClearBankingFloatCounts(_clearInterval, transaction)
        Catch ex As Exception
            If Framework.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
    End Sub

    Public Shared Function GetFloatFromControlInfo(entityId As Long, openDate As DateTime, closeDate As DateTime, clerkName As String) As Double
        Try
            Return Convert.ToDouble(OfflineDataClient.qryRENVATECOffline_GetFloatFromControlInfo_Scalar(entityId, openDate, closeDate, clerkName, Nothing))
        Catch ex As Exception
            If Framework.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
    End Function

    ''' <summary>
    ''' gets the transaction count by clerknames with open shift and no periods open
    ''' </summary>
    ''' <param name="transactionDate">transactionDate</param>
    ''' <param name="entityId">entityId</param>
    ''' <returns>DataSet</returns>
    Public Shared Function GetTransactionCountByClerkName(ByVal transactionDate As DateTime, ByVal entityId As Long, clerkname As String) As DataSet
        Dim rs As DataSet = Nothing
        Try
            rs = OfflineDataClient.qryRENVATECTransactionSummary_GetTransactionCountByClerkName(transactionDate, entityId, clerkname)
        Catch ex As Exception
            If Framework.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ' Callers get Nothing both when the query error was swallowed and when DataSetValid
        ' rejects the result.
        If ServicesUtility.DataSetValid(rs) Then
            Return rs
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Same pattern as GetTransactionCountByClerkName, filtered by entity, date range, register
    ''' number and clerk name.
    ''' </summary>
    Public Shared Function ListByRegisterNumberForCashup(ByVal entityID As Long, openDate As DateTime, closeDate As DateTime, registerNumber As Integer, clerkName As String) As DataSet
        Dim rs As DataSet = Nothing
        Try
            rs = OfflineDataClient.qryRENVATECTransactionControlInfo_ListByRegisterNumberForCashup(entityID, openDate, closeDate, registerNumber, clerkName)
        Catch ex As Exception
            If Framework.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ' Nothing here can mean either a swallowed query error or a result that DataSetValid
        ' rejected.
        If ServicesUtility.DataSetValid(rs) Then
            Return rs
        Else
            Return Nothing
        End If
    End Function


End Class
