' Builds a TransactionCashDeposit from one row of an IDataReader and declares the private fields
' that the row fills. The constructor copies each named column into its backing field through
' DataHelper.TryGetValueFromReader. Each call passes a fallback that largely follows the kind of
' value: Int64.MinValue or -1 for identifiers, 0 or Decimal.Zero for totals and counts,
' Double.MinValue for denomination counts, Nothing for text and MxConstants.DATETIME_NULL for
' dates. The fields below the constructor hold those values, and each field's type must agree with
' the generic argument used to read it. The reader is closed only on request, so a caller reading
' several rows keeps ownership of it.
Imports Brinofen.Common.Domain
Imports Brinofen.Common.Data
Imports RENVATEC.Utilities

Partial Public Class TransactionCashDeposit
    Inherits EntityBase

#Region "Constructors"

    ''' <summary>
    ''' The constructor never calls Read on the reader, so it consumes whatever row the reader is
    ''' positioned on. The caller must advance the reader before constructing, and must call again
    ''' for each further row. The steps run top to bottom with no branching apart from the final
    ''' close, so every field listed here is assigned once per call. The order of these lines does
    ''' not matter to the result.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
        ' Each call names its column with a string literal, so nothing checks at compile time that
        ' the column exists in the query. Renaming a column in the data source means editing the
        ' matching literal here. The third argument is the fallback of the field's own type. For
        ' this key and the other Int64 identifiers it is Int64.MinValue rather than 0, so code
        ' comparing against an ID should test for that value, not for zero.
        _transactionCashDepositID = DataHelper.TryGetValueFromReader(Of Int64)(reader, "TransactionCashDepositID", Int64.MinValue)
        _entityID = DataHelper.TryGetValueFromReader(Of Int64)(reader, "EntityID", Int64.MinValue)
        _entityTypeID = DataHelper.TryGetValueFromReader(Of Int64)(reader, "EntityTypeID", Int64.MinValue)
        _ownerEntityID = DataHelper.TryGetValueFromReader(Of Int64)(reader, "OwnerEntityID", Int64.MinValue)
        ' Text columns fall back to Nothing, not an empty string. Any code that reads these fields
        ' and calls string members on them needs a Nothing check first.
        _fiscalYear = DataHelper.TryGetValueFromReader(Of String)(reader, "FiscalYear", Nothing)
        ' Dates fall back to MxConstants.DATETIME_NULL instead of DateTime.MinValue or Nothing.
        ' Code testing whether a date was supplied must compare against that same constant.
        _startDate = DataHelper.TryGetValueFromReader(Of DateTime)(reader, "StartDate", MxConstants.DATETIME_NULL)
        _endDate = DataHelper.TryGetValueFromReader(Of DateTime)(reader, "EndDate", MxConstants.DATETIME_NULL)
        _periodNo = DataHelper.TryGetValueFromReader(Of Int32)(reader, "PeriodNo", Int32.MinValue)
        _cashDepositDate = DataHelper.TryGetValueFromReader(Of DateTime)(reader, "CashDepositDate", MxConstants.DATETIME_NULL)
        _operatorName = DataHelper.TryGetValueFromReader(Of String)(reader, "OperatorName", Nothing)
        _authorisedBy = DataHelper.TryGetValueFromReader(Of String)(reader, "AuthorisedBy", Nothing)
        ' From here, money totals such as RegisterSales and CashDeposit fall back to 0.0, and
        ' counters such as RegisterNumber fall back to 0. A missing total therefore looks the same
        ' as a real zero, unlike the denomination fields that follow.
        _registerNumber = DataHelper.TryGetValueFromReader(Of Int32)(reader, "RegisterNumber", 0)
        _registerSales = DataHelper.TryGetValueFromReader(Of Double)(reader, "RegisterSales", 0.0)
        _cashDeposit = DataHelper.TryGetValueFromReader(Of Double)(reader, "CashDeposit", 0.0)
        _cheque = DataHelper.TryGetValueFromReader(Of Double)(reader, "Cheque", 0.0)
        _eFTPOS = DataHelper.TryGetValueFromReader(Of Double)(reader, "EFTPOS", 0.0)
        _overing = DataHelper.TryGetValueFromReader(Of Double)(reader, "Overing", 0.0)
        _pettyCash = DataHelper.TryGetValueFromReader(Of Double)(reader, "PettyCash", 0.0)
        _cashOver = DataHelper.TryGetValueFromReader(Of Double)(reader, "CashOver", 0.0)
        _vouchers = DataHelper.TryGetValueFromReader(Of Double)(reader, "Vouchers", 0.0)
        _promo = DataHelper.TryGetValueFromReader(Of Double)(reader, "Promo", 0.0)
        _type = DataHelper.TryGetValueFromReader(Of String)(reader, "Type", Nothing)
        _comments = DataHelper.TryGetValueFromReader(Of String)(reader, "Comments", Nothing)
        ' Denomination fields fall back to Double.MinValue rather than 0.0, so a stored zero stays
        ' distinguishable from the fallback. This also holds for the cent and F-prefixed fields
        ' further down. Summing them without first excluding Double.MinValue would yield a huge
        ' negative result. For example, 3 plus Double.MinValue is still about -1.8E308, so any
        ' total over denominations must skip fallback values.
        _dollar200 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Dollar200", Double.MinValue)
        _dollar100 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Dollar100", Double.MinValue)
        _dollar50 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Dollar50", Double.MinValue)
        _dollar20 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Dollar20", Double.MinValue)
        _dollar10 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Dollar10", Double.MinValue)
        _dollar5 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Dollar5", Double.MinValue)
        _dollar2 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Dollar2", Double.MinValue)
        _dollar1 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Dollar1", Double.MinValue)
        _cent50 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Cent50", Double.MinValue)
        _cent25 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Cent25", Double.MinValue)
        _cent20 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Cent20", Double.MinValue)
        _cent10 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Cent10", Double.MinValue)
        _cent5 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Cent5", Double.MinValue)
        _cent2 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Cent2", Double.MinValue)
        _cent1 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Cent1", Double.MinValue)
        ' ActualDateTime uses the same date fallback as StartDate and EndDate, so all date fields
        ' share one "no value" marker.
        _actualDateTime = DataHelper.TryGetValueFromReader(Of DateTime)(reader, "ActualDateTime", MxConstants.DATETIME_NULL)
        ' The status flags are read as Int32 with a 0 fallback, not as Boolean. Only
        ' ManagerAuthorisationOverride and ManagerVerificationAuthorisationOverride further down
        ' are read as Boolean.
        _statusLocked = DataHelper.TryGetValueFromReader(Of Int32)(reader, "StatusLocked", 0)
        _statusAuthorised = DataHelper.TryGetValueFromReader(Of Int32)(reader, "StatusAuthorised", 0)
        _cashFloat = DataHelper.TryGetValueFromReader(Of Double)(reader, "CashFloat", 0.0)
        _cashSales = DataHelper.TryGetValueFromReader(Of Double)(reader, "CashSales", 0.0)
        _qty_Refunds = DataHelper.TryGetValueFromReader(Of Int32)(reader, "Qty_Refunds", 0)
        _qty_EFTRefunds = DataHelper.TryGetValueFromReader(Of Int32)(reader, "Qty_EFTRefunds", 0)
        _qty_MiscReductions = DataHelper.TryGetValueFromReader(Of Int32)(reader, "Qty_MiscReductions", 0)
        _qty_DeletionsBefore = DataHelper.TryGetValueFromReader(Of Int32)(reader, "Qty_DeletionsBefore", 0)
        _qty_DeletionsAfter = DataHelper.TryGetValueFromReader(Of Int32)(reader, "Qty_DeletionsAfter", 0)
        _qty_TransactionCount = DataHelper.TryGetValueFromReader(Of Int32)(reader, "Qty_TransactionCount", 0)
        _amt_Refunds = DataHelper.TryGetValueFromReader(Of Double)(reader, "Amt_Refunds", 0.0)
        _amt_EFTRefunds = DataHelper.TryGetValueFromReader(Of Double)(reader, "Amt_EFTRefunds", 0.0)
        _amt_MiscReductions = DataHelper.TryGetValueFromReader(Of Double)(reader, "Amt_MiscReductions", 0.0)
        _amt_DeletionsBefore = DataHelper.TryGetValueFromReader(Of Double)(reader, "Amt_DeletionsBefore", 0.0)
        _amt_DeletionsAfter = DataHelper.TryGetValueFromReader(Of Double)(reader, "Amt_DeletionsAfter", 0.0)
        _amt_TransactionCount = DataHelper.TryGetValueFromReader(Of Double)(reader, "Amt_TransactionCount", 0.0)
        _cashierName = DataHelper.TryGetValueFromReader(Of String)(reader, "CashierName", Nothing)
        ' The F-prefixed denominations mirror the plain ones column for column, with the same
        ' Double.MinValue fallback. Whenever a denomination is added to one set, a matching line
        ' and field are needed in the other.
        _fDollar200 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FDollar200", Double.MinValue)
        _fDollar100 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FDollar100", Double.MinValue)
        _fDollar50 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FDollar50", Double.MinValue)
        _fDollar20 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FDollar20", Double.MinValue)
        _fDollar10 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FDollar10", Double.MinValue)
        _fDollar5 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FDollar5", Double.MinValue)
        _fDollar2 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FDollar2", Double.MinValue)
        _fDollar1 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FDollar1", Double.MinValue)
        _fCent50 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FCent50", Double.MinValue)
        _fCent25 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FCent25", Double.MinValue)
        _fCent20 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FCent20", Double.MinValue)
        _fCent10 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FCent10", Double.MinValue)
        _fCent5 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FCent5", Double.MinValue)
        _fCent2 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FCent2", Double.MinValue)
        _fCent1 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FCent1", Double.MinValue)
        _comments2 = DataHelper.TryGetValueFromReader(Of String)(reader, "Comments2", Nothing)
        _operatorID = DataHelper.TryGetValueFromReader(Of Int64)(reader, "OperatorID", Int64.MinValue)
        _managerID = DataHelper.TryGetValueFromReader(Of Int64)(reader, "ManagerID", Int64.MinValue)
        _creditCard = DataHelper.TryGetValueFromReader(Of Double)(reader, "CreditCard", 0.0)
        _totalOver = DataHelper.TryGetValueFromReader(Of Double)(reader, "TotalOver", 0.0)
        _qty_Promo = DataHelper.TryGetValueFromReader(Of Int32)(reader, "Qty_Promo", 0)
        _qty_Vouchers = DataHelper.TryGetValueFromReader(Of Int32)(reader, "Qty_Vouchers", 0)
        _qty_OverRing = DataHelper.TryGetValueFromReader(Of Int32)(reader, "Qty_OverRing", 0)
        _banked = DataHelper.TryGetValueFromReader(Of Double)(reader, "Banked", 0.0)
        _qty_Skims = DataHelper.TryGetValueFromReader(Of Int32)(reader, "Qty_Skims", 0)
        _amt_Skims = DataHelper.TryGetValueFromReader(Of Double)(reader, "Amt_Skims", 0.0)
        _gSTAmount = DataHelper.TryGetValueFromReader(Of Double)(reader, "GSTAmount", 0.0)
        _netSales = DataHelper.TryGetValueFromReader(Of Double)(reader, "NetSales", 0.0)
        _cashInDrawer = DataHelper.TryGetValueFromReader(Of Double)(reader, "CashInDrawer", 0.0)
        _weather = DataHelper.TryGetValueFromReader(Of String)(reader, "Weather", Nothing)
        _specialEvent = DataHelper.TryGetValueFromReader(Of String)(reader, "SpecialEvent", Nothing)
        _cardVisa = DataHelper.TryGetValueFromReader(Of Double)(reader, "CardVisa", 0.0)
        _cardMaster = DataHelper.TryGetValueFromReader(Of Double)(reader, "CardMaster", 0.0)
        _cardAMEX = DataHelper.TryGetValueFromReader(Of Double)(reader, "CardAMEX", 0.0)
        _cardDiners = DataHelper.TryGetValueFromReader(Of Double)(reader, "CardDiners", 0.0)
        _cardOther = DataHelper.TryGetValueFromReader(Of Double)(reader, "CardOther", 0.0)
        _cardDebit = DataHelper.TryGetValueFromReader(Of Double)(reader, "CardDebit", 0.0)
        _batchVisa = DataHelper.TryGetValueFromReader(Of String)(reader, "BatchVisa", Nothing)
        _batchMaster = DataHelper.TryGetValueFromReader(Of String)(reader, "BatchMaster", Nothing)
        _batchAMEX = DataHelper.TryGetValueFromReader(Of String)(reader, "BatchAMEX", Nothing)
        _batchDiners = DataHelper.TryGetValueFromReader(Of String)(reader, "BatchDiners", Nothing)
        _batchOther = DataHelper.TryGetValueFromReader(Of String)(reader, "BatchOther", Nothing)
        _batchDebit = DataHelper.TryGetValueFromReader(Of String)(reader, "BatchDebit", Nothing)
        _adjustment = DataHelper.TryGetValueFromReader(Of Double)(reader, "Adjustment", 0.0)
        _notesPettycash = DataHelper.TryGetValueFromReader(Of String)(reader, "NotesPettycash", Nothing)
        _notesAdjustment = DataHelper.TryGetValueFromReader(Of String)(reader, "NotesAdjustment", Nothing)
        _adjustedCash = DataHelper.TryGetValueFromReader(Of Double)(reader, "AdjustedCash", 0.0)
        _cashFloat2 = DataHelper.TryGetValueFromReader(Of Double)(reader, "CashFloat2", 0.0)
        _otherUnPaid = DataHelper.TryGetValueFromReader(Of Double)(reader, "OtherUnPaid", 0.0)
        _tillFloat = DataHelper.TryGetValueFromReader(Of Double)(reader, "TillFloat", 0.0)
        _changeFloat = DataHelper.TryGetValueFromReader(Of Double)(reader, "ChangeFloat", 0.0)
        _explainVariance = DataHelper.TryGetValueFromReader(Of String)(reader, "ExplainVariance", Nothing)
        _openDate = DataHelper.TryGetValueFromReader(Of DateTime)(reader, "OpenDate", MxConstants.DATETIME_NULL)
        _closeDate = DataHelper.TryGetValueFromReader(Of DateTime)(reader, "CloseDate", MxConstants.DATETIME_NULL)
        ' Reference IDs such as RegisterCountRefID and FloatCountRefID fall back to -1L rather
        ' than Int64.MinValue. This matches their field initializers of -1, so both construction
        ' paths agree on -1 as the empty marker for these fields.
        _registerCountRefID = DataHelper.TryGetValueFromReader(Of Int64)(reader, "RegisterCountRefID", -1L)
        _floatCountRefID = DataHelper.TryGetValueFromReader(Of Int64)(reader, "FloatCountRefID", -1L)
        _teamMemberUserID = DataHelper.TryGetValueFromReader(Of Int64)(reader, "TeamMemberUserID", Int64.MinValue)
        _managerUserID = DataHelper.TryGetValueFromReader(Of Int64)(reader, "ManagerUserID", Int64.MinValue)
        _statusVerificationLocked = DataHelper.TryGetValueFromReader(Of Int32)(reader, "StatusVerificationLocked", 0)
        _statusVerificationAuthorised = DataHelper.TryGetValueFromReader(Of Int32)(reader, "StatusVerificationAuthorised", 0)
        ' EFTPOSOriginal falls back to Double.MinValue, while EFTPOS itself falls back to 0.0.
        ' Comparing the two without checking for the fallback would report a large difference
        ' whenever the original column is absent.
        _eFTPOSOriginal = DataHelper.TryGetValueFromReader(Of Double)(reader, "EFTPOSOriginal", Double.MinValue)
        _clerkName = DataHelper.TryGetValueFromReader(Of String)(reader, "ClerkName", Nothing)
        ' The larger notes extend the plain and F-prefixed sets in pairs. Each new value has both
        ' a DollarN and an FDollarN line, each with the Double.MinValue fallback.
        _dollar500 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Dollar500", Double.MinValue)
        _dollar1000 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Dollar1000", Double.MinValue)
        _fDollar500 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FDollar500", Double.MinValue)
        _fDollar1000 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FDollar1000", Double.MinValue)
        _startingFloatCountRefID = DataHelper.TryGetValueFromReader(Of Int64)(reader, "StartingFloatCountRefID", -1L)
        ' The half and quarter values sit between the other denomination lines but follow the same
        ' pair pattern and fallback.
        _dollarHalf = DataHelper.TryGetValueFromReader(Of Double)(reader, "DollarHalf", Double.MinValue)
        _fDollarHalf = DataHelper.TryGetValueFromReader(Of Double)(reader, "FDollarHalf", Double.MinValue)
        _dollarQuarter = DataHelper.TryGetValueFromReader(Of Double)(reader, "DollarQuarter", Double.MinValue)
        _fDollarQuarter = DataHelper.TryGetValueFromReader(Of Double)(reader, "FDollarQuarter", Double.MinValue)
        _dollar2000 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Dollar2000", Double.MinValue)
        _fDollar2000 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FDollar2000", Double.MinValue)
        _dollar5000 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Dollar5000", Double.MinValue)
        _fDollar5000 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FDollar5000", Double.MinValue)
        _dollar10000 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Dollar10000", Double.MinValue)
        _fDollar10000 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FDollar10000", Double.MinValue)
        _dollar20000 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Dollar20000", Double.MinValue)
        _fDollar20000 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FDollar20000", Double.MinValue)
        _dollar50000 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Dollar50000", Double.MinValue)
        _fDollar50000 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FDollar50000", Double.MinValue)
        _dollar100000 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Dollar100000", Double.MinValue)
        _fDollar100000 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FDollar100000", Double.MinValue)
        _dollar200000 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Dollar200000", Double.MinValue)
        _fDollar200000 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FDollar200000", Double.MinValue)
        _dollar500000 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Dollar500000", Double.MinValue)
        _fDollar500000 = DataHelper.TryGetValueFromReader(Of Double)(reader, "FDollar500000", Double.MinValue)
        ' POSShiftID uses the -1L marker shared by the reference IDs, not Int64.MinValue.
        _pOSShiftID = DataHelper.TryGetValueFromReader(Of Int64)(reader, "POSShiftID", -1L)
        _accounts = DataHelper.TryGetValueFromReader(Of Double)(reader, "Accounts", 0.0)
        ' From CashOut on, money columns are read as Decimal with a Decimal.Zero fallback, while
        ' earlier totals are Double. Arithmetic that mixes, say, CashOut with CashDeposit needs an
        ' explicit conversion between the two types.
        _cashOut = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "CashOut", Decimal.Zero)
        _giftCertificateSold = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "GiftCertificateSold", Decimal.Zero)
        _giftCertificateRedeemed = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "GiftCertificateRedeemed", Decimal.Zero)
        _giftCertificateSoldPolled = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "GiftCertificateSoldPolled", Decimal.Zero)
        _giftCertificateRedeemedPolled = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "GiftCertificateRedeemedPolled", Decimal.Zero)
        _bankingEnvelope = DataHelper.TryGetValueFromReader(Of String)(reader, "BankingEnvelope", Nothing)
        _voucherCheques = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "VoucherCheques", Decimal.Zero)
        _vouchersPolled = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "VouchersPolled", Decimal.Zero)
        _chequesPolled = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "ChequesPolled", Decimal.Zero)
        _voucherChequesPolled = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "VoucherChequesPolled", Decimal.Zero)
        _closingFloat = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "ClosingFloat", Decimal.Zero)
        ' FloatNumber falls back to Int32.MinValue, unlike the other Int32 counters, which fall
        ' back to 0. Its field has no initializer, so it defaults to 0 outside this constructor.
        _floatNumber = DataHelper.TryGetValueFromReader(Of Int32)(reader, "FloatNumber", Int32.MinValue)
        _cashOutPolled = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "CashOutPolled", Decimal.Zero)
        ' WitnessUserID falls back to Int64.MinValue here, while its field has no initializer and
        ' so defaults to 0 when this constructor is not used.
        _witnessUserID = DataHelper.TryGetValueFromReader(Of Int64)(reader, "WitnessUserID", Int64.MinValue)
        _deposit = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "Deposit", Decimal.Zero)
        _previousDeposit = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "PreviousDeposit", Decimal.Zero)
        _loyaltyCard = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "LoyaltyCard", Decimal.Zero)
        _nonSales = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "NonSales", Decimal.Zero)
        _paidIn = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "PaidIn", Decimal.Zero)
        _linkedTotalBanking = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "LinkedTotalBanking", Decimal.Zero)
        ' These two overrides are the only columns read as Boolean, and a row without a value
        ' leaves them False.
        _managerAuthorisationOverride = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ManagerAuthorisationOverride", False)
        _managerVerificationAuthorisationOverride = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ManagerVerificationAuthorisationOverride", False)
        _vouchersSales = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "VouchersSales", Decimal.Zero)
        _vouchersOver = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "VouchersOver", Decimal.Zero)
        _teamMemberName = DataHelper.TryGetValueFromReader(Of String)(reader, "TeamMemberName", Nothing)
        _managerName = DataHelper.TryGetValueFromReader(Of String)(reader, "ManagerName", Nothing)
        _checkDeposit = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "CheckDeposit", Decimal.Zero)
        _couponCount = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "CouponCount", Decimal.Zero)
        _totalCoupon = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "TotalCoupon", Decimal.Zero)
        _couponOverShort = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "CouponOverShort", Decimal.Zero)
        ' ShiftNumber is an Int64 with a 0L fallback, so unlike POSShiftID, an absent shift number
        ' reads as zero.
        _shiftNumber = DataHelper.TryGetValueFromReader(Of Int64)(reader, "ShiftNumber", 0L)
        ' CashierID is read as Int32 with a 0 fallback, whereas the other user and manager IDs are
        ' Int64 with Int64.MinValue. The generic argument must stay Int32 to match the field type.
        _cashierID = DataHelper.TryGetValueFromReader(Of Int32)(reader, "CashierID", 0)

        ' The reader is closed only when the caller asks, after every field has been read. When
        ' building objects in a loop over many rows, the caller should pass False so the reader
        ' stays open for the next Read. With True, the first object built would close the reader
        ' and end the loop.
        If closeAfterRead = True Then
            reader.Close()
        End If

    End Sub

#End Region

#Region "Methods"


    ''' <summary>
    ''' Initializers on these fields run before the constructor body, which then overwrites each of
    ''' them from the reader. The initializer only matters for an instance built some other way.
    ''' </summary>
    Private _registerNumber As Int32 = 0
    Private _registerSales As Double = 0
    Private _cashDeposit As Double = 0
    Private _cheque As Double = 0
    Private _eFTPOS As Double = 0
    Private _overing As Double = 0
    Private _pettyCash As Double = 0
    Private _cashOver As Double = 0
    Private _vouchers As Double = 0
    Private _promo As Double = 0
    Private _statusLocked As Int32 = 0
    Private _statusAuthorised As Int32 = 0
    Private _cashFloat As Double = 0
    Private _cashSales As Double = 0
    Private _qty_Refunds As Int32 = 0
    Private _qty_EFTRefunds As Int32 = 0
    Private _qty_MiscReductions As Int32 = 0
    Private _qty_DeletionsBefore As Int32 = 0
    Private _qty_DeletionsAfter As Int32 = 0
    Private _qty_TransactionCount As Int32 = 0
    Private _amt_Refunds As Double = 0
    Private _amt_EFTRefunds As Double = 0
    Private _amt_MiscReductions As Double = 0
    Private _amt_DeletionsBefore As Double = 0
    Private _amt_DeletionsAfter As Double = 0
    Private _amt_TransactionCount As Double = 0
    Private _creditCard As Double = 0
    Private _totalOver As Double = 0
    Private _qty_Promo As Int32 = 0
    Private _qty_Vouchers As Int32 = 0
    Private _qty_OverRing As Int32 = 0
    Private _banked As Double = 0
    Private _qty_Skims As Int32 = 0
    Private _amt_Skims As Double = 0
    Private _gSTAmount As Double = 0
    Private _netSales As Double = 0
    Private _cashInDrawer As Double = 0
    Private _cardVisa As Double = 0
    Private _cardMaster As Double = 0
    Private _cardAMEX As Double = 0
    Private _cardDiners As Double = 0
    Private _cardOther As Double = 0
    Private _cardDebit As Double = 0
    Private _adjustment As Double = 0
    Private _adjustedCash As Double = 0
    Private _cashFloat2 As Double = 0
    Private _otherUnPaid As Double = 0
    Private _tillFloat As Double = 0
    Private _changeFloat As Double = 0
    ''' <summary>
    ''' The -1 initializers match the -1L fallback used when reading these reference IDs. An empty
    ''' instance and a row lacking the column therefore look the same.
    ''' </summary>
    Private _registerCountRefID As Int64 = -1
    Private _floatCountRefID As Int64 = -1
    Private _statusVerificationLocked As Int32 = 0
    Private _statusVerificationAuthorised As Int32 = 0
    Private _startingFloatCountRefID As Int64 = -1

    ''' <summary>
    ''' Same -1 empty marker as the reference IDs above, kept in step with the -1L fallback when
    ''' reading POSShiftID.
    ''' </summary>
    Private _pOSShiftID As Int64 = -1
    Private _accounts As Double = 0
    ''' <summary>
    ''' These money fields are Decimal, while the earlier money fields are Double. The types must
    ''' match the Of Decimal used when reading, or the assignment in the constructor would need a
    ''' conversion.
    ''' </summary>
    Private _cashOut As Decimal = 0
    Private _giftCertificateSold As Decimal = 0
    Private _giftCertificateRedeemed As Decimal = 0
    Private _giftCertificateSoldPolled As Decimal = 0
    Private _giftCertificateRedeemedPolled As Decimal = 0
    Private _voucherCheques As Decimal = 0
    Private _vouchersPolled As Decimal = 0
    Private _chequesPolled As Decimal = 0
    Private _voucherChequesPolled As Decimal = 0
    Private _closingFloat As Decimal = 0
    ''' <summary>
    ''' No initializer is given, so the default is 0, while the reader constructor falls back to
    ''' Int32.MinValue for FloatNumber.
    ''' </summary>
    Private _floatNumber As Int32
    Private _cashOutPolled As Decimal = 0
    Private _witnessUserID As Int64
    Private _deposit As Decimal = 0
    Private _previousDeposit As Decimal = 0
    Private _loyaltyCard As Decimal = 0
    Private _nonSales As Decimal = 0
    Private _paidIn As Decimal = 0
    Private _linkedTotalBanking As Decimal = 0
    Private _vouchersSales As Decimal = 0
    Private _vouchersOver As Decimal = 0
    Private _checkDeposit As Decimal = 0
    Private _couponCount As Decimal = 0
    Private _totalCoupon As Decimal = 0
    Private _couponOverShort As Decimal = 0
    Private _shiftNumber As Int64 = 0
    Private _cashierID As Int32 = 0
    ''' <summary>
    ''' Long, Integer and Date are the VB names for Int64, Int32 and DateTime, so these declarations
    ''' match the generic arguments used in the constructor. Fields from here on have no
    ''' initializers and take the type default (0, Nothing or Date's zero value) until the
    ''' constructor assigns them.
    ''' </summary>
    Private _transactionCashDepositID As Long
    Private _entityID As Long
    Private _entityTypeID As Long
    Private _ownerEntityID As Long
    ''' <summary>
    ''' String fields default to Nothing, the same as the reader fallback, so they look empty in the
    ''' same way on either path.
    ''' </summary>
    Private _fiscalYear As String
    Private _startDate As Date
    Private _endDate As Date
    Private _periodNo As Integer
    Private _cashDepositDate As Date
    Private _operatorName As String
    Private _authorisedBy As String
    Private _type As String
    Private _comments As String
    ''' <summary>
    ''' The denomination fields are Double and default to 0 here, but hold Double.MinValue after the
    ''' reader constructor runs on a row lacking the column.
    ''' </summary>
    Private _dollar200 As Double
    Private _dollar100 As Double
    Private _dollar50 As Double
    Private _dollar20 As Double
    Private _dollar10 As Double
    Private _dollar5 As Double
    Private _dollar2 As Double
    Private _dollar1 As Double
    Private _cent50 As Double
    Private _cent25 As Double
    Private _cent20 As Double
    Private _cent10 As Double
    Private _cent5 As Double
    Private _cent2 As Double
    Private _cent1 As Double
    Private _actualDateTime As Date
    Private _cashierName As String
    ''' <summary>
    ''' The F-prefixed fields pair one to one with the plain denomination fields above. Adding one
    ''' without the other breaks the column-for-column symmetry the constructor keeps.
    ''' </summary>
    Private _fDollar200 As Double
    Private _fDollar100 As Double
    Private _fDollar50 As Double
    Private _fDollar20 As Double
    Private _fDollar10 As Double
    Private _fDollar5 As Double
    Private _fDollar2 As Double
    Private _fDollar1 As Double
    Private _fCent50 As Double
    Private _fCent25 As Double
    Private _fCent20 As Double
    Private _fCent10 As Double
    Private _fCent5 As Double
    Private _fCent2 As Double
    Private _fCent1 As Double
    Private _comments2 As String
    Private _operatorID As Long
    Private _managerID As Long
    Private _weather As String
    Private _specialEvent As String
    Private _batchVisa As String
    Private _batchMaster As String
    Private _batchAMEX As String
    Private _batchDiners As String
    Private _batchOther As String
    Private _batchDebit As String
    Private _notesPettycash As String
    Private _notesAdjustment As String
    Private _explainVariance As String
    Private _openDate As Date
    Private _closeDate As Date
    Private _teamMemberUserID As Long
    Private _managerUserID As Long
    Private _eFTPOSOriginal As Double
    Private _clerkName As String
    Private _dollar500 As Double
    Private _dollar1000 As Double
    Private _fDollar500 As Double
    Private _fDollar1000 As Double
    Private _dollarHalf As Double
    Private _fDollarHalf As Double
    Private _dollarQuarter As Double
    Private _fDollarQuarter As Double
    Private _dollar2000 As Double
    Private _fDollar2000 As Double
    Private _dollar5000 As Double
    Private _fDollar5000 As Double
    Private _dollar10000 As Double
    Private _fDollar10000 As Double
    Private _dollar20000 As Double
    Private _fDollar20000 As Double
    Private _dollar50000 As Double
    Private _fDollar50000 As Double
    Private _dollar100000 As Double
    Private _fDollar100000 As Double
    Private _dollar200000 As Double
    Private _fDollar200000 As Double
    Private _dollar500000 As Double
    Private _fDollar500000 As Double
    Private _bankingEnvelope As String
    Private _managerAuthorisationOverride As Boolean
    Private _managerVerificationAuthorisationOverride As Boolean
    Private _teamMemberName As String
    Private _managerName As String
    ''' <summary>
    ''' Being Shared, this single field belongs to the class as a whole rather than to any one row.
    ''' The reader constructor never assigns it.
    ''' </summary>
    Private Shared _empty As TransactionCashDeposit
#Region "Not Mapped with DB at this time"


#End Region

#End Region
End Class
