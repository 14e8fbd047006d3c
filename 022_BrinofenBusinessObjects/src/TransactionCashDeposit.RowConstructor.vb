' Builds a TransactionCashDeposit entity from one data record by copying each named column into
' its own private field through DataHelper.TryGetValueFromRow, passing a default for every column.
' The DataRow constructor does all of the mapping itself, while the IDataReader constructor passes
' the reader and True on to a two-argument overload. Each assignment reads its own column and
' writes its own field, so the order of the lines carries no dependency and a new column can be
' added anywhere in the list. The defaults differ by group (MinValue, -1, zero, Nothing,
' DATETIME_NULL, False), so code that later tests a field for "no value" must compare with the
' same default used here.
Imports System.Data
Imports Brinofen.Common.Data
Imports RENVATEC.Utilities
Imports Brinofen.Common.Domain
Imports Brinofen.Configuration

Partial Public Class TransactionCashDeposit
    Inherits EntityBase

#Region "Public Properties"

#Region "Null Set up"

#End Region

#Region "Populate with data from DB"
    ''' <summary>
    ''' Constructor to create structure from a data row.
    ''' Each column is mapped to a variable
    ''' </summary>
    Public Sub New(ByVal row As DataRow)

        ' ==> Get the Mapping data from the columns in the DataRow
        Me._transactionCashDepositID = DataHelper.TryGetValueFromRow(row, "TransactionCashDepositID", System.Int64.MinValue)
        ' The entity identifiers share the Int64.MinValue default with the primary key above, so a
        ' test for an absent link must compare with Int64.MinValue, not with zero or -1.
        Me._entityID = DataHelper.TryGetValueFromRow(row, "EntityID", System.Int64.MinValue)
        Me._entityTypeID = DataHelper.TryGetValueFromRow(row, "EntityTypeID", System.Int64.MinValue)
        Me._ownerEntityID = DataHelper.TryGetValueFromRow(row, "OwnerEntityID", System.Int64.MinValue)
        ' Text columns default to Nothing rather than an empty string, so callers reading
        ' FiscalYear or any other string field must allow for a null reference.
        Me._fiscalYear = DataHelper.TryGetValueFromRow(row, "FiscalYear", CStr(Nothing))
        ' Every date column in this constructor falls back to MxConstants.DATETIME_NULL, so date
        ' checks should compare with that constant rather than with Nothing.
        Me._startDate = DataHelper.TryGetValueFromRow(row, "StartDate", MxConstants.DATETIME_NULL)
        Me._endDate = DataHelper.TryGetValueFromRow(row, "EndDate", MxConstants.DATETIME_NULL)
        ' PeriodNo is one of only two columns read with an Int32.MinValue default, and FloatNumber
        ' further down is the other.
        Me._periodNo = DataHelper.TryGetValueFromRow(row, "PeriodNo", System.Int32.MinValue)
        Me._cashDepositDate = DataHelper.TryGetValueFromRow(row, "CashDepositDate", MxConstants.DATETIME_NULL)
        Me._operatorName = DataHelper.TryGetValueFromRow(row, "OperatorName", CStr(Nothing))
        Me._authorisedBy = DataHelper.TryGetValueFromRow(row, "AuthorisedBy", CStr(Nothing))
        ' RegisterNumber defaults to 0, so an absent value and a stored register number of zero
        ' both arrive here as 0 and cannot be told apart.
        Me._registerNumber = DataHelper.TryGetValueFromRow(row, "RegisterNumber", CInt(0))
        ' The money totals in this group default to a Double zero. The denomination counts below
        ' use Double.MinValue instead, so the two groups must not be treated alike.
        Me._registerSales = DataHelper.TryGetValueFromRow(row, "RegisterSales", CDbl(0))
        Me._cashDeposit = DataHelper.TryGetValueFromRow(row, "CashDeposit", CDbl(0))
        Me._cheque = DataHelper.TryGetValueFromRow(row, "Cheque", CDbl(0))
        Me._eFTPOS = DataHelper.TryGetValueFromRow(row, "EFTPOS", CDbl(0))
        Me._overing = DataHelper.TryGetValueFromRow(row, "Overing", CDbl(0))
        Me._pettyCash = DataHelper.TryGetValueFromRow(row, "PettyCash", CDbl(0))
        Me._cashOver = DataHelper.TryGetValueFromRow(row, "CashOver", CDbl(0))
        Me._vouchers = DataHelper.TryGetValueFromRow(row, "Vouchers", CDbl(0))
        Me._promo = DataHelper.TryGetValueFromRow(row, "Promo", CDbl(0))
        Me._type = DataHelper.TryGetValueFromRow(row, "Type", CStr(Nothing))
        Me._comments = DataHelper.TryGetValueFromRow(row, "Comments", CStr(Nothing))
        ' Denomination columns use Double.MinValue as their default, not zero, so any cash-count
        ' total must skip a field that still holds it. For example, 50 * Double.MinValue overflows
        ' to negative infinity and would swamp the whole sum.
        Me._dollar200 = DataHelper.TryGetValueFromRow(row, "Dollar200", System.Double.MinValue)
        Me._dollar100 = DataHelper.TryGetValueFromRow(row, "Dollar100", System.Double.MinValue)
        Me._dollar50 = DataHelper.TryGetValueFromRow(row, "Dollar50", System.Double.MinValue)
        Me._dollar20 = DataHelper.TryGetValueFromRow(row, "Dollar20", System.Double.MinValue)
        Me._dollar10 = DataHelper.TryGetValueFromRow(row, "Dollar10", System.Double.MinValue)
        Me._dollar5 = DataHelper.TryGetValueFromRow(row, "Dollar5", System.Double.MinValue)
        Me._dollar2 = DataHelper.TryGetValueFromRow(row, "Dollar2", System.Double.MinValue)
        Me._dollar1 = DataHelper.TryGetValueFromRow(row, "Dollar1", System.Double.MinValue)
        Me._cent50 = DataHelper.TryGetValueFromRow(row, "Cent50", System.Double.MinValue)
        Me._cent25 = DataHelper.TryGetValueFromRow(row, "Cent25", System.Double.MinValue)
        Me._cent20 = DataHelper.TryGetValueFromRow(row, "Cent20", System.Double.MinValue)
        Me._cent10 = DataHelper.TryGetValueFromRow(row, "Cent10", System.Double.MinValue)
        Me._cent5 = DataHelper.TryGetValueFromRow(row, "Cent5", System.Double.MinValue)
        Me._cent2 = DataHelper.TryGetValueFromRow(row, "Cent2", System.Double.MinValue)
        Me._cent1 = DataHelper.TryGetValueFromRow(row, "Cent1", System.Double.MinValue)
        Me._actualDateTime = DataHelper.TryGetValueFromRow(row, "ActualDateTime", MxConstants.DATETIME_NULL)
        ' Status flags are read as Integer with a 0 default, so an absent flag reads the same as a
        ' flag stored as 0.
        Me._statusLocked = DataHelper.TryGetValueFromRow(row, "StatusLocked", CInt(0))
        Me._statusAuthorised = DataHelper.TryGetValueFromRow(row, "StatusAuthorised", CInt(0))
        Me._cashFloat = DataHelper.TryGetValueFromRow(row, "CashFloat", CDbl(0))
        Me._cashSales = DataHelper.TryGetValueFromRow(row, "CashSales", CDbl(0))
        ' The Qty_ columns (Refunds, EFTRefunds, MiscReductions, DeletionsBefore, DeletionsAfter,
        ' TransactionCount) each have an Amt_ column of the same suffix below. The counts default
        ' to Integer 0 and the amounts to Double 0.
        Me._qty_Refunds = DataHelper.TryGetValueFromRow(row, "Qty_Refunds", CInt(0))
        Me._qty_EFTRefunds = DataHelper.TryGetValueFromRow(row, "Qty_EFTRefunds", CInt(0))
        Me._qty_MiscReductions = DataHelper.TryGetValueFromRow(row, "Qty_MiscReductions", CInt(0))
        Me._qty_DeletionsBefore = DataHelper.TryGetValueFromRow(row, "Qty_DeletionsBefore", CInt(0))
        Me._qty_DeletionsAfter = DataHelper.TryGetValueFromRow(row, "Qty_DeletionsAfter", CInt(0))
        Me._qty_TransactionCount = DataHelper.TryGetValueFromRow(row, "Qty_TransactionCount", CInt(0))
        Me._amt_Refunds = DataHelper.TryGetValueFromRow(row, "Amt_Refunds", CDbl(0))
        Me._amt_EFTRefunds = DataHelper.TryGetValueFromRow(row, "Amt_EFTRefunds", CDbl(0))
        Me._amt_MiscReductions = DataHelper.TryGetValueFromRow(row, "Amt_MiscReductions", CDbl(0))
        Me._amt_DeletionsBefore = DataHelper.TryGetValueFromRow(row, "Amt_DeletionsBefore", CDbl(0))
        Me._amt_DeletionsAfter = DataHelper.TryGetValueFromRow(row, "Amt_DeletionsAfter", CDbl(0))
        Me._amt_TransactionCount = DataHelper.TryGetValueFromRow(row, "Amt_TransactionCount", CDbl(0))
        Me._cashierName = DataHelper.TryGetValueFromRow(row, "CashierName", CStr(Nothing))
        ' The F-prefixed denomination columns mirror the plain ones from Dollar200 down to Cent1
        ' and share the Double.MinValue default, so the same skip rule applies when they are
        ' totalled.
        Me._fDollar200 = DataHelper.TryGetValueFromRow(row, "FDollar200", System.Double.MinValue)
        Me._fDollar100 = DataHelper.TryGetValueFromRow(row, "FDollar100", System.Double.MinValue)
        Me._fDollar50 = DataHelper.TryGetValueFromRow(row, "FDollar50", System.Double.MinValue)
        Me._fDollar20 = DataHelper.TryGetValueFromRow(row, "FDollar20", System.Double.MinValue)
        Me._fDollar10 = DataHelper.TryGetValueFromRow(row, "FDollar10", System.Double.MinValue)
        Me._fDollar5 = DataHelper.TryGetValueFromRow(row, "FDollar5", System.Double.MinValue)
        Me._fDollar2 = DataHelper.TryGetValueFromRow(row, "FDollar2", System.Double.MinValue)
        Me._fDollar1 = DataHelper.TryGetValueFromRow(row, "FDollar1", System.Double.MinValue)
        Me._fCent50 = DataHelper.TryGetValueFromRow(row, "FCent50", System.Double.MinValue)
        Me._fCent25 = DataHelper.TryGetValueFromRow(row, "FCent25", System.Double.MinValue)
        Me._fCent20 = DataHelper.TryGetValueFromRow(row, "FCent20", System.Double.MinValue)
        Me._fCent10 = DataHelper.TryGetValueFromRow(row, "FCent10", System.Double.MinValue)
        Me._fCent5 = DataHelper.TryGetValueFromRow(row, "FCent5", System.Double.MinValue)
        Me._fCent2 = DataHelper.TryGetValueFromRow(row, "FCent2", System.Double.MinValue)
        Me._fCent1 = DataHelper.TryGetValueFromRow(row, "FCent1", System.Double.MinValue)
        Me._comments2 = DataHelper.TryGetValueFromRow(row, "Comments2", CStr(Nothing))
        ' OperatorID and ManagerID use Int64.MinValue, matching the ID defaults at the top of the
        ' constructor.
        Me._operatorID = DataHelper.TryGetValueFromRow(row, "OperatorID", System.Int64.MinValue)
        Me._managerID = DataHelper.TryGetValueFromRow(row, "ManagerID", System.Int64.MinValue)
        ' CreditCard and TotalOver go back to the Double zero default of the earlier money totals.
        Me._creditCard = DataHelper.TryGetValueFromRow(row, "CreditCard", CDbl(0))
        Me._totalOver = DataHelper.TryGetValueFromRow(row, "TotalOver", CDbl(0))
        Me._qty_Promo = DataHelper.TryGetValueFromRow(row, "Qty_Promo", CInt(0))
        Me._qty_Vouchers = DataHelper.TryGetValueFromRow(row, "Qty_Vouchers", CInt(0))
        Me._qty_OverRing = DataHelper.TryGetValueFromRow(row, "Qty_OverRing", CInt(0))
        Me._banked = DataHelper.TryGetValueFromRow(row, "Banked", CDbl(0))
        Me._qty_Skims = DataHelper.TryGetValueFromRow(row, "Qty_Skims", CInt(0))
        Me._amt_Skims = DataHelper.TryGetValueFromRow(row, "Amt_Skims", CDbl(0))
        Me._gSTAmount = DataHelper.TryGetValueFromRow(row, "GSTAmount", CDbl(0))
        Me._netSales = DataHelper.TryGetValueFromRow(row, "NetSales", CDbl(0))
        Me._cashInDrawer = DataHelper.TryGetValueFromRow(row, "CashInDrawer", CDbl(0))
        Me._weather = DataHelper.TryGetValueFromRow(row, "Weather", CStr(Nothing))
        Me._specialEvent = DataHelper.TryGetValueFromRow(row, "SpecialEvent", CStr(Nothing))
        ' Card amounts default to zero, while the batch columns below default to Nothing, so a
        ' record can carry a non-zero card total with no batch text.
        Me._cardVisa = DataHelper.TryGetValueFromRow(row, "CardVisa", CDbl(0))
        Me._cardMaster = DataHelper.TryGetValueFromRow(row, "CardMaster", CDbl(0))
        Me._cardAMEX = DataHelper.TryGetValueFromRow(row, "CardAMEX", CDbl(0))
        Me._cardDiners = DataHelper.TryGetValueFromRow(row, "CardDiners", CDbl(0))
        Me._cardOther = DataHelper.TryGetValueFromRow(row, "CardOther", CDbl(0))
        Me._cardDebit = DataHelper.TryGetValueFromRow(row, "CardDebit", CDbl(0))
        Me._batchVisa = DataHelper.TryGetValueFromRow(row, "BatchVisa", CStr(Nothing))
        Me._batchMaster = DataHelper.TryGetValueFromRow(row, "BatchMaster", CStr(Nothing))
        Me._batchAMEX = DataHelper.TryGetValueFromRow(row, "BatchAMEX", CStr(Nothing))
        Me._batchDiners = DataHelper.TryGetValueFromRow(row, "BatchDiners", CStr(Nothing))
        Me._batchOther = DataHelper.TryGetValueFromRow(row, "BatchOther", CStr(Nothing))
        Me._batchDebit = DataHelper.TryGetValueFromRow(row, "BatchDebit", CStr(Nothing))
        ' Adjustment and AdjustedCash are read with a Double zero default, and the two notes
        ' columns between them default to Nothing.
        Me._adjustment = DataHelper.TryGetValueFromRow(row, "Adjustment", CDbl(0))
        Me._notesPettycash = DataHelper.TryGetValueFromRow(row, "NotesPettycash", CStr(Nothing))
        Me._notesAdjustment = DataHelper.TryGetValueFromRow(row, "NotesAdjustment", CStr(Nothing))
        Me._adjustedCash = DataHelper.TryGetValueFromRow(row, "AdjustedCash", CDbl(0))
        Me._cashFloat2 = DataHelper.TryGetValueFromRow(row, "CashFloat2", CDbl(0))
        Me._otherUnPaid = DataHelper.TryGetValueFromRow(row, "OtherUnPaid", CDbl(0))
        Me._tillFloat = DataHelper.TryGetValueFromRow(row, "TillFloat", CDbl(0))
        Me._changeFloat = DataHelper.TryGetValueFromRow(row, "ChangeFloat", CDbl(0))
        Me._explainVariance = DataHelper.TryGetValueFromRow(row, "ExplainVariance", CStr(Nothing))
        Me._openDate = DataHelper.TryGetValueFromRow(row, "OpenDate", MxConstants.DATETIME_NULL)
        Me._closeDate = DataHelper.TryGetValueFromRow(row, "CloseDate", MxConstants.DATETIME_NULL)
        ' From here several lines name the parameter Row rather than row. Visual Basic identifiers
        ' are not case-sensitive, so both spellings are the same DataRow argument.
        ' RegisterCountRefID, FloatCountRefID, StartingFloatCountRefID and POSShiftID default to
        ' -1, not Int64.MinValue, so an absent reference must be tested as -1.
        Me._registerCountRefID = DataHelper.TryGetValueFromRow(Row, "RegisterCountRefID", CLng(-1))
        Me._floatCountRefID = DataHelper.TryGetValueFromRow(Row, "FloatCountRefID", CLng(-1))
        ' The user ID columns return to the Int64.MinValue default. CLng only fixes the literal's
        ' type and leaves its value unchanged.
        Me._teamMemberUserID = DataHelper.TryGetValueFromRow(Row, "TeamMemberUserID", CLng(Int64.MinValue))
        Me._managerUserID = DataHelper.TryGetValueFromRow(Row, "ManagerUserID", CLng(Int64.MinValue))
        ' The verification status flags keep the same Integer 0 default as StatusLocked and
        ' StatusAuthorised.
        Me._statusVerificationLocked = DataHelper.TryGetValueFromRow(Row, "StatusVerificationLocked", CInt(0))
        Me._statusVerificationAuthorised = DataHelper.TryGetValueFromRow(Row, "StatusVerificationAuthorised", CInt(0))
        ' EFTPOSOriginal is the only amount column outside the denominations to default to
        ' Double.MinValue. Unlike EFTPOS, which defaults to zero, it must be checked for that
        ' value before it is used in arithmetic.
        Me._eFTPOSOriginal = DataHelper.TryGetValueFromRow(Row, "EFTPOSOriginal", CDbl(Double.MinValue))
        Me._clerkName = DataHelper.TryGetValueFromRow(Row, "ClerkName", CStr(Nothing))
        ' The larger denominations added here, plain and F-prefixed, keep the Double.MinValue
        ' default of the earlier denomination block.
        Me._dollar500 = DataHelper.TryGetValueFromRow(Row, "Dollar500", CDbl(Double.MinValue))
        Me._dollar1000 = DataHelper.TryGetValueFromRow(Row, "Dollar1000", CDbl(Double.MinValue))
        Me._fDollar500 = DataHelper.TryGetValueFromRow(Row, "FDollar500", CDbl(Double.MinValue))
        Me._fDollar1000 = DataHelper.TryGetValueFromRow(Row, "FDollar1000", CDbl(Double.MinValue))
        Me._startingFloatCountRefID = DataHelper.TryGetValueFromRow(Row, "StartingFloatCountRefID", CLng(-1))
        ' DollarHalf and DollarQuarter, with their F-prefixed pairs, follow the same rule and must
        ' be skipped while they hold Double.MinValue.
        Me._dollarHalf = DataHelper.TryGetValueFromRow(Row, "DollarHalf", CDbl(Double.MinValue))
        Me._fDollarHalf = DataHelper.TryGetValueFromRow(Row, "FDollarHalf", CDbl(Double.MinValue))
        Me._dollarQuarter = DataHelper.TryGetValueFromRow(Row, "DollarQuarter", CDbl(Double.MinValue))
        Me._fDollarQuarter = DataHelper.TryGetValueFromRow(Row, "FDollarQuarter", CDbl(Double.MinValue))
        ' The denominations from 2000 up to 500000 come in plain and F-prefixed pairs, all
        ' defaulting to Double.MinValue.
        Me._dollar2000 = DataHelper.TryGetValueFromRow(Row, "Dollar2000", CDbl(Double.MinValue))
        Me._fDollar2000 = DataHelper.TryGetValueFromRow(Row, "FDollar2000", CDbl(Double.MinValue))
        Me._dollar5000 = DataHelper.TryGetValueFromRow(Row, "Dollar5000", CDbl(Double.MinValue))
        Me._fDollar5000 = DataHelper.TryGetValueFromRow(Row, "FDollar5000", CDbl(Double.MinValue))
        Me._dollar10000 = DataHelper.TryGetValueFromRow(Row, "Dollar10000", CDbl(Double.MinValue))
        Me._fDollar10000 = DataHelper.TryGetValueFromRow(Row, "FDollar10000", CDbl(Double.MinValue))
        Me._dollar20000 = DataHelper.TryGetValueFromRow(Row, "Dollar20000", CDbl(Double.MinValue))
        Me._fDollar20000 = DataHelper.TryGetValueFromRow(Row, "FDollar20000", CDbl(Double.MinValue))
        Me._dollar50000 = DataHelper.TryGetValueFromRow(Row, "Dollar50000", CDbl(Double.MinValue))
        Me._fDollar50000 = DataHelper.TryGetValueFromRow(Row, "FDollar50000", CDbl(Double.MinValue))
        Me._dollar100000 = DataHelper.TryGetValueFromRow(Row, "Dollar100000", CDbl(Double.MinValue))
        Me._fDollar100000 = DataHelper.TryGetValueFromRow(Row, "FDollar100000", CDbl(Double.MinValue))
        Me._dollar200000 = DataHelper.TryGetValueFromRow(Row, "Dollar200000", CDbl(Double.MinValue))
        Me._fDollar200000 = DataHelper.TryGetValueFromRow(Row, "FDollar200000", CDbl(Double.MinValue))
        Me._dollar500000 = DataHelper.TryGetValueFromRow(Row, "Dollar500000", CDbl(Double.MinValue))
        Me._fDollar500000 = DataHelper.TryGetValueFromRow(Row, "FDollar500000", CDbl(Double.MinValue))
        ' POSShiftID uses -1 like the count reference IDs, while ShiftNumber near the end defaults
        ' to 0.
        Me._pOSShiftID = DataHelper.TryGetValueFromRow(Row, "POSShiftID", CLng(-1))
        Me._accounts = DataHelper.TryGetValueFromRow(Row, "Accounts", CDbl(0))
        ' From CashOut onward most money columns are read with a Decimal.Zero default instead of
        ' CDbl(0), so these defaults are Decimal rather than Double as in the earlier amount
        ' columns.
        Me._cashOut = DataHelper.TryGetValueFromRow(row, "CashOut", Decimal.Zero)
        Me._giftCertificateSold = DataHelper.TryGetValueFromRow(row, "GiftCertificateSold", Decimal.Zero)
        Me._giftCertificateRedeemed = DataHelper.TryGetValueFromRow(row, "GiftCertificateRedeemed", Decimal.Zero)
        ' Each Polled column has a counterpart read separately: GiftCertificateSold,
        ' GiftCertificateRedeemed, Vouchers, Cheques, VoucherCheques and CashOut. The constructor
        ' copies both of each pair and never compares them.
        Me._giftCertificateSoldPolled = DataHelper.TryGetValueFromRow(row, "GiftCertificateSoldPolled", Decimal.Zero)
        Me._giftCertificateRedeemedPolled = DataHelper.TryGetValueFromRow(row, "GiftCertificateRedeemedPolled", Decimal.Zero)
        Me._bankingEnvelope = DataHelper.TryGetValueFromRow(Row, "BankingEnvelope", CStr(Nothing))
        Me._voucherCheques = DataHelper.TryGetValueFromRow(row, "VoucherCheques", Decimal.Zero)
        Me._vouchersPolled = DataHelper.TryGetValueFromRow(row, "VouchersPolled", Decimal.Zero)
        Me._chequesPolled = DataHelper.TryGetValueFromRow(row, "ChequesPolled", Decimal.Zero)
        Me._voucherChequesPolled = DataHelper.TryGetValueFromRow(row, "VoucherChequesPolled", Decimal.Zero)
        Me._closingFloat = DataHelper.TryGetValueFromRow(Row, "ClosingFloat", Decimal.Zero)
        ' FloatNumber defaults to Int32.MinValue, while ClosingFloat just above defaults to zero.
        ' An absent float number can therefore be told apart from a stored value, but an absent
        ' closing float cannot.
        Me._floatNumber = DataHelper.TryGetValueFromRow(Row, "FloatNumber", Int32.MinValue)
        Me._cashOutPolled = DataHelper.TryGetValueFromRow(Row, "CashOutPolled", Decimal.Zero)
        ' WitnessUserID shares the Int64.MinValue default used for TeamMemberUserID and
        ' ManagerUserID.
        Me._witnessUserID = DataHelper.TryGetValueFromRow(Row, "WitnessUserID", CLng(Int64.MinValue))
        Me._deposit = DataHelper.TryGetValueFromRow(Row, "Deposit", Decimal.Zero)
        Me._previousDeposit = DataHelper.TryGetValueFromRow(Row, "PreviousDeposit", Decimal.Zero)
        Me._loyaltyCard = DataHelper.TryGetValueFromRow(Row, "LoyaltyCard", Decimal.Zero)
        Me._nonSales = DataHelper.TryGetValueFromRow(Row, "NonSales", Decimal.Zero)
        Me._paidIn = DataHelper.TryGetValueFromRow(Row, "PaidIn", Decimal.Zero)
        Me._linkedTotalBanking = DataHelper.TryGetValueFromRow(Row, "LinkedTotalBanking", Decimal.Zero)
        ' The two override flags are read as Boolean with a False default, so an absent column
        ' behaves as no override.
        Me._managerAuthorisationOverride = DataHelper.TryGetValueFromRow(Row, "ManagerAuthorisationOverride", CBool(False))
        Me._managerVerificationAuthorisationOverride = DataHelper.TryGetValueFromRow(Row, "ManagerVerificationAuthorisationOverride", CBool(False))
        ' VouchersSales and VouchersOver use a Decimal default, though the older Vouchers column
        ' is read with a Double default.
        Me._vouchersSales = DataHelper.TryGetValueFromRow(row, "VouchersSales", Decimal.Zero)
        Me._vouchersOver = DataHelper.TryGetValueFromRow(row, "VouchersOver", Decimal.Zero)
        Me._teamMemberName = DataHelper.TryGetValueFromRow(row, "TeamMemberName", CStr(Nothing))
        Me._managerName = DataHelper.TryGetValueFromRow(row, "ManagerName", CStr(Nothing))
        Me._checkDeposit = DataHelper.TryGetValueFromRow(row, "CheckDeposit", Decimal.Zero)
        ' CouponCount is read with a Decimal default even though it is a count, unlike the Qty_
        ' counts, which use Integer.
        Me._couponCount = DataHelper.TryGetValueFromRow(row, "CouponCount", Decimal.Zero)
        Me._totalCoupon = DataHelper.TryGetValueFromRow(row, "TotalCoupon", Decimal.Zero)
        Me._couponOverShort = DataHelper.TryGetValueFromRow(row, "CouponOverShort", Decimal.Zero)
        ' ShiftNumber defaults to 0 rather than to a MinValue or -1 sentinel, so zero here covers
        ' both an absent value and a stored zero.
        Me._shiftNumber = DataHelper.TryGetValueFromRow(row, "ShiftNumber", CLng(0L))
        ' CashierID is read with an Integer default of 0, while OperatorID, ManagerID and the user
        ' IDs are read as Long with a MinValue default.
        Me._cashierID = DataHelper.TryGetValueFromRow(row, "CashierID", CInt(0))
    End Sub

    ''' <summary>
    ''' Reader-based construction does no mapping itself. It forwards to the two-argument overload
    ''' with True as the second argument.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        ' Visual Basic requires a Me.New call to be the first statement of a constructor, so
        ' nothing can be done with the reader before this call.
        Me.New(reader, True)
    End Sub
#End Region

#End Region

End Class
