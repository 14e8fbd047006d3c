' Static service layer over the cash deposit records. Most public methods wrap one data query,
' send any exception through the Enterprise Library "Service Policy", and rethrow only when that
' policy asks for it; otherwise they return a default such as Nothing, -1 or 0. Read methods
' return either DataSets, checked through ServicesUtility, or business objects built from an
' IDataReader. The shift-based Create… methods follow a fixed order: load and check the shift,
' look for a deposit already keyed on entity and POS shift, call InsertShift only when none
' exists, run a summary or cashier update over the shift window, then write a CashManagement audit
' entry. An optional SqlTransaction is passed through these steps so the caller can commit or roll
' back the insert and its update together.
Imports System.Text
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Exception
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling
Imports RENVATEC.Utilities
Imports Brinofen.BusinessObjects
Imports Brinofen.BusinessObjects.AuditItem
Imports Brinofen.Data


''' <summary>
''' Holds only Shared members and no fields, so calls share no state. Any consistency between an
''' inserted row and the update that follows it comes from the SqlTransaction the caller passes, not
''' from this class.
''' </summary>
Public Class TransactionCashDepositService

    ''' <summary>
    ''' Each value carries an EnumDescription text. The overloads that take a CashDepositType turn
    ''' the value into that text through EnumUtils.GetDescription before it is stored as the deposit
    ''' type. CreateStoreCloseDeposit compares a row's Type against the same text, so changing a
    ''' description changes which stored rows match.
    ''' </summary>
    Public Enum CashDepositType
        <RENVATEC.Utilities.EnumDescription("Cashier Close")>
        CashierClose
        <RENVATEC.Utilities.EnumDescription("Shift Close")>
        ShiftClose
        <RENVATEC.Utilities.EnumDescription("Day Close")>
        DayClose
        <RENVATEC.Utilities.EnumDescription("Store Close")>
        StoreClose
    End Enum

    ''' <summary>
    ''' Returns the DataSet produced by the counted-shift update for one entity and date. It returns
    ''' Nothing when ServicesUtility.DataSetValid rejects that DataSet, or when the policy handled
    ''' an exception and result never left Nothing, so callers must test for Nothing before reading
    ''' tables.
    ''' </summary>
    Public Shared Function UpdateCashFromCountedShift(ByVal entityID As Int64, ByVal thedate As DateTime) As DataSet
        Dim result As DataSet = Nothing

        Try
            result = qryRENVATECTransactionCashDeposit_UpdateCashFromCashCountedShift(entityID, thedate)
        Catch ex As System.Exception
            ' HandleException returns True when the policy recommends rethrowing, and the bare
            ' Throw then keeps the original stack trace. When it returns False the exception
            ' counts as handled, and execution falls through with result still at its initial
            ' value.
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If ServicesUtility.DataSetValid(result) Then
            Return result
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the Int32 that the shift-based cash update reports. The initial -1 survives only
    ''' when the policy handled an exception without rethrowing, so callers can read -1 as a failure
    ''' that was absorbed here.
    ''' </summary>
    Public Shared Function UpdateCashFromShifts(ByVal entityID As Int64, ByVal thedate As DateTime) As Int32
        Dim result As Int32 = -1
        Try
            result = qryRENVATECTransactionCashDeposit_UpdateCashFromShifts(entityID, thedate)
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns the entity's deposits for one date as a DataSet, or Nothing under the same
    ''' DataSetValid and handled-exception rules as UpdateCashFromCountedShift.
    ''' ListAllByEntityIDDate_Reader is the typed-list form over the same entity and date.
    ''' </summary>
    Public Shared Function ListaLLByEntityIDDate(ByVal entityID As Int64, ByVal thedate As DateTime) As DataSet
        Dim result As DataSet = Nothing

        Try
            result = qryRENVATECTransactionCashDeposit_ListaLLByEntityIDDate(entityID, thedate)
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If ServicesUtility.DataSetValid(result) Then
            Return result
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Builds a TransactionCashDepositList from a reader over the entity's deposits between
    ''' startDate and endDate. The reader is disposed at End Using, right after the list constructor
    ''' runs, so the list must be built inside the block. A handled exception returns Nothing rather
    ''' than an empty list.
    ''' </summary>
    Public Shared Function ListAllByEntityIDAndDateRange(ByVal entityID As Long,
                                                         ByVal startDate As DateTime,
                                                         ByVal endDate As DateTime) As TransactionCashDepositList
        Dim list As TransactionCashDepositList = Nothing
        Try
            Using reader As IDataReader = qryRENVATECTransactionCashDeposit_ListAllByEntityAndDateRange_Reader(entityID, startDate, endDate)
                list = New TransactionCashDepositList(reader)
            End Using
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return list
    End Function

    ''' <summary>
    ''' Typed-list counterpart of ListaLLByEntityIDDate. CreateStoreCloseDeposit uses it to scan
    ''' every deposit of a close date for the Store Close row, and it returns Nothing instead of an
    ''' empty list when the policy absorbs an error.
    ''' </summary>
    Public Shared Function ListAllByEntityIDDate_Reader(ByVal entityID As Long,
                                                        ByVal thedate As DateTime) As TransactionCashDepositList
        Dim list As TransactionCashDepositList = Nothing
        Try
            Using reader As IDataReader = qryRENVATECTransactionCashDeposit_ListaLLByEntityIDDate_Reader(entityID, thedate)
                list = New TransactionCashDepositList(reader)
            End Using
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return list
    End Function

    ''' <summary>
    ''' userID is passed first and entityID second, in the same order as the query's arguments. A
    ''' swapped pair of Int64 values would compile and silently query the wrong operator and entity.
    ''' It returns Nothing when DataSetValid rejects the result.
    ''' </summary>
    Public Shared Function ListByEntityIDDateOperatorID(ByVal userID As Int64, ByVal entityID As Int64, ByVal [date] As DateTime) As DataSet
        Dim result As DataSet = Nothing

        Try
            result = qryRENVATECTransactionCashDeposit_ListByEntityIDDateOperatorID(userID, entityID, [date])
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If ServicesUtility.DataSetValid(result) Then
            Return result
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Runs the cash-detail update for one entity, fiscal year and date and returns the query's
    ''' count. The value is -1 when the policy absorbed an exception.
    ''' </summary>
    Public Shared Function UpdateFromCashDetail(entityID As Long, fiscalYear As String, currentDate As DateTime) As Integer
        Dim result As Int32 = -1

        Try
            result = qryRENVATECTransactionCashDeposit_UpdateFromCashDetail(entityID, fiscalYear, currentDate)
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Inserts a deposit from a fully populated business object, sending every field the object
    ''' exposes. Unlike the other insert helpers, the transaction is a required argument here. The
    ''' query's Int32 result is returned unchanged, or -1 when the policy absorbed an exception.
    ''' </summary>
    Public Shared Function InsertAll(transactionCashDeposit As Brinofen.BusinessObjects.TransactionCashDeposit, transaction As SqlTransaction) As Integer
        Dim result As Int32 = -1

        Try
            With transactionCashDeposit
                ' Arguments are positional, so their order must match the query's parameter list
                ' exactly. Swapping two same-typed fields such as Dollar50 and FDollar50 would
                ' compile and store the figures in the wrong columns. A new column has to be added
                ' at the same position on both sides. TransactionCashDepositID goes last, just
                ' before the transaction.
                result = qryRENVATECTransactionCashDeposit_InsertAll(.EntityID,
                                                                .EntityTypeID,
                                                                .OwnerEntityID,
                                                                .FiscalYear,
                                                                .StartDate,
                                                                .EndDate,
                                                                .PeriodNo,
                                                                .CashDepositDate,
                                                                .OperatorName,
                                                                .AuthorisedBy,
                                                                .RegisterNumber,
                                                                .RegisterSales,
                                                                .CashDeposit,
                                                                .Cheque,
                                                                .EFTPOS,
                                                                .Overing,
                                                                .PettyCash,
                                                                .CashOver,
                                                                .Vouchers,
                                                                .Promo,
                                                                .Type,
                                                                .Comments,
                                                                .Dollar200,
                                                                .Dollar100,
                                                                .Dollar50,
                                                                .Dollar20,
                                                                .Dollar10,
                                                                .Dollar5,
                                                                .Dollar2,
                                                                .Dollar1,
                                                                .Cent50,
                                                                .Cent25,
                                                                .Cent20,
                                                                .Cent10,
                                                                .Cent5,
                                                                .Cent2,
                                                                .Cent1,
                                                                .ActualDateTime,
                                                                .StatusLocked,
                                                                .StatusAuthorised,
                                                                .CashFloat,
                                                                .CashSales,
                                                                .Qty_Refunds,
                                                                .Qty_EFTRefunds,
                                                                .Qty_MiscReductions,
                                                                .Qty_DeletionsBefore,
                                                                .Qty_DeletionsAfter,
                                                                .Qty_TransactionCount,
                                                                .Amt_Refunds,
                                                                .Amt_EFTRefunds,
                                                                .Amt_MiscReductions,
                                                                .Amt_DeletionsBefore,
                                                                .Amt_DeletionsAfter,
                                                                .Amt_TransactionCount,
                                                                .CashierName,
                                                                .FDollar200,
                                                                .FDollar100,
                                                                .FDollar50,
                                                                .FDollar20,
                                                                .FDollar10,
                                                                .FDollar5,
                                                                .FDollar2,
                                                                .FDollar1,
                                                                .FCent50,
                                                                .FCent25,
                                                                .FCent20,
                                                                .FCent10,
                                                                .FCent5,
                                                                .FCent2,
                                                                .FCent1,
                                                                .Comments2,
                                                                .OperatorID,
                                                                .ManagerID,
                                                                .CreditCard,
                                                                .TotalOver,
                                                                .Qty_Promo,
                                                                .Qty_Vouchers,
                                                                .Qty_OverRing,
                                                                .Banked,
                                                                .Qty_Skims,
                                                                .Amt_Skims,
                                                                .GSTAmount,
                                                                .NetSales,
                                                                .CashInDrawer,
                                                                .Weather,
                                                                .SpecialEvent,
                                                                .CardVisa,
                                                                .CardMaster,
                                                                .CardAMEX,
                                                                .CardDiners,
                                                                .CardOther,
                                                                .CardDebit,
                                                                .BatchVisa,
                                                                .BatchMaster,
                                                                .BatchAMEX,
                                                                .BatchDiners,
                                                                .BatchOther,
                                                                .BatchDebit,
                                                                .Adjustment,
                                                                .NotesPettycash,
                                                                .NotesAdjustment,
                                                                .AdjustedCash,
                                                                .CashFloat2,
                                                                .OtherUnPaid,
                                                                .TillFloat,
                                                                .ChangeFloat,
                                                                .ExplainVariance,
                                                                .OpenDate,
                                                                .CloseDate,
                                                                .RegisterCountRefID,
                                                                .FloatCountRefID,
                                                                .TeamMemberUserID,
                                                                .ManagerUserID,
                                                                .StatusVerificationLocked,
                                                                .StatusVerificationAuthorised,
                                                                .EFTPOSOriginal,
                                                                .ClerkName,
                                                                .Dollar500,
                                                                .Dollar1000,
                                                                .FDollar500,
                                                                .FDollar1000,
                                                                .StartingFloatCountRefID,
                                                                .DollarHalf,
                                                                .FDollarHalf,
                                                                .DollarQuarter,
                                                                .FDollarQuarter,
                                                                .Dollar2000,
                                                                .FDollar2000,
                                                                .Dollar5000,
                                                                .FDollar5000,
                                                                .Dollar10000,
                                                                .FDollar10000,
                                                                .Dollar20000,
                                                                .FDollar20000,
                                                                .Dollar50000,
                                                                .FDollar50000,
                                                                .Dollar100000,
                                                                .FDollar100000,
                                                                .Dollar200000,
                                                                .FDollar200000,
                                                                .Dollar500000,
                                                                .FDollar500000,
                                                                .POSShiftID,
                                                                .Accounts,
                                                                .CashOut,
                                                                .GiftCertificateSold,
                                                                .GiftCertificateRedeemed,
                                                                .BankingEnvelope,
                                                                .VoucherCheques,
                                                                .VouchersPolled,
                                                                .ChequesPolled,
                                                                .VoucherChequesPolled,
                                                                .ClosingFloat,
                                                                .FloatNumber,
                                                                .CashOutPolled,
                                                                .WitnessUserID,
                                                                .Deposit,
                                                                .PreviousDeposit,
                                                                .LoyaltyCard,
                                                                .ManagerAuthorisationOverride,
                                                                .ManagerVerificationAuthorisationOverride,
                                                                .NonSales,
                                                                .PaidIn,
                                                                .VouchersSales,
                                                                .VouchersOver,
                                                                .GiftCertificateSoldPolled,
                                                                .GiftCertificateRedeemedPolled,
                                                                .CheckDeposit,
                                                                .CouponCount,
                                                                .TotalCoupon,
                                                                .CouponOverShort,
                                                                .TransactionCashDepositID,
                                                                transaction)
            End With
        Catch ex As System.Exception
            ' On a handled exception nothing is rethrown and -1 is returned, so a caller inside a
            ' transaction must check the result itself before committing.
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Inserts a header row with period, date, operator and type text but no POS shift. It returns
    ''' the new key from column keycolumn of the first row of the first table. It returns 0 when no
    ''' row came back or the policy absorbed an exception, and the Create… methods treat any value
    ''' of 0 or below as failure.
    ''' </summary>
    Public Shared Function Insert(ByVal entityID As Int64, ByVal entityTypeID As Int64, ByVal ownerEntityID As Int64, ByVal fiscalYear As String, ByVal startDate As DateTime, ByVal endDate As DateTime, ByVal periodNo As Int32, ByVal cashDepositDate As DateTime, ByVal operatorID As Int64, ByVal operatorName As String, ByVal depositType As String, Optional ByVal transaction As SqlTransaction = Nothing) As Int64
        Dim ds As DataSet = Nothing
        Try
            ' The two empty argument slots leave the query's optional parameters at their
            ' defaults. The transaction goes in the slot after them, so the insert joins the
            ' caller's transaction when one is given.
            ds = qryRENVATECTransactionCashDeposit_Insert(entityID, entityTypeID, ownerEntityID, fiscalYear, startDate, endDate, periodNo, cashDepositDate, operatorID, operatorName, depositType, , , transaction)
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If ServicesUtility.DataSetHasRows(ds) Then
            Return CType(ds.Tables(0).Rows(0)("keycolumn"), Int64)
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Converts the enum into its description text, for example CashDepositType.DayClose into "Day
    ''' Close", and forwards everything to the string overload that also takes posShiftID. The
    ''' stored Type is always one of the four enum descriptions.
    ''' </summary>
    Public Shared Function Insert(ByVal entityID As Int64, ByVal entityTypeID As Int64, ByVal ownerEntityID As Int64,
                                  ByVal fiscalYear As String, ByVal startDate As DateTime, ByVal endDate As DateTime, ByVal periodNo As Int32,
                                  ByVal cashDepositDate As DateTime, ByVal operatorID As Int64, ByVal operatorName As String, ByVal depositType As CashDepositType,
                                  ByVal posShiftID As Int64,
                                  Optional ByVal transaction As SqlTransaction = Nothing) As Int64
        Return Insert(entityID, entityTypeID, ownerEntityID, fiscalYear, startDate, endDate, periodNo, cashDepositDate, operatorID, operatorName, EnumUtils(Of CashDepositType).GetDescription(depositType), posShiftID, transaction)
    End Function

    ''' <summary>
    ''' Same key-returning contract as the overload without a shift, but it runs the InsertWithShift
    ''' query so the row carries posShiftID. CreateDayCloseDeposit and CreateStoreCloseDeposit reach
    ''' this overload with Long.MinValue as the POS shift ID.
    ''' </summary>
    Public Shared Function Insert(ByVal entityID As Int64, ByVal entityTypeID As Int64, ByVal ownerEntityID As Int64, ByVal fiscalYear As String, ByVal startDate As DateTime, ByVal endDate As DateTime, ByVal periodNo As Int32, ByVal cashDepositDate As DateTime, ByVal operatorID As Int64, ByVal operatorName As String, ByVal depositType As String, ByVal posShiftID As Int64, Optional ByVal transaction As SqlTransaction = Nothing) As Int64
        Dim ds As DataSet = Nothing
        Try
            ds = qryRENVATECTransactionCashDeposit_InsertWithShift(entityID, entityTypeID, ownerEntityID, fiscalYear, startDate, endDate, periodNo, cashDepositDate, operatorID, operatorName, depositType, posShiftID,,, transaction)
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ' Returns 0 when the DataSet has no rows, which also covers a DataSet left Nothing by an
        ' absorbed exception. Otherwise the first row's keycolumn is cast to Int64, and CType
        ' throws if that value is DBNull.
        If ServicesUtility.DataSetHasRows(ds) Then
            Return CType(ds.Tables(0).Rows(0)("keycolumn"), Int64)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Enum front end for InsertShift: it turns depositType into its description and passes the
    ''' rest through unchanged. lookupTradingDay keeps its False default unless the caller sets it,
    ''' and no caller in this class sets it.
    ''' </summary>
    Public Shared Function InsertShift(ByVal entityID As Int64, ByVal entityTypeID As Int64, ByVal ownerEntityID As Int64, ByVal fiscalYear As String, ByVal startDate As DateTime, ByVal endDate As DateTime, ByVal periodNo As Int32,
                                  ByVal cashDepositDate As DateTime, ByVal operatorID As Int64, ByVal operatorName As String, ByVal depositType As CashDepositType,
                                  ByVal registerNumber As Int32, ByVal openDate As DateTime, ByVal closeDate As DateTime, ByVal clerkIDName As String,
                                  ByVal posShiftID As Int64,
                                  Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal lookupTradingDay As Boolean = False) As Int64
        Return InsertShift(entityID, entityTypeID, ownerEntityID, fiscalYear, startDate, endDate, periodNo, cashDepositDate, operatorID, operatorName, EnumUtils(Of CashDepositType).GetDescription(depositType), registerNumber, openDate, closeDate, clerkIDName, posShiftID, transaction, lookupTradingDay)
    End Function

    ''' <summary>
    ''' Inserts a shift-level deposit carrying register number, shift open and close times, the
    ''' clerk text and the POS shift ID. The new key is read back the same way as in Insert, and 0
    ''' signals that no row was produced.
    ''' </summary>
    Public Shared Function InsertShift(ByVal entityID As Int64, ByVal entityTypeID As Int64, ByVal ownerEntityID As Int64, ByVal fiscalYear As String, ByVal startDate As DateTime, ByVal endDate As DateTime, ByVal periodNo As Int32,
                           ByVal cashDepositDate As DateTime, ByVal operatorID As Int64, ByVal operatorName As String, ByVal depositType As String,
                           ByVal registerNumber As Int32, ByVal openDate As DateTime, ByVal closeDate As DateTime, ByVal clerkIDName As String,
                           ByVal posShiftID As Int64,
                           Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal lookupTradingDay As Boolean = False) As Int64
        Dim ds As DataSet = Nothing
        Dim datarow As DataRow = Nothing

        'look up the trading day for this shift
        If lookupTradingDay Then
            ' With lookupTradingDay set, cashDepositDate is replaced by the CalendarDay of the
            ' trading day containing that time, so the row is filed under its trading day rather
            ' than the clock date. If no trading day is found, the passed date is kept. This
            ' lookup runs before the Try and is not given the transaction, so its exceptions
            ' bypass the service policy.
            Dim mxDay = Brinofen.Services.MXDayService.RetrieveTradingDayInfoForTradingTime(entityID, cashDepositDate)
            If mxDay IsNot Nothing Then
                cashDepositDate = mxDay.CalendarDay
            End If

        End If

        Try
            ds = qryRENVATECTransactionCashDeposit_InsertShift(entityID, entityTypeID, ownerEntityID, fiscalYear, startDate, endDate, periodNo, cashDepositDate, operatorID, operatorName, depositType, registerNumber, openDate, closeDate, clerkIDName, posShiftID,,, transaction)
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ' GetFirstRow yielding Nothing maps to 0, the same failure value the Insert overloads use.
        ' DataRow lookup by name falls back to a case-insensitive match, so "KeyColumn" here reads
        ' the column whichever case the query uses.
        datarow = GetFirstRow(ds)
        If datarow Is Nothing Then
            Return 0
        Else
            Return MxDataUtility.LongValue(datarow("KeyColumn"))
        End If

    End Function


    ''' <summary>
    ''' Runs the cashier update for an existing deposit over the window openDate to closeDate for
    ''' clerkIDName. The cashier Create… methods call it after InsertShift, and again on an existing
    ''' row only when recalculateExistingShift is True, so the row must already exist. It returns -1
    ''' when the policy absorbs an error.
    ''' </summary>
    Public Shared Function UpdateByCashier(ByVal transactionCashDepositID As Int64, ByVal entityID As Int64, ByVal openDate As DateTime, ByVal closeDate As DateTime, ByVal clerkIDName As String, Optional ByVal transaction As SqlTransaction = Nothing) As Int32
        Dim result As Int32 = -1
        Try
            result = qryRENVATECTransactionCashDeposit_UpdateByCashier(transactionCashDepositID, entityID, openDate, closeDate, clerkIDName, transaction)
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Same parameters, transaction handling and -1 convention as UpdateByCashier; only the query
    ''' run differs.
    ''' </summary>
    Public Shared Function UpdateByCashierFinancialRadiant(ByVal transactionCashDepositID As Int64, ByVal entityID As Int64, ByVal openDate As DateTime, ByVal closeDate As DateTime, ByVal clerkIDName As String, Optional ByVal transaction As SqlTransaction = Nothing) As Int32
        Dim result As Int32 = -1
        Try
            result = qryRENVATECTransactionCashDeposit_UpdateByCashierFinancialRadiant(transactionCashDepositID, entityID, openDate, closeDate, clerkIDName, transaction)
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Same parameters, transaction handling and -1 convention as UpdateByCashier and
    ''' UpdateByCashierFinancialRadiant; only the query run differs.
    ''' </summary>
    Public Shared Function UpdateByCashierFinancial(ByVal transactionCashDepositID As Int64, ByVal entityID As Int64, ByVal openDate As DateTime, ByVal closeDate As DateTime, ByVal clerkIDName As String, Optional ByVal transaction As SqlTransaction = Nothing) As Int32
        Dim result As Int32 = -1
        Try
            result = qryRENVATECTransactionCashDeposit_UpdateByCashierFinancial(transactionCashDepositID, entityID, openDate, closeDate, clerkIDName, transaction)
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Writes back a selected set of fields keyed on TransactionCashDepositID: open and close
    ''' times, type, register, count references, user IDs, status flags, tender and card totals, and
    ''' polled values. Denomination counts such as Dollar200 or FCent1, the Qty_ and most Amt_
    ''' figures, and the Batch fields are not sent. Changing those on the object and calling this
    ''' method does not reach the query; InsertAll is the method that sends them. It returns -1 when
    ''' the policy absorbs an error.
    ''' </summary>
    Public Shared Function UpdateCashDeposit(ByVal cashDeposit As Brinofen.BusinessObjects.TransactionCashDeposit, Optional ByVal transaction As SqlTransaction = Nothing, Optional actionOriginator As AuditActionOriginator = Nothing) As Integer
        Dim result As Integer = -1
        Try
            With cashDeposit
                result = qryRENVATECTransactionCashDeposit_Update(.TransactionCashDepositID, .OpenDate, .CloseDate, .CashierName, .Type, _
                                                             .RegisterNumber, .Cheque, .StartingFloatCountRefID, .RegisterCountRefID, _
                                                             .FloatCountRefID, .ManagerUserID, .TeamMemberUserID, .StatusLocked, _
                                                             .StatusAuthorised, .StatusVerificationLocked, .StatusVerificationAuthorised, _
                                                             .ManagerAuthorisationOverride, .ManagerVerificationAuthorisationOverride, _
                                                             .ClerkName, .Comments2, .OperatorID, .ManagerID, .Amt_Skims, _
                                                             .CashDeposit, .CashFloat2, .EFTPOS, .EFTPOSOriginal, .PettyCash, _
                                                             .Vouchers, .Promo, .OtherUnPaid, .CashOver, .RegisterSales, .CardVisa, _
                                                             .CardMaster, .CardDiners, .CardAMEX, .CardOther, .CardDebit, .ExplainVariance, _
                                                             .POSShiftID, .Accounts, .CashOut, .GiftCertificateSold, .GiftCertificateRedeemed, _
                                                             .BankingEnvelope, .VoucherCheques, .VouchersPolled, .ChequesPolled, .VoucherChequesPolled, _
                                                             .ClosingFloat, .FloatNumber, .WitnessUserID, .Deposit, .PreviousDeposit, .LoyaltyCard, .PaidIn, .CheckDeposit, .CouponCount, .TotalCoupon, .CouponOverShort, transaction)
            End With
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
    End Function

    Public Shared Function DeleteCashDeposit(ByVal id As Int64) As Integer
        Dim ret As Integer = -1
        Try
            ' The row is read before the delete because its close date, register, clerk and entity
            ' are needed for the audit text afterwards.
            Dim deposit = GetDepositById(id)
            ret = qryRENVATECTransactionCashDeposit_Delete(id)
            ' When the id matched nothing, an empty object stands in so the String.Format and
            ' EntityID reads below do not dereference Nothing. The audit then records the default
            ' values of those properties.
            If deposit Is Nothing Then
                deposit = New TransactionCashDeposit
            End If
            Dim details As String = String.Format("Cash Deposit Deleted. Cash Deposit Id - {0}, Cash Deposit Date - {1}, Register Number - {2}, Clerk - {3}.",
                                                  id,
                                                  deposit.CloseDate.Date,
                                                  deposit.RegisterNumber,
                                                  deposit.ClerkName)
            ' The audit entry is written whatever count the delete returned. CInt narrows the
            ' Int64 EntityID, and a value above Int32.MaxValue throws OverflowException, which is
            ' caught below like a query failure.
            Audit(New AuditableItem(GetStandardAuditItem(AuditItem.AuditCategory.CashManagement, _
                                                         AuditItem.AuditEvent.CashUpDeleted, _
                                                         "Cash Deposit Deleted", details, _
                                                         CInt(deposit.EntityID)), Nothing))
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Lists the deposits of the trading day for the given date and entity as a DataSet, returning
    ''' Nothing when DataSetValid rejects it or an error was absorbed.
    ''' </summary>
    Public Shared Function TransactionCashDeposit_ListByEntityIDTradingDay(ByVal entityID As Int64, ByVal [date] As DateTime) As DataSet
        Dim result As DataSet = Nothing
        Try
            result = qryRENVATECTransactionCashDeposit_ListByEntityIDTradingDay(entityID, [date])
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If ServicesUtility.DataSetValid(result) Then
            Return result
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Uses DataSetHasRows rather than DataSetValid, so an empty result becomes Nothing. When rows
    ''' exist, the first table is renamed to "0" before return, so callers that look the table up by
    ''' name must use "0".
    ''' </summary>
    Public Shared Function GetByTransactionCashDepositID(ByVal id As Int64) As DataSet
        Dim ds As DataSet = Nothing

        Try
            ds = qryRENVATECTransactionCashDeposit_GetByTransactionCashDepositID(id)
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If ServicesUtility.DataSetHasRows(ds) Then
            ds.Tables(0).TableName = "0"
            Return ds
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Queries the petty cash totals, not the deposit rows, for clerkIDName between startTime and
    ''' endTime. The result follows the same Nothing rules as the DataSet list methods.
    ''' </summary>
    Public Shared Function GetTotalPettyCashByCashier(ByVal entityID As Long,
                                                     ByVal startTime As DateTime,
                                                     ByVal endTime As DateTime,
                                                      clerkIDName As String) As DataSet
        Dim result As DataSet = Nothing
        Try
            result = qryRENVATECTransactionPettyCash_GetTotalByCashier(entityID, startTime, endTime, clerkIDName)
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If ServicesUtility.DataSetValid(result) Then
            Return result
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' DataSet list of the entity's deposits for one date, or Nothing when DataSetValid rejects it
    ''' or an error was absorbed.
    ''' </summary>
    Public Shared Function ListByEntityIDDate(ByVal entityID As Int64, ByVal [date] As DateTime) As DataSet
        Dim result As DataSet = Nothing

        Try
            result = qryRENVATECTransactionCashDeposit_ListByEntityIDDate(entityID, [date])
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If ServicesUtility.DataSetValid(result) Then
            Return result
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Like ListByEntityIDDate but also filtered by operatorID, which comes first in the argument
    ''' list.
    ''' </summary>
    Public Shared Function ListByEntityIDDateUserID(ByVal operatorID As Int64, ByVal entityID As Int64, ByVal [date] As DateTime) As DataSet
        Dim result As DataSet = Nothing

        Try
            result = qryRENVATECTransactionCashDeposit_ListByEntityIDDateUserID(operatorID, entityID, [date])
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If ServicesUtility.DataSetValid(result) Then
            Return result
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Finds the deposit already created for a POS shift, keyed on entity and shift ID together.
    ''' The shift Create… methods use it as their existence check: a positive ID means they skip
    ''' InsertShift. A 0, from no row or from an absorbed error, makes them insert a new row.
    ''' </summary>
    Public Shared Function GetDepositIdByEntityIdPosShiftId(ByVal entityId As Int64, ByVal posShiftId As Int64, Optional ByVal transaction As SqlTransaction = Nothing) As Int64
        Dim ds As DataSet = Nothing
        Dim row As DataRow

        Try
            ds = qryRENVATECTransactionCashDeposit_GetByEntityIdPOSShiftId(entityId, posShiftId,,, transaction)
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        row = GetFirstRow(ds)
        If row Is Nothing Then
            Return 0
        Else
            Return MxDataUtility.LongValue(row("TransactionCashDepositId"))
        End If
    End Function

    ''' <summary>
    ''' Loads one deposit by ID from the first reader row, or returns Nothing when no row matches or
    ''' the policy absorbed an error.
    ''' </summary>
    Public Shared Function GetDepositById(id As Long, Optional transaction As SqlTransaction = Nothing) As TransactionCashDeposit
        Dim deposit As TransactionCashDeposit = Nothing
        Try
            Using reader As IDataReader = qryRENVATECTransactionCashDeposit_GetByTransactionCashDepositID_Reader(id, transaction)
                If reader.Read() Then
                    deposit = New TransactionCashDeposit(reader)
                End If
            End Using
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ' LinkedTotalBanking is computed only for deposits that CashupSettingsService accepts
        ' under the POS-ID-as-register-number and poll-POS-register settings. Other deposits keep
        ' whatever the TransactionCashDeposit constructor set. The linked lookup runs without the
        ' transaction argument.
        If deposit IsNot Nothing AndAlso CashupSettingsService.CheckAllowPosIDAsRegisterNumberAndIsPollPosRegister(deposit) Then
            deposit.LinkedTotalBanking = CalculateLinkedTotalBanking(deposit)
        End If

        Return deposit
    End Function

    ''' <summary>
    ''' Sums TotalBanking over the deposits linked to cd by entity, deposit date and register
    ''' number. For example, linked rows with 120.50 and 79.50 give 200.00. CDec converts each
    ''' value, so a TotalBanking that cannot be converted throws here.
    ''' </summary>
    Public Shared Function CalculateLinkedTotalBanking(cd As TransactionCashDeposit) As Decimal
        Dim total As Decimal = 0

        Dim linked As List(Of TransactionCashDeposit) = GetLinkedTransactionCashDeposits(cd.EntityID, cd.CashDepositDate, cd.RegisterNumber)

        For Each ld As TransactionCashDeposit In linked
            total += CDec(ld.TotalBanking)
        Next

        Return total
    End Function


    ''' <summary>
    ''' Returns the first deposit the untouched-cashier query finds for this clerk ID and name
    ''' within the dayOpen to dayClose window. It returns Nothing when none matches or the policy
    ''' absorbed an error.
    ''' </summary>
    Public Shared Function GetUntouchedCashierDeposit(entityID As Int64,
                                                      dayOpen As DateTime,
                                                      dayClose As DateTime,
                                                      clerkId As Integer,
                                                      clerkName As String,
                                                      Optional transaction As SqlTransaction = Nothing) As TransactionCashDeposit

        Dim deposit As TransactionCashDeposit = Nothing

        Try
            Using reader As IDataReader = qryRENVATECTransactionCashDeposit_GetUntouchedCashierDepositForDayByMxShift_Reader(entityID,
                                                                                                          dayOpen,
                                                                                                          dayClose,
                                                                                                          clerkId,
                                                                                                          clerkName,
                                                                                                          transaction)
                If reader.Read() Then
                    deposit = New TransactionCashDeposit(reader)
                End If
            End Using
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return deposit
    End Function

    Public Shared Function CreateDayCloseDeposit(entityId As Long, entityTypeId As Long, ownerEntityId As Long,
                                                 startDate As DateTime, endDate As DateTime, periodNo As Integer, fiscalYear As String,
                                                 registerId As Integer, clerkId As Integer, clerkName As String,
                                                 shiftClose As DateTime, clerkIdName As String,
                                                 depositAmount As Double,
                                                 Optional transaction As SqlClient.SqlTransaction = Nothing) As Boolean

        Dim DayOpen, DayClose As DateTime
        ' DayOpen and DayClose are passed as unset locals and filled by GetForCalendarDay for the
        ' calendar day of shiftClose. DayOpen then becomes the start of the summary window, which
        ' ends at shiftClose itself.
        MXDayService.GetForCalendarDay(entityId, shiftClose, DayOpen, DayClose)

        ' A new Day Close row is inserted without looking for an existing one, so a second call
        ' for the same day inserts a second row. Its deposit date is shiftClose.Date and its POS
        ' shift ID is Long.MinValue.
        Dim cashDepositId As Long = Insert(entityId, entityTypeId, ownerEntityId, fiscalYear, startDate, endDate, periodNo, shiftClose.Date, clerkId, clerkName,
                          EnumUtils(Of CashDepositType).GetDescription(CashDepositType.DayClose), Long.MinValue, transaction)
        ' Insert returns 0 both when no key came back and when the policy absorbed an exception,
        ' so both cases end here as False rather than as an exception.
        If cashDepositId <= 0 Then
            Return False ' failed to insert.
        Else
            ' Totals come from the transaction summary between DayOpen and shiftClose, with
            ' depositAmount passed through. This call has no Try around it, so its exceptions
            ' reach the caller, who can roll back the inserted row through the transaction.
            Dim result As Int32 = qryRENVATECTransactionCashDeposit_UpdateFromTransactionSummary(entityId, fiscalYear, DayOpen, shiftClose, depositAmount, cashDepositId, transaction)
            ' A non-positive count returns False, but the inserted row stays unless the caller
            ' rolls back the transaction.
            If result <= 0 Then
                Return False
            End If
        End If

        Return True
    End Function

    ' PARJOURNAL ONLY
    Public Shared Function UpdateFromTransactionSummaryByRegister(ByVal entityID As Long, ByVal fiscalYear As String, ByVal openDate As DateTime, ByVal closeDate As DateTime, ByVal registerID As Int32, ByVal transactionCashDepositID As Int64) As Int32
        Dim result As Int32 = -1
        Try
            result = qryRENVATECTransactionCashDeposit_UpdateFromTransactionSummaryByRegister(entityID, fiscalYear, openDate, closeDate, registerID, transactionCashDepositID)
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Creates or reuses the Store Close deposit for closeDate, then recomputes its totals over the
    ''' store's trading day. It throws MxException when no positive ID results; otherwise it returns
    ''' True and passes the ID back through returnedTransactionCashDepositId.
    ''' </summary>
    Public Shared Function CreateStoreCloseDeposit(entityId As Long, entityTypeId As Long, ownerEntityId As Long,
                                                    periodStartDate As DateTime, periodEndDate As DateTime, periodNo As Integer, fiscalYear As String,
                                                    closeDate As DateTime,
                                                    Optional ByRef returnedTransactionCashDepositId As Long = 0,
                                                    Optional transaction As SqlClient.SqlTransaction = Nothing) As Boolean

        Dim storeDayOpen As DateTime, storeDayClose As DateTime
        ' storeDayOpen and storeDayClose are filled for the calendar day of closeDate and bound
        ' the summary window used further down.
        MXDayService.GetForCalendarDay(entityId, closeDate, storeDayOpen, storeDayClose)

        ' If a store close deposit already exists for this entity and close date, its ID is
        ' reused and only the totals are recalculated. Repeated store closes for a date
        ' therefore do not insert a second row.
        Dim cd As TransactionCashDeposit = GetByEntityCashDepositDate(entityId, closeDate)
        Dim storeCloseType As String = EnumUtils(Of CashDepositType).GetDescription(CashDepositType.StoreClose)
        ' GetByEntityCashDepositDate returns only the first deposit for the date, which may be a
        ' cashier or shift row. In that case every deposit of the date is scanned, and the first
        ' whose Type text equals the Store Close description is used. If none matches, cd stays
        ' Nothing and a new row is inserted.
        If cd IsNot Nothing AndAlso cd.Type <> storeCloseType Then
            cd = Nothing
            Dim deposits As TransactionCashDepositList = ListAllByEntityIDDate_Reader(entityId, closeDate)
            If deposits IsNot Nothing Then
                For Each d As TransactionCashDeposit In deposits
                    If d.Type = storeCloseType Then
                        cd = d
                        Exit For
                    End If
                Next
            End If
        End If
        Dim cashDepositId As Long = 0
        ' New store close rows carry operator ID 0, an empty operator name and Long.MinValue as
        ' POS shift ID, with the date part of closeDate as deposit date.
        If cd Is Nothing Then

            cashDepositId = Insert(entityId, entityTypeId, ownerEntityId, fiscalYear, periodStartDate, periodEndDate, periodNo,
                                       closeDate.Date(), 0, "", EnumUtils(Of CashDepositType).GetDescription(CashDepositType.StoreClose),
                                       Long.MinValue, transaction)
        Else
            cashDepositId = cd.TransactionCashDepositID
        End If

        ' This covers both a failed insert, which returns 0, and a reused row whose ID is not
        ' positive. Throwing rather than returning False lets the caller's transaction be rolled
        ' back.
        If cashDepositId <= 0 Then
            Throw New MxException($"Failed to insert store close to tbTransactionCashDeposit for EntityId [{entityId}]")
        End If

        ' The window ends one second before storeDayClose, so the next trading day's first second
        ' is left out; for example, a close at 06:00:00 gives an end of 05:59:59. When
        ' storeDayClose equals SqlDateTime.MinValue it is passed unchanged, since subtracting a
        ' second would fall below the smallest value SQL Server datetime accepts. The returned
        ' count is not checked.
        Dim result As Int32 = qryRENVATECTransactionCashDeposit_UpdateFromTransactionSummaryForStoreClose(entityId, fiscalYear, storeDayOpen, If(SqlDateTime.MinValue.CompareTo(storeDayClose) = 0, storeDayClose, storeDayClose.AddSeconds(-1)), cashDepositId, transaction)

        ' The ID goes back to the caller before the audit, whether the row was inserted or reused.
        returnedTransactionCashDepositId = cashDepositId

        Dim details As String = String.Format("Cash Deposit Created. Cash Deposit Id - {0}, Cash Deposit Date - {1}.",
                                              cashDepositId,
                                              closeDate.Date)
        ' The audit says "Created" in both cases, inserted or reused, and always uses CInt on
        ' entityId, which throws for values above Int32.MaxValue.
        Audit(New AuditableItem(GetStandardAuditItem(AuditItem.AuditCategory.CashManagement,
                                                     AuditItem.AuditEvent.CashUpCreated,
                                                     "Cash Deposit Created", details,
                                                     CInt(entityId)), Nothing))

        Return True
    End Function

    ''' <summary>
    ''' Ensures one register shift-close deposit per POS shift and fills it from the register's
    ''' transaction summary for that shift. It throws MxException when the shift is missing, belongs
    ''' to another entity, or cannot be inserted.
    ''' </summary>
    Public Shared Function CreateShiftCloseDeposit(mxShiftId As Long, entityId As Long, entityTypeId As Long, ownerEntityId As Long,
                                                   startDate As DateTime, endDate As DateTime, periodNo As Integer, fiscalYear As String,
                                                   registerId As Integer, clerkId As Integer, clerkName As String,
                                                   shiftClose As DateTime, clerkIdName As String,
                                                   Optional recalculateExistingShift As Boolean = False,
                                                   Optional transaction As SqlClient.SqlTransaction = Nothing,
                                                   Optional ByRef returnedTransactionCashDepositId As Long = 0) As Boolean
        ' Loading the shift first gives both the validation and the ShiftOpen and ShiftClose times
        ' used for the deposit window. Checking EntityID stops a shift ID from another entity from
        ' creating a deposit under this one.
        Dim shift As MxShift = DayShiftMarkerService.GetByShiftID(mxShiftId, transaction)
        If shift Is Nothing Then
            Throw New MxException($"Failed to find a matching register shift for MxShiftId [{mxShiftId}]")
        End If
        If shift.EntityID <> entityId Then
            Throw New MxException($"Incorrect EntityId. Register shift for MxShiftId [{mxShiftId}] has EntityId [{shift.EntityID}], expecting [{entityId}]")
        End If

        ' The lookup uses the shift's own EntityID, which the check above has just made equal to
        ' entityId.
        Dim cashDepositId As Long = GetDepositIdByEntityIdPosShiftId(shift.EntityID, mxShiftId, transaction)
        If cashDepositId <= 0 Then
            ' New rows take shift.ShiftOpen.Date as deposit date, so a shift that crosses midnight
            ' is filed under the day it opened. The stored window is the shift's own open and
            ' close times, while startDate and endDate go in as the period bounds.
            cashDepositId = InsertShift(entityId, entityTypeId, ownerEntityId, fiscalYear, startDate, endDate, periodNo, shift.ShiftOpen.Date, clerkId, clerkName,
                          CashDepositType.ShiftClose, registerId, shift.ShiftOpen, shift.ShiftClose, clerkIdName, mxShiftId, transaction)
            If cashDepositId <= 0 Then
                Throw New MxException($"Failed to insert register shift close for EntityId [{entityId}], MxShiftId [{mxShiftId}]")
            End If
        Else
            ' An existing deposit with no recalculation requested returns its ID at once, with no
            ' update and no audit entry.
            If Not recalculateExistingShift Then
                returnedTransactionCashDepositId = cashDepositId
                Return True
            End If
        End If

        ' Runs the by-register summary over the shift's open and close times inside the caller's
        ' transaction; its count is not checked.
        Dim result As Int32 = qryRENVATECTransactionCashDeposit_UpdateFromTransactionSummaryByRegister(entityId, fiscalYear, shift.ShiftOpen, shift.ShiftClose, registerId, cashDepositId, transaction)
        returnedTransactionCashDepositId = cashDepositId

        ' The audit text takes its date from the shiftClose argument, which can differ from the
        ' stored deposit date, shift.ShiftOpen.Date, for a shift spanning midnight.
        Dim details As String = String.Format("Register Cash Deposit Created. Cash Deposit Id - {0}, Cash Deposait Date - {1}, Register Id - {2}, Clerk - {3}, ",
                                              cashDepositId,
                                              shiftClose.Date,
                                              registerId,
                                              clerkName)
        Audit(New AuditableItem(GetStandardAuditItem(AuditItem.AuditCategory.CashManagement,
                                                     AuditItem.AuditEvent.CashUpCreated,
                                                     "Register Cash Deposit Created", details,
                                                     CInt(entityId)), Nothing))

        Return True
    End Function

    ''' <summary>
    '''     Creates a cashier deposit for the given MxShiftId.
    ''' </summary>
    Public Shared Function CreateCashDeposit(mxShiftId As Long, entityId As Long, entityTypeId As Long, ownerEntityId As Long,
                                             periodStartDate As DateTime, periodEndDate As DateTime, periodNo As Integer, fiscalYear As String,
                                             clerkIdName As String,
                                             Optional recalculateExistingShift As Boolean = False,
                                             Optional transaction As SqlClient.SqlTransaction = Nothing) As Long

        ' Returns the deposit ID rather than a Boolean, including the existing ID when no
        ' recalculation is asked for. The shift record supplies the dates and the clerk ID and
        ' name for a new row.
        Dim shift As MxShift = DayShiftMarkerService.GetByShiftID(mxShiftId, transaction)
        Dim cashDepositId As Long = GetDepositIdByEntityIdPosShiftId(shift.EntityID, mxShiftId, transaction)
        If cashDepositId <= 0 Then
            ' Nothing passed for the Int32 register number becomes 0, so cashier-close rows
            ' created here carry register 0.
            cashDepositId = InsertShift(entityId, entityTypeId, ownerEntityId, fiscalYear, periodStartDate, periodEndDate, periodNo, shift.ShiftOpen.Date, shift.ClerkID, shift.ClerkName,
                                        CashDepositType.CashierClose, Nothing, shift.ShiftOpen, shift.ShiftClose, clerkIdName, mxShiftId, transaction)
            If cashDepositId <= 0 Then
                Throw New MxException($"Failed to insert cashier shift close for EntityId [{entityId}], MxShiftId [{mxShiftId}]")
            End If
        Else
            ' An existing deposit is returned untouched, with no cashier update and no audit
            ' entry, unless recalculateExistingShift is True.
            If Not recalculateExistingShift Then
                Return cashDepositId
            End If
        End If

        ' The cashier update runs for both new rows and recalculated rows, over the shift's open
        ' and close times; its count is not checked.
        UpdateByCashier(cashDepositId, entityId, shift.ShiftOpen, shift.ShiftClose, clerkIdName, transaction)

        Dim details As String = $"Cash Deposit Created.  Cash Deposit Id - {cashDepositId}, Cash Deposit Date - {shift.ShiftClose.Date}, Clerk - {clerkIdName}"
        Audit(New AuditableItem(GetStandardAuditItem(AuditItem.AuditCategory.CashManagement,
                                                     AuditItem.AuditEvent.CashUpCreated,
                                                     "Cash Deposit Created", details,
                                                     CInt(entityId)), Nothing))

        Return cashDepositId

    End Function

    ''' <summary>
    ''' Boolean form of the cashier-close flow. Before any lookup it throws when the shift is
    ''' missing or belongs to another entity, and it then inserts or reuses the deposit keyed on the
    ''' POS shift.
    ''' </summary>
    Public Shared Function CreateCashierShiftDeposit(mxShiftId As Long, entityId As Long, entityTypeId As Long, ownerEntityId As Long,
                                                     periodStartDate As DateTime, periodEndDate As DateTime, periodNo As Integer, fiscalYear As String,
                                                     clerkIdName As String,
                                                     Optional recalculateExistingShift As Boolean = False,
                                                     Optional transaction As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim shift As MxShift = DayShiftMarkerService.GetByShiftID(mxShiftId, transaction)
        If shift Is Nothing Then
            Throw New MxException($"Failed to find a matching cashier shift for MxShiftId [{mxShiftId}]")
        End If
        If shift.EntityID <> entityId Then
            Throw New MxException($"Incorrect EntityId. Cashier shift for MxShiftId [{mxShiftId}] has EntityId [{shift.EntityID}], expecting [{entityId}]")
        End If

        Dim cashDepositId As Long = GetDepositIdByEntityIdPosShiftId(shift.EntityID, mxShiftId, transaction)
        If cashDepositId <= 0 Then
            ' As in CreateCashDeposit, the clerk comes from the shift record, and the register
            ' number Nothing becomes 0.
            cashDepositId = InsertShift(entityId, entityTypeId, ownerEntityId, fiscalYear, periodStartDate, periodEndDate, periodNo, shift.ShiftOpen.Date, shift.ClerkID, shift.ClerkName,
                                        CashDepositType.CashierClose, Nothing, shift.ShiftOpen, shift.ShiftClose, clerkIdName, mxShiftId, transaction)
            If cashDepositId <= 0 Then
                Throw New MxException($"Failed to insert cashier shift close for EntityId [{entityId}], MxShiftId [{mxShiftId}]")
            End If
        Else
            ' True is returned for an existing deposit even though nothing was recalculated, so
            ' True alone does not tell the caller whether an update ran.
            If Not recalculateExistingShift Then
                Return True
            End If
        End If

        ' Refreshes the cashier figures over the shift window for a new row or a requested
        ' recalculation, then the audit entry below is written.
        UpdateByCashier(cashDepositId, entityId, shift.ShiftOpen, shift.ShiftClose, clerkIdName, transaction)

        Dim details As String = $"Cashier Shift Deposit Created. Cash Deposit Id -{cashDepositId}, Cash Deposit Date - {shift.ShiftClose.Date}, Clerk - {clerkIdName}"
        Audit(New AuditableItem(GetStandardAuditItem(AuditItem.AuditCategory.CashManagement,
                                                     AuditItem.AuditEvent.CashUpCreated,
                                                     "Cashier Shift Deposit Created", details,
                                                     CInt(entityId)), Nothing))

        Return True

    End Function

    ''' <summary>
    ''' Creates a new POS shift and its cashier deposit in one call, with no existence check, so
    ''' every call adds a shift and a deposit. The steps run in a fixed order inside the caller's
    ''' transaction: read the day number, find the shift's start time, take a shift number, insert
    ''' the POS shift, insert the deposit, then run the cashier update.
    ''' </summary>
    Public Shared Function CreateCashierShiftDeposit(posType As String, entityID As Int64, entityTypeID As Int64, ownerEntityID As Int64, fiscalYear As String, startDate As DateTime, endDate As DateTime, periodNo As Integer, clerkID As Integer, clerkName As String, clerkIDName As String, registerID As Integer, closeDate As Date, Optional transaction As SqlTransaction = Nothing) As Boolean

        ' GetNextNumber reads the Day counter for the entity, and a value of 0 or below is treated
        ' as failure before any row is written.
        Dim currentDayNumber As Int64 = TakeANumberService.GetNextNumber(entityID, TakeANumberService.TakeANumberType.Day, transaction)
        If currentDayNumber <= 0 Then
            Throw New MxException($"Failed to get current day for entityID:[{entityID}]")
        End If

        ' The cashier's previous shift in this day supplies the open date. When the cashier has
        ' none, the day record itself is used, so a first shift starts at the day's OpenDate.
        Dim previousShiftRow As DataRow = POSShiftService.GetPreviousShiftByCashierForCurrentDay(entityID, clerkName, clerkID, currentDayNumber, transaction)

        If previousShiftRow Is Nothing Then
            previousShiftRow = POSDayService.GetByCurrentDay(entityID, currentDayNumber, transaction)
            If previousShiftRow Is Nothing Then
                Throw New MxException($"Failed to find an open day for entityID:[{entityID}] CurrentDay:[{currentDayNumber}]")
            End If
        End If

        ' OpenDate from whichever row was found becomes the start of both the POS shift and the
        ' deposit window. MxConstants.DATETIME_NULL marks a row that has no open date yet.
        Dim currentDayOpenDate As DateTime = MxDataUtility.DateTimeValue(previousShiftRow("OpenDate"))
        If currentDayOpenDate = MxConstants.DATETIME_NULL Then
            Throw New MxException($"No open date set for current day or shift. EntityID:[{entityID}] CurrentDay:[{currentDayNumber}]")
        End If

        ' UpdateAndTakeANumber advances the Shift counter. A later throw therefore consumes a
        ' shift number unless the caller rolls the transaction back.
        Dim currentShiftNumber As Int64 = TakeANumberService.UpdateAndTakeANumber(entityID, TakeANumberService.TakeANumberType.Shift, transaction)
        If currentShiftNumber <= 0 Then
            Throw New MxException($"Failed to get a new unique shiftID for EntityID:[{entityID}]")
        End If

        ' CInt narrows the Int64 day and shift numbers, which throws if either exceeds
        ' Int32.MaxValue. The shift runs from currentDayOpenDate to closeDate.
        Dim shiftId As Int64 = POSShiftService.Insert(posType, entityID, registerID, clerkID, clerkName, currentDayOpenDate, closeDate, CInt(currentDayNumber), CInt(currentShiftNumber), transaction)
        If shiftId <= 0 Then
            Throw New MxException($"Failed to insert POS shift record for EntityID:[{entityID}]")
        End If

        ' The new POS shift ID links the deposit to the shift just inserted. closeDate.Date
        ' becomes the deposit date and registerID the register number.
        Dim cashDepositid As Int64 = InsertShift(entityID, entityTypeID, ownerEntityID, fiscalYear, startDate, endDate, periodNo, closeDate.Date, clerkID,
                                           clerkName, CashDepositType.CashierClose, registerID, currentDayOpenDate, closeDate, clerkIDName, shiftId, transaction)
        If cashDepositid <= 0 Then
            Throw New MxException($"Failed to insert cashier shift close for EntityId [{entityID}]")
        End If

        ' The cashier update uses the same window as the POS shift, from currentDayOpenDate to
        ' closeDate, so the deposit covers the sales of that new shift.
        UpdateByCashier(cashDepositid, entityID, currentDayOpenDate, closeDate, clerkIDName, transaction)

        Dim details As String = $"Cashier Shift Deposit Created. Cash Deposit Id - {cashDepositid}, Cash Deposit Date - {closeDate.Date}, Register Id - {registerID}, Clerk - {clerkIDName}"
        Audit(New AuditableItem(GetStandardAuditItem(AuditItem.AuditCategory.CashManagement,
                                                     AuditItem.AuditEvent.CashUpCreated,
                                                     "Cashier Shift Deposit Created", details,
                                                     CInt(entityID)), Nothing))

        Return True

    End Function

    Public Shared Function CloseOpenCashierShifts(entityId As Int64, closeDate As DateTime, Optional combineUntouchedDeposits As Boolean = True, Optional transaction As SqlTransaction = Nothing) As Boolean

        Dim dayShift = MXDayService.RetrieveTradingDayInfoForTradingTime(entityId, closeDate, transaction)
        If dayShift IsNot Nothing Then

            Dim cashierShifts As MxShiftList = DayShiftMarkerService.ListOpenCashierShifts(entityId, dayShift.DayOpen, dayShift.DayClose)

            For Each shift In cashierShifts

            Next

        End If
    End Function

    ''' <summary>
    ''' PARJournal version of the register shift-close flow. It inserts or reuses the deposit for
    ''' the POS shift and fills it through UpdateFromTransactionSummary_PARJOURNAL, which writes its
    ''' own audit entry.
    ''' </summary>
    Public Shared Function CreateRegisterShiftDeposit_PARJournal(mxShiftId As Long, entityId As Long, entityTypeId As Long, ownerEntityId As Long,
                                                   periodStartDate As DateTime, periodEndDate As DateTime, periodNo As Integer, fiscalYear As String,
                                                   registerNumber As Integer,
                                                   clerkIdName As String,
                                                   Optional recalculateExistingShift As Boolean = False,
                                                   Optional transaction As SqlClient.SqlTransaction = Nothing) As Boolean

        Dim shift As MxShift = DayShiftMarkerService.GetByShiftID(mxShiftId, transaction)
        If shift Is Nothing Then
            Throw New MxException($"Failed to find a matching shift for MxShiftId [{mxShiftId}]")
        End If

        If shift.EntityID <> entityId Then
            Throw New MxException($"Incorrect EntityId. Shift for MxShiftId [{mxShiftId}] has EntityId [{shift.EntityID}], expecting [{entityId}]")
        End If

        Dim cashDepositId As Long = GetDepositIdByEntityIdPosShiftId(shift.EntityID, mxShiftId, transaction)

        If cashDepositId <= 0 Then
            ' The clerk comes from the shift record, while the register number comes from the
            ' caller. The type is passed as description text, which selects the string overload of
            ' InsertShift.
            cashDepositId = InsertShift(entityId, entityTypeId, ownerEntityId, fiscalYear, periodStartDate, periodEndDate, periodNo, shift.ShiftOpen.Date, shift.ClerkID, shift.ClerkName, EnumUtils(Of CashDepositType).GetDescription(CashDepositType.ShiftClose), registerNumber, shift.ShiftOpen, shift.ShiftClose, clerkIdName, mxShiftId, transaction)
            If cashDepositId <= 0 Then
                Throw New MxException($"Failed to insert shift close for EntityId [{entityId}], MxShiftId [{mxShiftId}]")
            End If
        Else
            If Not recalculateExistingShift Then
                Return True
            End If
        End If

        ' UpdateFromTransactionSummary_PARJOURNAL returns -1 when its exception was absorbed by
        ' the policy, and 0 or less otherwise on no change, so both surface here as MxException.
        If UpdateFromTransactionSummary_PARJOURNAL(entityId, fiscalYear, shift.ShiftOpen, shift.ShiftClose, cashDepositId, registerNumber, transaction) <= 0 Then
            Throw New MxException($"Failed to update shift close deposit in tbTransactionCashDeposit with TransactionCashDepositId [{cashDepositId}], MxShiftId [{mxShiftId}]")
        End If

        Return True
    End Function

    ''' <summary>
    ''' Register shift-close flow for callers that already hold the register's figures. Sales,
    ''' skims, cards, on-account, vouchers and cheques are passed straight to the incremental
    ''' update, instead of being summed from the transaction summary.
    ''' </summary>
    Public Shared Function CreateIncrementalRegisterCloseDeposit(mxShiftId As Long, entityId As Long, entityTypeId As Long, ownerEntityId As Long,
                           startDate As DateTime, endDate As DateTime, periodNo As Integer, fiscalYear As String,
                           registerId As Integer,
                           registerSales As Decimal, skims As Decimal, cards As Decimal, onAccount As Decimal,
                           vouchers As Decimal, cheques As Decimal,
                           clerkId As Integer, clerkName As String,
                           dayOpen As DateTime,
                           shiftClose As DateTime, clerkIdName As String,
                           Optional recalculateExistingShift As Boolean = False,
                           Optional transaction As SqlClient.SqlTransaction = Nothing,
                           Optional ByRef returnedTransactionCashDepositId As Long = 0) As Boolean

        Dim shift As MxShift = DayShiftMarkerService.GetByShiftID(mxShiftId, transaction)
        If shift Is Nothing Then
            Throw New MxException($"Failed to find a matching register shift for MxShiftId [{mxShiftId}]")
        End If

        If shift.EntityID <> entityId Then
            Throw New MxException($"Incorrect EntityId. Register shift for MxShiftId [{mxShiftId}] has EntityId [{shift.EntityID}], expecting [{entityId}]")
        End If

        Dim cashDepositId As Long = GetDepositIdByEntityIdPosShiftId(shift.EntityID, mxShiftId, transaction)
        If cashDepositId <= 0 Then
            ' New rows here take shiftClose.Date as deposit date, unlike CreateShiftCloseDeposit,
            ' which uses shift.ShiftOpen.Date. A shift crossing midnight is therefore filed under
            ' the day it closed.
            cashDepositId = InsertShift(entityId, entityTypeId, ownerEntityId, fiscalYear, startDate, endDate, periodNo, shiftClose.Date, clerkId, clerkName,
                          CashDepositType.ShiftClose, registerId, shift.ShiftOpen, shift.ShiftClose, clerkIdName, mxShiftId, transaction)
            If cashDepositId <= 0 Then
                Throw New MxException($"Failed to insert register shift close for EntityId [{entityId}], MxShiftId [{mxShiftId}]")
            End If
        Else
            ' As in the other shift flows, an existing row without recalculation only reports its
            ' ID back; no update or audit follows.
            If Not recalculateExistingShift Then
                returnedTransactionCashDepositId = cashDepositId
                Return True
            End If
        End If

        ' dayOpen is passed alongside the shift's open and close times. The call has no Try and
        ' its count is not checked, so only an exception stops the audit below.
        qryRENVATECTransactionCashDeposit_UpdateIncrementalRegisterClose(entityId, fiscalYear, shift.ShiftOpen, shift.ShiftClose, dayOpen, registerId,
                                                                    registerSales, skims, cards, onAccount, vouchers, cheques,
                                                                    cashDepositId, transaction)
        returnedTransactionCashDepositId = cashDepositId

        Dim details As String = String.Format("Incremental Register Close Deposit Created. Cash Deposit Id - {0}, Cash Deposit Date - {1}, Register Id - {2}, Clerk - {3}",
                                              cashDepositId,
                                              shift.ShiftClose.Date,
                                              registerId,
                                              clerkName)
        Audit(New AuditableItem(GetStandardAuditItem(AuditItem.AuditCategory.CashManagement,
                                                     AuditItem.AuditEvent.CashUpCreated,
                                                     "Register Close Deposit Created", details,
                                                     CInt(entityId)), Nothing))

        Return True
    End Function

    ' PARJOURNAL ONLY
    Public Shared Function UpdateFromTransactionSummary_PARJOURNAL(ByVal entityID As Int64, ByVal fiscalYear As String, ByVal openDate As DateTime, ByVal closeDate As DateTime, ByVal id As Int64, ByVal registerNumber As Int32, Optional transaction As SqlClient.SqlTransaction = Nothing) As Int32
        Dim result As Int32 = -1
        Try
            result = qryRENVATECTransactionCashDeposit_UpdateFromTransactionSummary_PARJOURNAL(entityID, fiscalYear, openDate, closeDate, id, registerNumber, transaction)

            ' The audit sits inside the Try after the query, so it is skipped when the query
            ' throws but written whatever count the query returned.
            Dim details As String = String.Format("Updated From Transaction Summary. Cash Deposit Date - {0}, Register Id - {1}",
                                                  closeDate.Date,
                                                  registerNumber)
            Audit(New AuditableItem(GetStandardAuditItem(AuditItem.AuditCategory.CashManagement,
                                                         AuditItem.AuditEvent.CashUpUpdated,
                                                         "Updated From Transaction Summary", details,
                                                         CInt(entityID)), Nothing))


        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Runs the new-POS cashier close for one deposit, entity, close time and clerk ID, inside the
    ''' caller's transaction when one is given. It returns -1 when the policy absorbs an error.
    ''' </summary>
    Public Shared Function CashierCloseNewPOS(ByVal transactionCashDepositID As Int64, ByVal entityID As Int64, ByVal closeDate As DateTime, ByVal clerkID As Integer, Optional transaction As SqlClient.SqlTransaction = Nothing) As Int32
        Dim result As Int32 = -1
        Try
            result = qryRENVATECTransactionCashDeposit_CashierCloseNewPOS(transactionCashDepositID, entityID, closeDate, clerkID, transaction)
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Loads the trading-day summaries through a reader and then fills each summary's CloseDateText
    ''' for display.
    ''' </summary>
    Public Shared Function ListByEntityIDTradingDayUsingType(ByVal entityID As Int64, ByVal closeDate As DateTime) As TransactionCashDepositSummaryList
        Dim list As TransactionCashDepositSummaryList = Nothing

        Try
            Using reader As IDataReader = qryRENVATECTransactionCashDeposit_ListByEntityIDTradingDayUsingType_Reader(entityID, closeDate)
                list = New TransactionCashDepositSummaryList(reader)
            End Using
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        For Each summary As TransactionCashDepositSummary In list
            ' The localised text has every hyphen replaced by a space, so a hyphen-separated date
            ' and time comes out with spaces between its parts.
            summary.CloseDateText = Replace(LocalisationService.GetLocalisedDateTimeText(summary.CloseDate), "-", " ")
        Next

        Return list

    End Function

    ''' <summary>
    ''' Returns the closing float last recorded for a register, falling back to the entity's default
    ''' register float. Decimal.MinValue marks "nothing found" throughout the method.
    ''' </summary>
    Public Shared Function GetLastClosingFloatByRegister(ByVal entityID As Int64, ByVal registerNumber As Int32) As Decimal
        Dim ds As DataSet = Nothing
        Dim result As Decimal = Decimal.MinValue

        Try
            ds = qryRENVATECTransactionCashDeposit_GetLastClosingFloatByRegister(entityID, registerNumber)
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If ServicesUtility.DataSetHasRows(ds) Then
            ' Reads the first column of the first row, with Decimal.MinValue passed to
            ' MxDataUtility.DecimalValue as the fallback value.
            result = MxDataUtility.DecimalValue(ds.Tables(0).Rows(0).Item(0), Decimal.MinValue)
        End If

        ' Both no row and a fallback value lead to the default. For example, a register with no
        ' earlier deposit at an entity whose default float is 200 returns 200, and an unknown
        ' entity returns 0.
        If result = Decimal.MinValue Then
            result = DefaultRegisterFloat(entityID)
        End If

        Return result
    End Function

    ''' <summary>
    ''' The entity's default register float; 0 for an unknown entity.
    ''' </summary>
    Private Shared Function DefaultRegisterFloat(ByVal entityID As Int64) As Decimal
        ' The entity is loaded on every call, so GetLastClosingFloatByRegister pays an extra
        ' lookup whenever no stored float is found.
        Dim entity As Entity = EntityService.GetEntityByEntityID(entityID)
        Return If(entity Is Nothing, 0D, entity.DefaultRegisterFloat)
    End Function

    ''' <summary>
    ''' Finds an existing deposit matching the query object's EntityID, CashDepositDate, Type,
    ''' OperatorID, OperatorName and OpenDate, reading only the first row. It returns Nothing when
    ''' nothing matches or the policy absorbed an error.
    ''' </summary>
    Public Shared Function Lookup(query As TransactionCashDeposit, transaction As SqlClient.SqlTransaction) As TransactionCashDeposit
        Dim td As TransactionCashDeposit = Nothing

        Try
            With query
                Using reader As IDataReader = qryRENVATECTransactionCashDeposit_Lookup_Reader(.EntityID, .CashDepositDate, .Type, .OperatorID, .OperatorName, .OpenDate, transaction)
                    If reader.Read Then
                        td = New TransactionCashDeposit(reader)

                        Dim s As New StringBuilder()
                        If td IsNot Nothing Then
                            td.ToString()
                        End If

                    End If
                End Using
            End With

        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return td
    End Function

    ''' <summary>
    ''' Typed list of the entity's deposits for one date and clerk name. It returns Nothing rather
    ''' than an empty list when the policy absorbs an error.
    ''' </summary>
    Public Shared Function ListByEntityIDDateClerkName(entityID As Long, cashDepositDate As Date, clerkName As String) As TransactionCashDepositList
        Dim list As TransactionCashDepositList = Nothing
        Try
            Using reader As IDataReader = qryRENVATECTransactionCashDeposit_ListByEntityIDDateClerkName_Reader(entityID, cashDepositDate, clerkName)
                list = New TransactionCashDepositList(reader)
            End Using
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return list
    End Function

    ''' <summary>
    ''' Returns the first deposit matching entity, business date, clerk name and shift number, or
    ''' Nothing when there is none or an error was absorbed.
    ''' </summary>
    Public Shared Function GetByEntityDateCashierShift(ByVal entityID As Int64, businessDate As DateTime, clerkName As String,
                                                       shiftNumber As Int64) As TransactionCashDeposit
        Dim td As TransactionCashDeposit = Nothing
        Try
            Using r As IDataReader = qryRENVATECTransactionCashDeposit_GetByEntityDateCashierShift_Reader(entityID, businessDate, clerkName,
                                                                                                     shiftNumber)
                If r.Read Then
                    td = New TransactionCashDeposit(r)

                End If

            End Using

        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return td
    End Function

    ''' <summary>
    ''' Lists the deposits linked to a register on a deposit date, which CalculateLinkedTotalBanking
    ''' sums. It returns Nothing rather than an empty list when the policy absorbs an error.
    ''' </summary>
    Public Shared Function GetLinkedTransactionCashDeposits(entityId As Int64, cashDepositDate As Date, registerNumber As Int32) As TransactionCashDepositList
        Dim list As TransactionCashDepositList = Nothing
        Try
            Using reader As IDataReader = qryRENVATECTransactionCashDeposit_GetLinkedRegisterDeposits_Reader(entityId, cashDepositDate, registerNumber)
                list = New TransactionCashDepositList(reader)
            End Using
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return list
    End Function

    ''' <summary>
    ''' Returns only the first deposit the query yields for the entity and date, whatever its type.
    ''' CreateStoreCloseDeposit therefore re-checks the Type before reusing it.
    ''' </summary>
    Public Shared Function GetByEntityCashDepositDate(entityId As Int64, cashDepositDate As Date) As TransactionCashDeposit
        Dim deposit As TransactionCashDeposit = Nothing
        Try
            Using reader As IDataReader = qryRENVATECTransactionCashDeposit_GetByEntityCashDepositDate_Reader(entityId, cashDepositDate)
                If reader.Read() Then
                    deposit = New TransactionCashDeposit(reader)
                End If
            End Using
        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return deposit
    End Function

    ''' <summary>
    ''' Returns the first deposit matching entity, deposit date, type text, operator ID and name,
    ''' and transactionDate, inside the caller's transaction when one is given. It returns Nothing
    ''' when none matches or the policy absorbed an error.
    ''' </summary>
    Public Shared Function LookupByOperatorDateTime(entityId As Long, cashDepositDate As Date, type As String,
                                                    operatorId As Long, operatorName As String,
                                                    transactionDate As Date, Optional transaction As SqlTransaction = Nothing) As TransactionCashDeposit
        Dim td As TransactionCashDeposit = Nothing

        Try

            Using reader As IDataReader = qryRENVATECTransactionCashDeposit_LookupByOperatorDateTime_Reader(entityId, cashDepositDate, type, operatorId, operatorName, transactionDate, transaction)
                If reader.Read Then
                    td = New TransactionCashDeposit(reader)
                End If
            End Using


        Catch ex As System.Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return td
    End Function
End Class
