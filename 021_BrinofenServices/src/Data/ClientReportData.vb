Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module ClientReportData

    ''' <summary>
    ''' Fills the banking slip rows for one bankingId into tableName of dataSet, creating a DataSet
    ''' when none is passed. Passing the same DataSet back in, with a different tableName, lets this
    ''' call and the Sub1 call below build one report source from two procedures.
    ''' </summary>
    Public Function qryRENVATECReportData_BankingSlip(ByVal bankingId As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        ' With a transaction, the command runs on that transaction's connection and so sees the
        ' caller's own uncommitted changes, and the connection stays open for the caller. With
        ' transaction Nothing, FillDataSet opens a connection of its own and disposes it once the
        ' fill ends.
        Return DataUtility.FillDataSet("qryRENVATECReportData_BankingSlip", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@BankingId", bankingId))
    End Function

    ''' <summary>
    ''' Takes the same BankingId as the slip query. A bankingId of Nothing reaches the procedure as
    ''' SQL NULL instead of failing while the parameter is built.
    ''' </summary>
    Public Function qryRENVATECReportData_BankingSlipSub1(ByVal bankingId As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        ' Both slip queries default tableName to "table0". When they share one DataSet, give them
        ' different table names so their result sets land in separate tables.
        Return DataUtility.FillDataSet("qryRENVATECReportData_BankingSlipSub1", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@BankingId", bankingId))
    End Function

    Public Function qryRENVATECReportData_GetFinancialBankingDeposit(ByVal entityId As Object, ByVal startDate As Object, ByVal endDate As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        ' timeout goes unchanged to DataHelper.CreateCommand for this command alone. A long date
        ' range can be given more time without touching the other report calls.
        Return DataUtility.FillDataSet("qryRENVATECReportData_GetFinancialBankingDeposit", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@StartDate", startDate), DataUtility.Parameter("@EndDate", endDate))
    End Function

    ''' <summary>
    ''' Takes the same entity and date range as the other GetFinancial queries. Filling them all
    ''' into one DataSet under distinct table names gives one period's figures side by side.
    ''' </summary>
    Public Function qryRENVATECReportData_GetFinancialControlInfo(ByVal entityId As Object, ByVal startDate As Object, ByVal endDate As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECReportData_GetFinancialControlInfo", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@StartDate", startDate), DataUtility.Parameter("@EndDate", endDate))
    End Function

    ''' <summary>
    ''' An entityId given as an Int32 goes through DataHelper.ParameterDbValue(CInt) before it is
    ''' sent. One given as a String skips that step and is sent unchanged.
    ''' </summary>
    Public Function qryRENVATECReportData_GetFinancialDiscounts(ByVal entityId As Object, ByVal startDate As Object, ByVal endDate As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECReportData_GetFinancialDiscounts", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@StartDate", startDate), DataUtility.Parameter("@EndDate", endDate))
    End Function

    ''' <summary>
    ''' fillPrimaryKey is handed straight to DataHelper.FillDataset together with tableName. Nothing
    ''' else here reads it.
    ''' </summary>
    Public Function qryRENVATECReportData_GetFinancialPayment(ByVal entityId As Object, ByVal startDate As Object, ByVal endDate As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECReportData_GetFinancialPayment", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@StartDate", startDate), DataUtility.Parameter("@EndDate", endDate))
    End Function

    ''' <summary>
    ''' Petty cash rows for the entity and period. The returned DataSet is the one passed in when
    ''' there is one, so the caller can keep filling the same object.
    ''' </summary>
    Public Function qryRENVATECReportData_GetFinancialPettyCash(ByVal entityId As Object, ByVal startDate As Object, ByVal endDate As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECReportData_GetFinancialPettyCash", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@StartDate", startDate), DataUtility.Parameter("@EndDate", endDate))
    End Function

    ''' <summary>
    ''' An entityId given as an enum is converted to its underlying number before it is sent. For
    ''' example, a member whose value is 3 goes as 3, not as its name.
    ''' </summary>
    Public Function qryRENVATECReportData_GetFinancialPromos(ByVal entityId As Object, ByVal startDate As Object, ByVal endDate As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECReportData_GetFinancialPromos", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@StartDate", startDate), DataUtility.Parameter("@EndDate", endDate))
    End Function

    ''' <summary>
    ''' Safe count rows for the entity and period. A DateTime date is handed to
    ''' DataHelper.ParameterDbValue, and whatever that returns is what the procedure receives.
    ''' </summary>
    Public Function qryRENVATECReportData_GetFinancialSafeCount(ByVal entityId As Object, ByVal startDate As Object, ByVal endDate As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECReportData_GetFinancialSafeCount", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@StartDate", startDate), DataUtility.Parameter("@EndDate", endDate))
    End Function

    ''' <summary>
    ''' Sales item rows for the period. When several report calls must read one consistent state,
    ''' pass a transaction from DataUtility.BeginTransaction so they all run on its single
    ''' connection.
    ''' </summary>
    Public Function qryRENVATECReportData_GetFinancialSalesItems(ByVal entityId As Object, ByVal startDate As Object, ByVal endDate As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECReportData_GetFinancialSalesItems", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@StartDate", startDate), DataUtility.Parameter("@EndDate", endDate))
    End Function

    ''' <summary>
    ''' Service type rows for the entity and period. An Int64 entityId goes through
    ''' ParameterDbValue(CLng), and a Decimal one through ParameterDbValue(CDec).
    ''' </summary>
    Public Function qryRENVATECReportData_GetFinancialServiceType(ByVal entityId As Object, ByVal startDate As Object, ByVal endDate As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECReportData_GetFinancialServiceType", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@StartDate", startDate), DataUtility.Parameter("@EndDate", endDate))
    End Function

    ''' <summary>
    ''' Tax rate rows for the entity and period. Values of types DbValue does not list, such as
    ''' Boolean or Guid, are sent exactly as given.
    ''' </summary>
    Public Function qryRENVATECReportData_GetFinancialTaxRate(ByVal entityId As Object, ByVal startDate As Object, ByVal endDate As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECReportData_GetFinancialTaxRate", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@StartDate", startDate), DataUtility.Parameter("@EndDate", endDate))
    End Function

    Public Function qryRENVATECReportData_StartingFloat(ByVal transactionCashDepositId As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECReportData_StartingFloat", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@TransactionCashDepositId", transactionCashDepositId))
    End Function

    Public Function qryRENVATECSalesMain_CashCountDetail(ByVal entityId As Object, ByVal reportDate As Object, ByVal cashierId As Object, ByVal shift As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECSalesMain_CashCountDetail", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@ReportDate", reportDate), DataUtility.Parameter("@CashierId", cashierId), DataUtility.Parameter("@Shift", shift))
    End Function

    ''' <summary>
    ''' Cashier audit totals. This takes the same four arguments as the other SalesMain queries
    ''' here, so one set of values can feed every table of a cashier report.
    ''' </summary>
    Public Function qryRENVATECSalesMain_CashierAuditReportTotalsByCashierId(ByVal entityId As Object, ByVal reportDate As Object, ByVal cashierId As Object, ByVal shift As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECSalesMain_CashierAuditReportTotalsByCashierId", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@ReportDate", reportDate), DataUtility.Parameter("@CashierId", cashierId), DataUtility.Parameter("@Shift", shift))
    End Function

    ''' <summary>
    ''' Service types for the cashier and shift. A shift given as an enum is sent as its underlying
    ''' number.
    ''' </summary>
    Public Function qryRENVATECSalesMain_CashierServiceTypes(ByVal entityId As Object, ByVal reportDate As Object, ByVal cashierId As Object, ByVal shift As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECSalesMain_CashierServiceTypes", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@ReportDate", reportDate), DataUtility.Parameter("@CashierId", cashierId), DataUtility.Parameter("@Shift", shift))
    End Function

    ''' <summary>
    ''' Takes only the entity and report date, with no cashier or shift. A reportDate of Nothing
    ''' goes as SQL NULL.
    ''' </summary>
    Public Function qryRENVATECSalesMain_GetCurrentClerkNames(ByVal entityId As Object, ByVal reportDate As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECSalesMain_GetCurrentClerkNames", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@ReportDate", reportDate))
    End Function

    ''' <summary>
    ''' Key indicator rows for the cashier and shift. With a transaction the command is disposed
    ''' after the fill, but the transaction's connection stays open.
    ''' </summary>
    Public Function qryRENVATECSalesMain_KeyIndicator(ByVal entityId As Object, ByVal reportDate As Object, ByVal cashierId As Object, ByVal shift As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECSalesMain_KeyIndicator", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@ReportDate", reportDate), DataUtility.Parameter("@CashierId", cashierId), DataUtility.Parameter("@Shift", shift))
    End Function

    ''' <summary>
    ''' Other tenders for the cashier and shift. The four values are sent in the same order as in
    ''' the other SalesMain queries.
    ''' </summary>
    Public Function qryRENVATECSalesMain_OtherTenders(ByVal entityId As Object, ByVal reportDate As Object, ByVal cashierId As Object, ByVal shift As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECSalesMain_OtherTenders", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@ReportDate", reportDate), DataUtility.Parameter("@CashierId", cashierId), DataUtility.Parameter("@Shift", shift))
    End Function

End Module

End Namespace
