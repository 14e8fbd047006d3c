Imports System.Data.SqlClient
Imports Brinofen.BusinessObjects
Imports Brinofen.Data
Imports Brinofen.BusinessObjects.CashManagement

''' <summary>
''' The offline cash-up records behind OfflineServiceClient: the sync queue (which local change goes
''' up next, sync tokens of changes already applied) and each kind of record read for upload or
''' written from a download. Writes take the caller's transaction and let errors reach it, so that
''' ProcessOfflineData rolls the whole message back.
''' </summary>
Public NotInheritable Class OfflineServiceShared

    Private Sub New()
    End Sub

#Region " Sync queue "

    Public Shared Function GetNumberOfOfflineSyncsReady(ByVal entityId As Long) As Integer
        Dim count As Object = OfflineSyncData.qryRENVATECOfflineSync_CountReady_Scalar(entityId)
        Return If(count Is Nothing OrElse IsDBNull(count), 0, CInt(count))
    End Function

    ''' <summary>
    ''' The first sync record of the entity after searchFromSyncId that is not complete; its id is
    ''' handed back through searchFromSyncId so that the next call goes on after it. Nothing when
    ''' there is none.
    ''' </summary>
    Public Shared Function GetNextRecordToSync(ByVal entityId As Long, ByRef searchFromSyncId As Long) As OfflineSync
        Using reader As IDataReader = OfflineSyncData.qryRENVATECOfflineSync_GetNext_Reader(entityId, searchFromSyncId)
            If Not reader.Read() Then Return Nothing
            Dim sync As New OfflineSync()
            sync.HeaderId = Convert.ToInt64(reader("HeaderID"))
            sync.SynchronisationType = CType([Enum].Parse(GetType(OfflineSyncType), reader("SynchronisationType").ToString(), True), OfflineSyncType)
            sync.SyncToken = New Guid(reader("SyncToken").ToString())
            searchFromSyncId = Convert.ToInt64(reader("OfflineSyncID"))
            Return sync
        End Using
    End Function

    Public Shared Sub SetSyncRecordComplete(ByVal offlineSync As OfflineSync)
        OfflineSyncData.qryRENVATECOfflineSync_SetComplete(offlineSync.SyncToken)
    End Sub

    Public Shared Function DoesSyncTokenExist(ByVal syncToken As String) As Boolean
        Dim count As Object = OfflineSyncData.qryRENVATECOfflineSyncToken_Exists_Scalar(syncToken)
        Return count IsNot Nothing AndAlso Not IsDBNull(count) AndAlso CInt(count) > 0
    End Function

    Public Shared Sub InsertSyncToken(ByVal syncToken As String, ByVal status As Integer, ByVal transaction As SqlTransaction)
        OfflineSyncData.qryRENVATECOfflineSyncToken_Insert(syncToken, status, transaction)
    End Sub

#End Region

#Region " Reads for upload "

    Public Shared Function GetOfflineValues(ByVal entityId As Long) As OfflineFloatValue
        Using reader As IDataReader = OfflineDataClient.qryRENVATECOffline_GetOfflineValues_Reader(entityId)
            Return If(reader.Read(), New OfflineFloatValue(reader, False), Nothing)
        End Using
    End Function

    Public Shared Function GetOfflineBanking(ByVal bankingId As Long) As OfflineBankingRecord
        Return ReadBanking(OfflineDataClient.qryRENVATECOffline_GetBanking_Reader(bankingId))
    End Function

    ''' <summary>
    ''' The banking whose details carry this banking float count.
    ''' </summary>
    Public Shared Function GetOfflineBankingByFloatCount(ByVal bankingFloatCountId As Long) As OfflineBankingRecord
        Return ReadBanking(OfflineDataClient.qryRENVATECOffline_GetBankingByFloatCount_Reader(bankingFloatCountId))
    End Function

    Private Shared Function ReadBanking(ByVal headerReader As IDataReader) As OfflineBankingRecord
        Dim headers As New BankingList(headerReader)
        Dim record As New OfflineBankingRecord()
        record.BankingHeader = If(headers.Count > 0, headers(0), Nothing)
        record.BankingDetail = New OfflineBankingTransactionRecordList()
        If record.BankingHeader IsNot Nothing Then
            Using reader As IDataReader = OfflineDataClient.qryRENVATECOffline_GetBankingTransactions_Reader(record.BankingHeader.BankingID)
                While reader.Read()
                    Dim transaction As New BankingTransaction(reader, False)
                    Dim cashDeposit As TransactionCashDeposit = Nothing
                    If transaction.TransactionCashDepositID > 0 Then
                        cashDeposit = TransactionCashDepositService.GetDepositById(transaction.TransactionCashDepositID)
                    End If
                    record.BankingDetail.Add(New OfflineBankingTransactionRecord(transaction, cashDeposit))
                End While
            End Using
        End If
        Return record
    End Function

    Public Shared Function GetOfflineBankingDeposit(ByVal bankingId As Long) As BankingDeposit
        Using reader As IDataReader = OfflineDataClient.qryRENVATECOffline_GetBankingDeposit_Reader(bankingId)
            Return If(reader.Read(), New BankingDeposit(reader, False), Nothing)
        End Using
    End Function

    ''' <summary>
    ''' A float count with its cash count and register confirmations, found by its banking float
    ''' count id, or with byCashCount by the id of its cash count.
    ''' </summary>
    Public Shared Function GetFloatCount(ByVal id As Long, Optional ByVal byCashCount As Boolean = False) As OfflineFloatCountRecord
        Dim record As New OfflineFloatCountRecord()
        Using reader As IDataReader = OfflineDataClient.qryRENVATECOffline_GetFloatCount_Reader(id, byCashCount)
            If reader.Read() Then record.FloatCountDetail = New FloatCount(reader, False)
        End Using
        Dim cashCountId As Long = If(byCashCount, id, If(record.FloatCountDetail Is Nothing, Long.MinValue, record.FloatCountDetail.FloatCountRefID))
        record.CashCount = TransactionCashCountService.GetCashCountWithDenominations(cashCountId)
        If record.FloatCountDetail IsNot Nothing Then
            record.RegisterConfirmations = New RegisterConfirmationList(OfflineDataClient.qryRENVATECOffline_GetRegisterConfirmations_Reader(record.FloatCountDetail.FloatCountID))
        End If
        Return record
    End Function

    ''' <summary>
    ''' A cash-up deposit with its register count and starting float count.
    ''' </summary>
    Public Shared Function GetCashUp(ByVal transactionCashDepositId As Long) As OfflineCashupRecord
        Dim record As New OfflineCashupRecord()
        record.CashUpDetail = TransactionCashDepositService.GetDepositById(transactionCashDepositId)
        If record.CashUpDetail IsNot Nothing Then
            record.CashCount = TransactionCashCountService.GetCashCountWithDenominations(record.CashUpDetail.RegisterCountRefID)
            record.StartingFloatCount = TransactionCashCountService.GetCashCountWithDenominations(record.CashUpDetail.StartingFloatCountRefID)
        End If
        Return record
    End Function

    ''' <summary>
    ''' The register float movements of the entity that refer to referenceId, of one type or, for
    ''' type 0 (Nothing), of every type, with their summaries.
    ''' </summary>
    Public Shared Function GetOfflineRegisterFloatMovement(ByVal entityId As Long, ByVal movementType As RegisterFloatMovementType, ByVal referenceId As Integer) As RegisterFloatMovementRecord
        Dim typeId As Object = If(movementType = 0, Nothing, CObj(CShort(movementType)))
        Dim record As New RegisterFloatMovementRecord()
        record.Movements = New RegisterFloatMovementList(OfflineDataClient.qryRENVATECOffline_GetRegisterFloatMovements_Reader(entityId, typeId, referenceId))
        record.Summary = New RegisterFloatMovementSummaryList(OfflineDataClient.qryRENVATECOffline_GetRegisterFloatMovementSummaries_Reader(entityId, referenceId))
        Return record
    End Function

    ''' <summary>
    ''' The float movements that refer to a cash count, with their summary.
    ''' </summary>
    Public Shared Function GetOfflineFloatRecord(ByVal referenceId As Long) As FloatMovementRecord
        Dim record As New FloatMovementRecord()
        record.Movements = New FloatMovementList(OfflineDataClient.qryRENVATECOffline_GetFloatMovements_Reader(referenceId))
        Using reader As IDataReader = OfflineDataClient.qryRENVATECOffline_GetFloatMovementSummary_Reader(referenceId)
            If reader.Read() Then record.Summary = New FloatMovementSummary(reader, False)
        End Using
        Return record
    End Function

    Public Shared Function GetOfflineAuditItem(ByVal auditId As Long) As AuditItem
        Using reader As IDataReader = OfflineDataClient.qryRENVATECOffline_GetAuditItem_Reader(auditId)
            Return If(reader.Read(), New AuditItem(reader, False), Nothing)
        End Using
    End Function

#End Region

#Region " Writes from download "

    Public Shared Function UpdateOfflineValues(ByVal entityId As Long, ByVal values As OfflineFloatValue, Optional ByVal transaction As SqlTransaction = Nothing) As Boolean
        With values
            Return OfflineDataClient.qryRENVATECOffline_UpdateOfflineValues(entityId, .FloatNumber, .FloatValue, .Type, .TimeStamp, transaction) > 0
        End With
    End Function

    ''' <summary>
    ''' Stores the cash count (with its denominations), the banking float count and its register
    ''' confirmations. Returns the cash count id.
    ''' </summary>
    Public Shared Function ProcessFloatCount(ByVal record As OfflineFloatCountRecord, Optional ByVal transaction As SqlTransaction = Nothing) As Long
        If record Is Nothing Then Return 0
        Dim cashCountId As Long = 0
        If record.CashCount IsNot Nothing Then
            TransactionCashCountService.UpdateForOfflineCashup(record.CashCount, transaction)
            cashCountId = record.CashCount.TransactionCashCountID
            If record.CashCount.Details IsNot Nothing Then
                For Each detail As CashCountDetail In record.CashCount.Details
                    TransactionCashCountDetailService.Insert(cashCountId, detail.DenominationCode, detail.Loose, detail.Rolls, detail.Total, transaction)
                Next
            End If
        End If
        If record.FloatCountDetail IsNot Nothing Then
            BankingFloatCountService.InsertBankingFloatCount(record.FloatCountDetail, transaction)
        End If
        If record.RegisterConfirmations IsNot Nothing Then
            For Each confirmation As RegisterConfirmation In record.RegisterConfirmations
                OfflineDataClient.qryRENVATECOffline_Replace(confirmation, transaction)
            Next
        End If
        Return cashCountId
    End Function

    ''' <summary>
    ''' Stores the banking header and its transactions (and the cash-ups they bank). Returns the
    ''' banking id.
    ''' </summary>
    Public Shared Function ProcessBanking(ByVal record As OfflineBankingRecord, ByVal transaction As SqlTransaction) As Long
        OfflineDataClient.qryRENVATECOffline_Replace(record.BankingHeader, transaction)
        If record.BankingDetail IsNot Nothing Then
            For Each detail As OfflineBankingTransactionRecord In record.BankingDetail
                OfflineDataClient.qryRENVATECOffline_Replace(detail.Transaction, transaction)
                If detail.CashDeposit IsNot Nothing Then
                    TransactionCashDepositService.UpdateCashDeposit(detail.CashDeposit, transaction)
                End If
            Next
        End If
        Return record.BankingHeader.BankingID
    End Function

    Public Shared Sub ProcessBankingDeposit(ByVal deposit As BankingDeposit, ByVal transaction As SqlTransaction)
        If deposit IsNot Nothing Then BankingDepositService.UpdateForOfflineCashup(deposit, transaction)
    End Sub

    ''' <summary>
    ''' Stores the banking header and its deposit only; float counts stay as they are.
    ''' </summary>
    Public Shared Sub ProcessCashReconcilliationBanking(ByVal header As Banking, ByVal deposit As BankingDeposit, ByVal transaction As SqlTransaction)
        OfflineDataClient.qryRENVATECOffline_Replace(header, transaction)
        If deposit IsNot Nothing Then
            deposit.BankingID = header.BankingID
            BankingDepositService.UpdateForOfflineCashup(deposit, transaction)
        End If
    End Sub

    ''' <summary>
    ''' Stores the cash-up deposit and its two counts. Returns the deposit id.
    ''' </summary>
    Public Shared Function ProcessCashUp(ByVal record As OfflineCashupRecord, ByVal transaction As SqlTransaction) As Integer
        If record.CashCount IsNot Nothing Then TransactionCashCountService.UpdateForOfflineCashup(record.CashCount, transaction)
        If record.StartingFloatCount IsNot Nothing Then TransactionCashCountService.UpdateForOfflineCashup(record.StartingFloatCount, transaction)
        TransactionCashDepositService.InsertAll(record.CashUpDetail, transaction)
        Return CInt(record.CashUpDetail.TransactionCashDepositID)
    End Function

    ''' <summary>
    ''' Stores the register float movements of a cash-up or float count, each pointing at
    ''' referenceId, and their summaries.
    ''' </summary>
    Public Shared Sub ProcessRegisterMovement(ByVal entityId As Long, ByVal record As RegisterFloatMovementRecord, ByVal referenceId As Long, ByVal transaction As SqlTransaction)
        If record Is Nothing Then Return
        If record.Movements IsNot Nothing Then
            For Each movement As RegisterFloatMovement In record.Movements
                movement.EntityID = CInt(entityId)
                movement.ReferenceID = referenceId
                OfflineDataClient.qryRENVATECOffline_Replace(movement, transaction)
            Next
        End If
        If record.Summary IsNot Nothing Then
            For Each summary As RegisterFloatMovementSummary In record.Summary
                OfflineDataClient.qryRENVATECOffline_Replace(summary, transaction)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Stores float movements and their summary; with a cash count id each movement points at it.
    ''' </summary>
    Public Shared Sub ProcessFloatMovement(ByVal record As FloatMovementRecord, ByVal cashCountId As Long, Optional ByVal transaction As SqlTransaction = Nothing)
        If record Is Nothing Then Return
        If record.Movements IsNot Nothing Then
            For Each movement As FloatMovement In record.Movements
                If cashCountId > 0 Then movement.ReferenceID = cashCountId
                OfflineDataClient.qryRENVATECOffline_Replace(movement, transaction)
            Next
        End If
        If record.Summary IsNot Nothing Then OfflineDataClient.qryRENVATECOffline_Replace(record.Summary, transaction)
    End Sub

    ''' <summary>
    ''' Makes the downloaded movements the entity's current register float values.
    ''' </summary>
    Public Shared Sub ProcessLatestRegisterMovements(ByVal entityId As Long, ByVal record As RegisterFloatMovementRecord)
        If record Is Nothing OrElse record.Movements Is Nothing Then Return
        For Each movement As RegisterFloatMovement In record.Movements
            OfflineDataClient.qryRENVATECOffline_ReplaceLatestRegisterFloatMovement(entityId, movement)
        Next
    End Sub

#End Region

End Class
