' Builds report data for the client by running query wrappers from the data layer, each of which
' adds a named table to one shared DataSet. Every report function follows the same path. It
' creates an empty DataSet and runs its queries in a fixed order inside one Try block. It passes
' any exception to the Enterprise Library "Service Policy". Finally it returns the DataSet only
' when ServicesUtility.DataSetValid accepts it, and Nothing otherwise. GetStartOfDay differs: it
' forwards the caller's variable to the offline cash-up data call and keeps no state between
' calls.
Imports Brinofen.BusinessObjects
Imports Brinofen.Data
Imports RENVATEC.Utilities
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling

Public Module ClientReportService
    ''' <summary>
    ''' gets the start of day from the offline cash up
    ''' </summary>
    public sub GetStartOfDay(byref startOfDay as DateTime)
        ' reportDate starts at the default DateTime value and is local, so whatever the data call
        ' leaves in it is dropped when the sub returns.
        Dim reportDate as DateTime = new DateTime
        ' startOfDay is the caller's ByRef variable passed straight through, so a value set by the
        ' data call reaches the caller; unlike the report functions, no exception policy is
        ' applied here.
        OfflineCashUpData.mxOfflineCashUp_StartOfDay(startOfDay, reportDate, Nothing, 0, False)
    end sub

    ''' <summary>
    ''' Gets the dailyFinancialReportData
    ''' </summary>
    ''' <returns>DataSet</returns>
    Public Function GetDailyFinancialReportData(ByVal entityId As Long, ByVal startDate As DateTime, ByVal endDate As DateTime) As DataSet
        Dim returnDataSet As DataSet
        ' All ten queries below add their results to this one DataSet, each under the table name
        ' given as the fourth argument, so the report reads them as one set of tables.
        Dim dataSet As New DataSet
        Try
            ' Every query gets the same entity and date range; if one throws, the queries after it
            ' in the block are skipped.
            ClientReportData.qryRENVATECReportData_GetFinancialBankingDeposit(entityId, startDate, endDate, "Financial_qryRENVATECReportData_GetFinancialBankingDeposit", dataSet, Nothing, 0, False)
            ClientReportData.qryRENVATECReportData_GetFinancialControlInfo(entityId, startDate, endDate, "Financial_qryRENVATECReportData_GetFinancialControlInfo", dataSet, Nothing, 0, False)
            ClientReportData.qryRENVATECReportData_GetFinancialDiscounts(entityId, startDate, endDate, "Financial_qryRENVATECReportData_GetFinancialDiscounts", dataSet, Nothing, 0, False)
            ClientReportData.qryRENVATECReportData_GetFinancialPayment(entityId, startDate, endDate, "Financial_qryRENVATECReportData_GetFinancialPayment", dataSet, Nothing, 0, False)
            ClientReportData.qryRENVATECReportData_GetFinancialPettyCash(entityId, startDate, endDate, "Financial_qryRENVATECReportData_GetFinancialPettyCash", dataSet, Nothing, 0, False)
            ClientReportData.qryRENVATECReportData_GetFinancialPromos(entityId, startDate, endDate, "Financial_qryRENVATECReportData_GetFinancialPromos", dataSet, Nothing, 0, False)
            ClientReportData.qryRENVATECReportData_GetFinancialSafeCount(entityId, startDate, endDate, "Financial_qryRENVATECReportData_GetFinancialSafeCount", dataSet, Nothing, 0, False)
            ClientReportData.qryRENVATECReportData_GetFinancialSalesItems(entityId, startDate, endDate, "Financial_qryRENVATECReportData_GetFinancialSalesItems", dataSet, Nothing, 0, False)
            ClientReportData.qryRENVATECReportData_GetFinancialServiceType(entityId, startDate, endDate, "Financial_qryRENVATECReportData_GetFinancialServiceType", dataSet, Nothing, 0, False)
            ClientReportData.qryRENVATECReportData_GetFinancialTaxRate(entityId, startDate, endDate, "Financial_qryRENVATECReportData_GetFinancialTaxRate", dataSet, Nothing, 0, False)
        Catch ex As Exception
            ' HandleException returns True when the policy asks for a rethrow, and Throw then
            ' keeps the original stack trace. When it returns False, execution continues below, so
            ' tables filled before the failing query are still checked and may be returned.
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ' A DataSet that DataSetValid rejects becomes Nothing, so callers must test for Nothing
        ' rather than for an empty DataSet.
        If ServicesUtility.DataSetValid(dataSet) Then
            returnDataSet = dataSet
        Else
            returnDataSet = Nothing
        End If
        Return returnDataSet
    End Function

    ''' <summary>
    ''' Get the Banking Slip Report Data Set
    ''' </summary>
    ''' <returns>DataSet</returns>
    Public Function GetBankingSlipReportData(ByVal bankingId As Long) As DataSet
        Dim returnDataSet As DataSet
        Dim dataSet As New DataSet
        Try
            ' Both queries are keyed by the same bankingId, giving the tables "BankingSlip" and
            ' "BankingSlipSub" in one set.
            ClientReportData.qryRENVATECReportData_BankingSlip(bankingId, "BankingSlip", dataSet, Nothing, 0, False)
            ClientReportData.qryRENVATECReportData_BankingSlipSub1(bankingId, "BankingSlipSub", dataSet, Nothing, 0, False)
        Catch ex As Exception
            ' Same policy handling as the financial report: a False result leaves any table
            ' already filled in place.
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If ServicesUtility.DataSetValid(dataSet) Then
            returnDataSet = dataSet
        Else
            returnDataSet = Nothing
        End If
        Return returnDataSet
    End Function

    ''' <summary>
    ''' Get the starting float report data set
    ''' </summary>
    ''' <returns>DataSet</returns>
    Public Function GetStartingFloatReportData(ByVal transactionCashDepositId As Long) As DataSet
        Dim returnDataSet As DataSet
        Dim dataSet As New DataSet
        Try
            ' One table, "StartingFloat", is filled for a single cash-deposit transaction id.
            ClientReportData.qryRENVATECReportData_StartingFloat(transactionCashDepositId, "StartingFloat", dataSet, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If ServicesUtility.DataSetValid(dataSet) Then
            returnDataSet = dataSet
        Else
            returnDataSet = Nothing
        End If
        Return returnDataSet
    End Function

    ''' <summary>
    ''' Gets the cashier audit report data
    ''' </summary>
    ''' <returns>DataSet</returns>
    Public Function GetCashierAuditReportData(ByVal entityId As Long, ByVal cashierId As String, ByVal reportDate As DateTime, ByVal shift As Integer) As DataSet
        Dim returnDataSet As DataSet
        Dim dataSet As New DataSet
        Try
            ' All five queries take the same entity, date, cashier and shift, so the five tables
            ' describe one cashier's shift; if CashierTotals fails, none of the later tables are
            ' filled.
            ClientReportData.qryRENVATECSalesMain_CashierAuditReportTotalsByCashierId(entityId, reportDate, cashierId, shift, "CashierTotals", dataSet, Nothing, 0, False)
            ClientReportData.qryRENVATECSalesMain_CashCountDetail(entityId, reportDate, cashierId, shift, "CashCountDetail", dataSet, Nothing, 0, False)
            ClientReportData.qryRENVATECSalesMain_OtherTenders(entityId, reportDate, cashierId, shift, "OtherTenders", dataSet, Nothing, 0, False)
            ClientReportData.qryRENVATECSalesMain_CashierServiceTypes(entityId, reportDate, cashierId, shift, "ServiceTypes", dataSet, Nothing, 0, False)
            ClientReportData.qryRENVATECSalesMain_KeyIndicator(entityId, reportDate, cashierId, shift, "KeyIndicator", dataSet, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        ' The DataSet is returned only when DataSetValid accepts the tables gathered above.
        If ServicesUtility.DataSetValid(dataSet) Then
            returnDataSet = dataSet
        Else
            returnDataSet = Nothing
        End If
        Return returnDataSet
    End Function

    ''' <summary>
    ''' Get list of clerk names from the sales main table
    ''' </summary>
    ''' <returns>DataSet</returns>
    Public Function GetPosClerksFromSalesMain(ByVal entityId As Long, ByVal reportDate As DateTime) As DataSet
        Dim returnDataSet As DataSet
        Dim dataSet As New DataSet
        Try
            ' Only the "Users" table is filled, filtered by entity and report date alone, with no
            ' cashier or shift.
            ClientReportData.qryRENVATECSalesMain_GetCurrentClerkNames(entityId, reportDate, "Users", dataSet, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ' An unaccepted result gives Nothing, as in the other report functions.
        If ServicesUtility.DataSetValid(dataSet) Then
            returnDataSet = dataSet
        Else
            returnDataSet = Nothing
        End If
        Return returnDataSet
    End Function
End Module
