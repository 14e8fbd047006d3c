' Service layer for banking deposit records that forwards each call to the matching
' BankingDepositData query and returns its row count, DataSet or BankingDepositList. Every method
' sends errors through the "Service Policy" exception policy and rethrows only when the policy
' asks. Otherwise it falls back to its starting value, either -1 or Nothing. Insert,
' UpdateForOfflineCashup and UpdateBagNumber can join a transaction the caller owns. The batch
' UpdateDispatchedStatus opens its own transaction, updates each flagged deposit through the
' private single-deposit overload and UpdateBagNumber, commits, and then writes one audit entry of
' the totals.
Imports Brinofen.BusinessObjects
Imports Brinofen.Data
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling

Public Class BankingDepositService

    Public Shared Function Insert(ByVal bankingID As Long, ByVal transactionDate As Date, ByVal bagNo As String, ByVal amountDeposit As Decimal, ByVal autoBillAmount As Decimal, ByVal manualCashAmount As Decimal, ByVal manualCheckAmount As Decimal, ByVal excludeFromBanking As Boolean, ByVal managerUserID As Long, ByVal witnessUserID As Long, ByVal depositWitnessName As String, ByVal bankingDepositID As Long, Optional ByVal transaction As SqlClient.SqlTransaction = Nothing) As Integer
        ' Callers see -1 whenever the exception policy swallows an error, so a negative result
        ' means the insert did not report success.
        Dim myResult As Integer = -1
        Try
            ' The optional transaction is passed straight through, so the insert commits or rolls
            ' back with the caller's other work when one is given.
            myResult = BankingDepositData.qryRENVATECBankingDeposit_Insert(bankingID, transactionDate, bagNo, amountDeposit _
               , autoBillAmount, manualCashAmount, manualCheckAmount, excludeFromBanking, managerUserID, witnessUserID, depositWitnessName, bankingDepositID, transaction)
        Catch ex As Exception
            ' HandleException returns True when the configured policy asks for a rethrow, and the
            ' bare Throw keeps the original stack trace.
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return myResult
    End Function

    ''' <summary>
    ''' Takes the transaction as a required argument, so this update always runs inside work the
    ''' caller controls and commits.
    ''' </summary>
    Public Shared Function UpdateForOfflineCashup(ByVal bankingDeposit As BankingDeposit, ByVal transaction As SqlClient.SqlTransaction) As Integer
        Dim myResult As Integer = -1
        Try
            With bankingDeposit
                ' Only the listed collection and authorisation fields are sent, keyed by
                ' BankingDepositID; other properties of the object are not written by this call.
                myResult = BankingDepositData.qryRENVATECBankingDeposit_UpdateForOffline(.BankingDepositID _
                                        , .BankingID, .TransactionDate, .BagNo, .AmountDeposit, .Collected _
                                        , .AmountCollected, .Variance, .HOConfirmedByUserID, .HOWitnessedByUserID _
                                        , .DateAuthorised, .Lost, .ReceiptNo, transaction)
            End With
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return myResult
    End Function

    Public Shared Function ListByBankingID(ByVal bankingID As Long) As DataSet
        Dim myResult As DataSet = Nothing
        Try
            myResult = BankingDepositData.qryRENVATECBankingDeposit_ListByBankingID(bankingID)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        ' Any result that ServicesUtility.DataSetValid rejects becomes Nothing, so callers test
        ' for Nothing rather than for an empty DataSet.
        If ServicesUtility.DataSetValid(myResult) Then
            Return myResult
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Writes the reconciliation figures and alternate bag number without the collected, lost,
    ''' receipt or authoriser fields that UpdateCashRecon_Authorise also sets.
    ''' </summary>
    Public Shared Function UpdateCashRecon(ByVal bankingDepositID As Long, ByVal amountCollected As Decimal, ByVal variance As Decimal, ByVal comment As String, ByVal bankingID As Long, ByVal alternateBagNo As String) As Integer
        Dim myResult As Integer = -1
        Try
            myResult = BankingDepositData.qryRENVATECBankingDeposit_Update(bankingDepositID, amountCollected, variance, comment, bankingID, alternateBagNo)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return myResult
    End Function

    Public Shared Function UpdateCashRecon_Authorise(ByVal bankingDepositID As Long, ByVal amountCollected As Decimal, ByVal variance As Decimal, ByVal comment As String, ByVal collected As Boolean, ByVal lost As Boolean, ByVal dateAuthorised As DateTime, ByVal RcptNo As String, ByVal hOConfirmedByUserID As Long, ByVal bankingID As Long, ByVal WitnessUserID As Long, ByVal alternateBagNo As String) As Integer
        Dim myResult As Integer = -1
        Try
            myResult = BankingDepositData.qryRENVATECBankingDeposit_Update_Authorise(bankingDepositID, amountCollected, variance, comment, collected, lost, dateAuthorised, RcptNo, hOConfirmedByUserID, bankingID, WitnessUserID, alternateBagNo)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return myResult
    End Function
    ''' <summary>
    ''' Same load-then-validate pattern as ListByBankingID, selecting by entity and business date.
    ''' </summary>
    Public Shared Function BankingDeposit_GetForWebService(ByVal entityID As Long, ByVal businessDate As DateTime) As DataSet
        Dim myResult As DataSet = Nothing
        Try
            myResult = BankingDepositData.qryRENVATECBankingDeposit_GetForWebService(entityID, businessDate)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If ServicesUtility.DataSetValid(myResult) Then
            Return myResult
        Else
            Return Nothing
        End If
    End Function
    Public Shared Function ListByEntityIdAndDateRange(ByVal entityID As Long, ByVal fromDate As DateTime, ByVal toDate As DateTime) As DataSet
        Dim myResult As DataSet = Nothing
        Try
            myResult = BankingDepositData.qryRENVATECBankingDeposit_ListByEntityIdAndDateRange(entityID, fromDate, toDate)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If ServicesUtility.DataSetValid(myResult) Then
            Return myResult
        Else
            Return Nothing
        End If
    End Function
    Public Shared Function ListUnconfirmedByEntityId(ByVal entityID As Long, ByVal fromDate As DateTime, ByVal toDate As DateTime) As DataSet
        ' Defaults includeSummary to True, so the rows whose BankingDepositID is -1 are kept.
        Return ListUnconfirmedByEntityId(entityID, fromDate, toDate, True)
    End Function
    
    Public Shared Function ListUnconfirmedByEntityId(ByVal entityID As Long, ByVal fromDate As DateTime, ByVal toDate As DateTime, ByVal includeSummary As Boolean) As DataSet
        Dim myResult As DataSet = Nothing
        Try
            myResult = BankingDepositData.qryRENVATECBankingDeposit_ListUnconfirmedByEntityId(entityID, fromDate, toDate)
            ' Filtering runs only when the first table has rows and the caller asked to leave out
            ' the rows marked with BankingDepositID -1.
            If ServicesUtility.DataSetHasRows(myResult) AndAlso (Not includeSummary) Then

                ' Select returns a separate array of rows, so deleting them in the loop does not
                ' disturb the enumeration.
                Dim rows() As DataRow = myResult.Tables(0).Select("[BankingDepositID]=-1")

                For Each row As DataRow In rows
                    'Saving you from the loop "For i as Integer = 0 to rowsValues.Count - 1 -> rowsValues.Remove(i)"
                    row.Delete()
                Next
                ' AcceptChanges removes the Deleted rows from the table for good. Without it they
                ' would stay in the table in the Deleted state, and reading their values would
                ' throw.
                myResult.Tables(0).AcceptChanges()
            End If

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If ServicesUtility.DataSetValid(myResult) Then
            Return myResult
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Finds the deposit by store number, transaction date and bag number rather than by its ID.
    ''' </summary>
    Public Shared Function UpdateAmountCollected(ByVal storeNumber As String, ByVal transactionDate As DateTime, ByVal bagNo As String, ByVal amountCollected As Decimal) As Integer
        Dim myResult As Integer = -1
        Try
            myResult = BankingDepositData.qryRENVATECBankingDeposit_UpdateAmountCollected(storeNumber, transactionDate, bagNo, amountCollected)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return myResult
    End Function

    ''' <summary>
    ''' The bag number list is passed unsplit together with its delimiter, and the data query
    ''' decides which entries are invalid.
    ''' </summary>
    Public Shared Function GetInvalidBagNo(ByVal bagNoList As String, ByVal delimiter As String) As DataSet
        Dim myResult As DataSet = Nothing
        Try
            myResult = BankingDepositData.qryRENVATECBankingDeposit_GetInvalidBagNo(bagNoList, delimiter)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If ServicesUtility.DataSetValid(myResult) Then
            Return myResult
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The existence flag comes back through the ByRef result, while the return value is the data
    ''' call's own integer, or -1 if the policy swallows an error.
    ''' </summary>
    Public Shared Function CheckBankingDepositExists(ByVal storeNumber As String, ByVal transactionDate As DateTime, ByVal bagNo As String, ByRef result As Short) As Integer
        Dim myResult As Integer = -1
        Try
            myResult = BankingDepositData.qryRENVATECBankingDeposit_CheckBankingDepositExists(storeNumber, transactionDate, bagNo, result)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return myResult
    End Function
    Public Shared Function ListByEntityNotDispatched(ByVal entityID As Long, ByVal selectedDate As DateTime) As BankingDepositList
        
        Dim myResult As BankingDepositList = Nothing
        Try

            ' The reader is disposed when the Using block ends, so BankingDepositList must read
            ' every row inside its constructor.
            Using myReader As IDataReader = BankingDepositData.qryRENVATECBankingDeposit_ListByEntityNotDispatched_Reader(entityID, selectedDate)
                myResult = New BankingDepositList(myReader)
            End Using

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return myResult
    End Function
    ''' <summary>
    ''' Single-deposit worker used by the batch overload. It writes only the dispatch fields of one
    ''' row inside the given transaction.
    ''' </summary>
    Private Shared Function UpdateDispatchedStatus(ByVal bankingDeposit As BankingDeposit, Optional ByVal transaction As SqlClient.SqlTransaction = Nothing) As Integer
        Dim myResult As Integer = -1
        Try
            With bankingDeposit
                myResult = BankingDepositData.qryRENVATECBankingDeposit_UpdateDispatchedStatus(.BankingDepositID, .Dispatched, .DispatchedRefNum, .DispatchedWitnessUserName, .DispatchedUserName,
                                                                                      .DispatchLost, .DispatchDate, .DispatchTime, transaction)
            End With
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return myResult
    End Function

    Public Shared Function UpdateDispatchedStatus(ByVal bankingDepositList As BankingDepositList, ByVal entityID As Long, ByVal authoriserUsername As String, ByVal isLostOptionUsed As Boolean, ByVal updateBagNoFromDispatchRefNum As Boolean) As Integer
        'this method will loop through each item in bankingDepositlist and convert it to bankingDeposit and update in RENVATECBankingDeposit table
        'Perform auditing by insert data in RENVATECAuditLog and RENVATECAuditLogDetail
        Dim myResult As Integer = -1
        ' The transaction is started before the Try block so the Catch block can still roll it
        ' back.
        Dim transaction As SqlClient.SqlTransaction = DataUtility.BeginTransaction()
        Try

            ' These running totals and ID lists feed only the audit text built after the commit.
            Dim totalDispatchedAmount As Decimal = 0, totalLostAmount As Decimal = 0
            Dim totalDispatchedAmountIDs As New List(Of Long)
            Dim totalLostAmountIDs As New List(Of Long)
            Dim totalDispatchedManualAmount As Decimal = 0, totalLostManualAmount As Decimal = 0

            For Each deposit As BankingDeposit In bankingDepositList
                With deposit
                    ' Deposits that are neither dispatched nor lost are skipped entirely, so they
                    ' are neither written nor counted.
                    If .Dispatched OrElse .DispatchLost Then
                        UpdateDispatchedStatus(deposit, transaction)
                        If updateBagNoFromDispatchRefNum Then
                            'assign bagNo = DispatchRefNum
                            deposit.BagNo = deposit.DispatchedRefNum
                            UpdateBagNumber(deposit, transaction)
                        End If
                        ' A deposit flagged both Dispatched and DispatchLost counts only as
                        ' dispatched. For example, one deposit of 100 dispatched and one of 40
                        ' lost give totalDispatchedAmount 100, totalLostAmount 40 and a result of
                        ' 2.
                        If .Dispatched Then
                            totalDispatchedAmount += .AmountDeposit
                            totalDispatchedAmountIDs.Add(.BankingDepositID)
                            totalDispatchedManualAmount += .TotalManualAmount
                        Else
                            totalLostAmount += .AmountDeposit
                            totalLostAmountIDs.Add(.BankingDepositID)
                            totalLostManualAmount += .TotalManualAmount
                        End If
                    End If
                End With
            Next

            ' All per-deposit writes commit together here. The audit below runs only after the
            ' commit, so it records changes that have already been saved.
            DataUtility.CommitTransaction(transaction)
            ' The result is the number of deposits processed, not the database's affected-row
            ' count.
            myResult = totalDispatchedAmountIDs.Count + totalLostAmountIDs.Count

            'audit  
            Dim description As String = "Banking Deposit Dispatched"
            Dim changeDetail As String

            ' With the lost option on, the detail lists both the dispatched and lost totals, their
            ' IDs and the lost manual amount. Without it, only the dispatched totals and the
            ' dispatched manual amount appear.
            If isLostOptionUsed Then
                changeDetail = String.Format("Deposited Amount = {0} (BankingDepositID: {1}), Lost Amount= {2} (BankingDepositID: {3}), AuthoriserUsername = {4}, LostManualAmount = {5}", totalDispatchedAmount, RENVATEC.Utilities.General.SplitIds(totalDispatchedAmountIDs), totalLostAmount, RENVATEC.Utilities.General.SplitIds(totalLostAmountIDs), authoriserUsername, totalLostManualAmount)
            Else
                changeDetail = String.Format("Deposited Amount = {0} (BankingDepositID: {1}), AuthoriserUsername = {2}, DepositedManualAmount = {3}", totalDispatchedAmount, RENVATEC.Utilities.General.SplitIds(totalDispatchedAmountIDs), authoriserUsername, totalDispatchedManualAmount)
            End If

            ' The audit entry is filed under CashManagement/BankingDepositDispatched for the given
            ' entity.
            Dim itemToAudit As AuditableItem = New AuditableItem(AuditService.GetStandardAuditItem(AuditItem.AuditCategory.CashManagement, AuditItem.AuditEvent.BankingDepositDispatched, description, changeDetail, entityID))
            AuditService.Audit(itemToAudit)

        Catch ex As Exception
            'rollback Transaction
            DataUtility.RollbackTransaction(transaction)

            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return myResult
    End Function
    ''' <summary>
    ''' Writes only BagNo for the deposit's BankingDepositID, and joins the caller's transaction
    ''' when one is passed, as the batch dispatch update does.
    ''' </summary>
    Public Shared Function UpdateBagNumber(ByVal bankingDeposit As BankingDeposit, Optional ByVal transaction As SqlClient.SqlTransaction = Nothing) As Integer
        Dim myResult As Integer = -1
        Try
            With bankingDeposit
                myResult = BankingDepositData.qryRENVATECBankingDeposit_UpdateBagNumber(.BankingDepositID, .BagNo, transaction)
            End With
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return myResult
    End Function
    Public Shared Function ListByEntityIDDateDispatched(ByVal entityID As Long, ByVal calendarDay As Date) As BankingDepositList
        Dim retval As BankingDepositList = Nothing
        Try
            Using myReader As IDataReader = BankingDepositData.qryRENVATECBankingDeposit_ListByEntityIDDateDispatched_Reader(entityID, calendarDay)
                retval = New BankingDepositList(myReader)
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        ' Runs only when a list was loaded and the entity's banking settings set
        ' ShowDispatchedAuthorizerFullName; this adds a settings lookup after the query.
        If retval IsNot Nothing AndAlso BankingService.BankingSettings_ListByEntityID(entityID).ShowDispatchedAuthorizerFullName Then

            For Each deposit As BankingDeposit In retval
                ' Makes one user lookup per deposit and replaces the stored user name with the
                ' full name in the returned objects only; nothing is written back.
                Dim userName As String = UserService.GetByUserName(deposit.DispatchedUserName).FirstandLastName
                deposit.DispatchedUserName = userName
            Next
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Unlike ListByEntityIDDateDispatched, this method returns the user names exactly as stored,
    ''' with no full-name lookup.
    ''' </summary>
    Public Shared Function ListByEntityIDDate(ByVal entityID As Long, ByVal businessDay As Date) As BankingDepositList
        Dim retval As BankingDepositList = Nothing
        Try
            Using myReader As IDataReader = BankingDepositData.qryRENVATECBankingDeposit_ListByEntityIDDate_Reader(entityID, businessDay)
                retval = New BankingDepositList(myReader)
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ' Returns Nothing when the exception policy swallowed an error, because retval is only
        ' assigned after the reader opens.
        Return retval
    End Function

End Class
