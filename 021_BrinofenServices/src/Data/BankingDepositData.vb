Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module BankingDepositData

    ''' <summary>
    ''' Asks whether a deposit exists for a store number, transaction date and bag number. The
    ''' answer comes back through the ByRef result. The Integer returned is only what
    ''' DataUtility.ExecuteNonQuery reports, so callers must read result rather than the return
    ''' value.
    ''' </summary>
    Public Function qryRENVATECBankingDeposit_CheckBankingDepositExists(ByVal storeNumber As Object, ByVal transactionDate As Object, ByVal bagNo As Object, ByRef result As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        ' The output parameter is built before the call so it can be placed in the argument list
        ' after the three inputs.
        Dim resultParameter As SqlParameter = DataUtility.OutputParameter("@Result", result)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryRENVATECBankingDeposit_CheckBankingDepositExists", transaction, timeout, DataUtility.Parameter("@StoreNumber", storeNumber), DataUtility.Parameter("@TransactionDate", transactionDate), DataUtility.Parameter("@BagNo", bagNo), resultParameter)
        ' This read comes after the execution because SqlClient fills output parameter values only
        ' once the command has run.
        DataUtility.ReadOutput(resultParameter, result)
        Return executed
    End Function

    ''' <summary>
    ''' Fills a DataSet with the entity's deposits for one business date. tableName (default
    ''' "table0"), dataSet, transaction, timeout and fillPrimaryKey go straight to
    ''' DataUtility.FillDataSet, and every DataSet member in this module passes these arguments in
    ''' the same way.
    ''' </summary>
    Public Function qryRENVATECBankingDeposit_GetForWebService(ByVal entityID As Object, ByVal businessDate As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECBankingDeposit_GetForWebService", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@BusinessDate", businessDate))
    End Function

    Public Function qryRENVATECBankingDeposit_GetInvalidBagNo(ByVal bagNoList As Object, ByVal delimiter As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECBankingDeposit_GetInvalidBagNo", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@BagNoList", bagNoList), DataUtility.Parameter("@Delimiter", delimiter))
    End Function

    Public Function qryRENVATECBankingDeposit_Insert(ByVal bankingID As Object, ByVal transactionDate As Object, ByVal bagNo As Object, ByVal amountDeposit As Object, ByVal autoBillAmount As Object, ByVal manualCashAmount As Object, ByVal manualCheckAmount As Object, ByVal excludeFromBanking As Object, ByVal managerUserID As Object, ByVal witnessUserID As Object, ByVal depositWitnessName As Object, ByVal bankingDepositID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECBankingDeposit_Insert", transaction, timeout, DataUtility.Parameter("@BankingID", bankingID), DataUtility.Parameter("@TransactionDate", transactionDate), DataUtility.Parameter("@BagNo", bagNo), DataUtility.Parameter("@AmountDeposit", amountDeposit), DataUtility.Parameter("@AutoBillAmount", autoBillAmount), DataUtility.Parameter("@ManualCashAmount", manualCashAmount), DataUtility.Parameter("@ManualCheckAmount", manualCheckAmount), DataUtility.Parameter("@ExcludeFromBanking", excludeFromBanking), DataUtility.Parameter("@ManagerUserID", managerUserID), DataUtility.Parameter("@WitnessUserID", witnessUserID), DataUtility.Parameter("@DepositWitnessName", depositWitnessName), DataUtility.Parameter("@BankingDepositID", bankingDepositID))
    End Function

    Public Function qryRENVATECBankingDeposit_ListByBankingID(ByVal bankingID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECBankingDeposit_ListByBankingID", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@BankingID", bankingID))
    End Function

    Public Function qryRENVATECBankingDeposit_ListByEntityIDDateDispatched_Reader(ByVal entityID As Object, ByVal calendarDay As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECBankingDeposit_ListByEntityIDDateDispatched", transaction, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@CalendarDay", calendarDay))
    End Function

    Public Function qryRENVATECBankingDeposit_ListByEntityIDDate_Reader(ByVal entityID As Object, ByVal businessDay As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECBankingDeposit_ListByEntityIDDate", transaction, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@BusinessDay", businessDay))
    End Function

    Public Function qryRENVATECBankingDeposit_ListByEntityIdAndDateRange(ByVal entityID As Object, ByVal fromDate As Object, ByVal toDate As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECBankingDeposit_ListByEntityIdAndDateRange", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@FromDate", fromDate), DataUtility.Parameter("@ToDate", toDate))
    End Function

    Public Function qryRENVATECBankingDeposit_ListByEntityNotDispatched_Reader(ByVal entityID As Object, ByVal selectedDate As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECBankingDeposit_ListByEntityNotDispatched", transaction, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@SelectedDate", selectedDate))
    End Function

    ''' <summary>
    ''' Takes the same entity-and-range arguments as ListByEntityIdAndDateRange but feeds the
    ''' ListUnconfirmedByEntityId procedure instead, so a change to one signature does not carry
    ''' over to the other.
    ''' </summary>
    Public Function qryRENVATECBankingDeposit_ListUnconfirmedByEntityId(ByVal entityID As Object, ByVal fromDate As Object, ByVal toDate As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECBankingDeposit_ListUnconfirmedByEntityId", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@FromDate", fromDate), DataUtility.Parameter("@ToDate", toDate))
    End Function

    ''' <summary>
    ''' Updates one deposit by BankingDepositID with the amount collected, variance, comment,
    ''' banking record and an alternate bag number. It sends none of the collected, lost,
    ''' authorised-date, receipt or user fields that Update_Authorise adds.
    ''' </summary>
    Public Function qryRENVATECBankingDeposit_Update(ByVal bankingDepositID As Object, ByVal amountCollected As Object, ByVal variance As Object, ByVal comment As Object, ByVal bankingID As Object, ByVal alternateBagNo As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECBankingDeposit_Update", transaction, timeout, DataUtility.Parameter("@BankingDepositID", bankingDepositID), DataUtility.Parameter("@AmountCollected", amountCollected), DataUtility.Parameter("@Variance", variance), DataUtility.Parameter("@Comment", comment), DataUtility.Parameter("@BankingID", bankingID), DataUtility.Parameter("@AlternateBagNo", alternateBagNo))
    End Function

    ''' <summary>
    ''' Unlike the other updates, this one finds the deposit by store number, transaction date and
    ''' bag number rather than by BankingDepositID. These are the same three values
    ''' CheckBankingDepositExists looks up, so that check can precede it.
    ''' </summary>
    Public Function qryRENVATECBankingDeposit_UpdateAmountCollected(ByVal storeNumber As Object, ByVal transactionDate As Object, ByVal bagNo As Object, ByVal amountCollected As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECBankingDeposit_UpdateAmountCollected", transaction, timeout, DataUtility.Parameter("@StoreNumber", storeNumber), DataUtility.Parameter("@TransactionDate", transactionDate), DataUtility.Parameter("@BagNo", bagNo), DataUtility.Parameter("@AmountCollected", amountCollected))
    End Function

    ''' <summary>
    ''' Changes only the bag number of the deposit with the given BankingDepositID.
    ''' </summary>
    Public Function qryRENVATECBankingDeposit_UpdateBagNumber(ByVal bankingDepositID As Object, ByVal bagNo As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECBankingDeposit_UpdateBagNumber", transaction, timeout, DataUtility.Parameter("@BankingDepositID", bankingDepositID), DataUtility.Parameter("@BagNo", bagNo))
    End Function

    Public Function qryRENVATECBankingDeposit_UpdateDispatchedStatus(ByVal bankingDepositID As Object, ByVal dispatched As Object, ByVal dispatchedRefNum As Object, ByVal dispatchedWitnessUserName As Object, ByVal dispatchedUserName As Object, ByVal dispatchLost As Object, ByVal dispatchDate As Object, ByVal dispatchTime As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECBankingDeposit_UpdateDispatchedStatus", transaction, timeout, DataUtility.Parameter("@BankingDepositID", bankingDepositID), DataUtility.Parameter("@Dispatched", dispatched), DataUtility.Parameter("@DispatchedRefNum", dispatchedRefNum), DataUtility.Parameter("@DispatchedWitnessUserName", dispatchedWitnessUserName), DataUtility.Parameter("@DispatchedUserName", dispatchedUserName), DataUtility.Parameter("@DispatchLost", dispatchLost), DataUtility.Parameter("@DispatchDate", dispatchDate), DataUtility.Parameter("@DispatchTime", dispatchTime))
    End Function

    Public Function qryRENVATECBankingDeposit_UpdateForOffline(ByVal bankingDepositID As Object, ByVal bankingID As Object, ByVal transactionDate As Object, ByVal bagNo As Object, ByVal amountDeposit As Object, ByVal collected As Object, ByVal amountCollected As Object, ByVal variance As Object, ByVal hOConfirmedByUserID As Object, ByVal hOWitnessedByUserID As Object, ByVal dateAuthorised As Object, ByVal lost As Object, ByVal receiptNo As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECBankingDeposit_UpdateForOffline", transaction, timeout, DataUtility.Parameter("@BankingDepositID", bankingDepositID), DataUtility.Parameter("@BankingID", bankingID), DataUtility.Parameter("@TransactionDate", transactionDate), DataUtility.Parameter("@BagNo", bagNo), DataUtility.Parameter("@AmountDeposit", amountDeposit), DataUtility.Parameter("@Collected", collected), DataUtility.Parameter("@AmountCollected", amountCollected), DataUtility.Parameter("@Variance", variance), DataUtility.Parameter("@HOConfirmedByUserID", hOConfirmedByUserID), DataUtility.Parameter("@HOWitnessedByUserID", hOWitnessedByUserID), DataUtility.Parameter("@DateAuthorised", dateAuthorised), DataUtility.Parameter("@Lost", lost), DataUtility.Parameter("@ReceiptNo", receiptNo))
    End Function

    ''' <summary>
    ''' Authorises a deposit. Besides the fields Update sends, it sets collected, lost, date
    ''' authorised, receipt number, the confirming user and the witness user, all identified by the
    ''' one BankingDepositID.
    ''' </summary>
    Public Function qryRENVATECBankingDeposit_Update_Authorise(ByVal bankingDepositID As Object, ByVal amountCollected As Object, ByVal variance As Object, ByVal comment As Object, ByVal collected As Object, ByVal lost As Object, ByVal dateAuthorised As Object, ByVal rcptNo As Object, ByVal hOConfirmedByUserID As Object, ByVal bankingID As Object, ByVal witnessUserID As Object, ByVal alternateBagNo As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECBankingDeposit_Update_Authorise", transaction, timeout, DataUtility.Parameter("@BankingDepositID", bankingDepositID), DataUtility.Parameter("@AmountCollected", amountCollected), DataUtility.Parameter("@Variance", variance), DataUtility.Parameter("@Comment", comment), DataUtility.Parameter("@Collected", collected), DataUtility.Parameter("@Lost", lost), DataUtility.Parameter("@DateAuthorised", dateAuthorised), DataUtility.Parameter("@RcptNo", rcptNo), DataUtility.Parameter("@HOConfirmedByUserID", hOConfirmedByUserID), DataUtility.Parameter("@BankingID", bankingID), DataUtility.Parameter("@WitnessUserID", witnessUserID), DataUtility.Parameter("@AlternateBagNo", alternateBagNo))
    End Function

End Module

End Namespace
