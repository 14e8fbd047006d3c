' Builds a TransactionCashDeposit from a non-generic dictionary whose keys are the record's
' column-style names, such as "CashDeposit" or "Dollar50". The single constructor runs the
' EntityBase constructor and then fills every private field with one TryGetValueFromDictionary
' call. Each call pairs a key with a second argument chosen per field. The assignments are
' independent: no line reads a field set by an earlier one, so their order among themselves
' carries no meaning. This constructor reads the dictionary once and keeps no reference to it
' afterwards.
Imports Brinofen.Common.Data
Imports RENVATEC.Utilities
Imports Brinofen.Common.Domain

Partial Public Class TransactionCashDeposit
    Inherits EntityBase
#Region "Constructors"

    ''' <summary>
    ''' Initializes a new instance of the TransactionCashDeposit class.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        ' The base constructor must be the first statement, so EntityBase is fully set up before
        ' any field of this class is assigned. Every later line only writes into this class's own
        ' fields and does not rely on any base state.
        MyBase.New()
        ' Each field name is its key with a leading underscore and the first letter lowered. For
        ' example, "EFTPOS" becomes _eFTPOS and "GSTAmount" becomes _gSTAmount. Keys are plain
        ' strings, so renaming a column or a key here stops that field being read, and the
        ' compiler gives no error. Identifier fields such as this one are paired with
        ' Long.MinValue. This value is far outside any ordinary positive ID, so it cannot be
        ' confused with one.
        _transactionCashDepositID = dictionary.TryGetValueFromDictionary("TransactionCashDepositID", Long.MinValue)
        _entityID = dictionary.TryGetValueFromDictionary("EntityID", Long.MinValue)
        _entityTypeID = dictionary.TryGetValueFromDictionary("EntityTypeID", Long.MinValue)
        _ownerEntityID = dictionary.TryGetValueFromDictionary("OwnerEntityID", Long.MinValue)
        ' Text fields are paired with String.Empty rather than Nothing. The literal passed is what
        ' fixes the kind of value the call receives for each key.
        _fiscalYear = dictionary.TryGetValueFromDictionary("FiscalYear", String.Empty)
        ' Date fields are paired with the shared MxConstants.DATETIME_NULL value rather than a
        ' literal. Any code comparing these dates against that constant depends on the same
        ' constant being used here.
        _startDate = dictionary.TryGetValueFromDictionary("StartDate", MxConstants.DATETIME_NULL)
        _endDate = dictionary.TryGetValueFromDictionary("EndDate", MxConstants.DATETIME_NULL)
        _periodNo = dictionary.TryGetValueFromDictionary("PeriodNo", Integer.MinValue)
        _cashDepositDate = dictionary.TryGetValueFromDictionary("CashDepositDate", MxConstants.DATETIME_NULL)
        _operatorName = dictionary.TryGetValueFromDictionary("OperatorName", String.Empty)
        _authorisedBy = dictionary.TryGetValueFromDictionary("AuthorisedBy", String.Empty)
        ' In Visual Basic the literal 0 is an Integer, 0.0 is a Double and 0L is a Long. Each call
        ' therefore receives the numeric type spelled by its literal. This group of counters and
        ' money amounts gets Integer 0 and Double 0.0.
        _registerNumber = dictionary.TryGetValueFromDictionary("RegisterNumber", 0)
        ' The register totals, tender amounts and over/short figures from here to Promo are all
        ' paired with Double 0.0. This means a record lacking one of these keys is paired with
        ' zero, not with a MinValue number.
        _registerSales = dictionary.TryGetValueFromDictionary("RegisterSales", 0.0)
        _cashDeposit = dictionary.TryGetValueFromDictionary("CashDeposit", 0.0)
        _cheque = dictionary.TryGetValueFromDictionary("Cheque", 0.0)
        _eFTPOS = dictionary.TryGetValueFromDictionary("EFTPOS", 0.0)
        _overing = dictionary.TryGetValueFromDictionary("Overing", 0.0)
        _pettyCash = dictionary.TryGetValueFromDictionary("PettyCash", 0.0)
        _cashOver = dictionary.TryGetValueFromDictionary("CashOver", 0.0)
        _vouchers = dictionary.TryGetValueFromDictionary("Vouchers", 0.0)
        _promo = dictionary.TryGetValueFromDictionary("Promo", 0.0)
        _type = dictionary.TryGetValueFromDictionary("Type", String.Empty)
        _comments = dictionary.TryGetValueFromDictionary("Comments", String.Empty)
        ' The denomination counts are paired with Double.MinValue instead of 0.0. Arithmetic that
        ' mixes these fields with the zero-paired amounts must treat them separately. For example,
        ' multiplying Double.MinValue by a face value of 200 overflows to negative infinity, and
        ' adding it to a total makes the whole total negative infinity.
        _dollar200 = dictionary.TryGetValueFromDictionary("Dollar200", Double.MinValue)
        _dollar100 = dictionary.TryGetValueFromDictionary("Dollar100", Double.MinValue)
        _dollar50 = dictionary.TryGetValueFromDictionary("Dollar50", Double.MinValue)
        _dollar20 = dictionary.TryGetValueFromDictionary("Dollar20", Double.MinValue)
        _dollar10 = dictionary.TryGetValueFromDictionary("Dollar10", Double.MinValue)
        _dollar5 = dictionary.TryGetValueFromDictionary("Dollar5", Double.MinValue)
        _dollar2 = dictionary.TryGetValueFromDictionary("Dollar2", Double.MinValue)
        _dollar1 = dictionary.TryGetValueFromDictionary("Dollar1", Double.MinValue)
        _cent50 = dictionary.TryGetValueFromDictionary("Cent50", Double.MinValue)
        _cent25 = dictionary.TryGetValueFromDictionary("Cent25", Double.MinValue)
        _cent20 = dictionary.TryGetValueFromDictionary("Cent20", Double.MinValue)
        _cent10 = dictionary.TryGetValueFromDictionary("Cent10", Double.MinValue)
        _cent5 = dictionary.TryGetValueFromDictionary("Cent5", Double.MinValue)
        _cent2 = dictionary.TryGetValueFromDictionary("Cent2", Double.MinValue)
        _cent1 = dictionary.TryGetValueFromDictionary("Cent1", Double.MinValue)
        _actualDateTime = dictionary.TryGetValueFromDictionary("ActualDateTime", MxConstants.DATETIME_NULL)
        ' The two status flags are paired with Integer 0, not with False. Each flag arrives as a
        ' number, unlike the override flags further down, which use Boolean False.
        _statusLocked = dictionary.TryGetValueFromDictionary("StatusLocked", 0)
        _statusAuthorised = dictionary.TryGetValueFromDictionary("StatusAuthorised", 0)
        _cashFloat = dictionary.TryGetValueFromDictionary("CashFloat", 0.0)
        _cashSales = dictionary.TryGetValueFromDictionary("CashSales", 0.0)
        ' The Qty_ counters are paired with Integer 0, and the matching Amt_ totals below are
        ' paired with Double 0.0. Each quantity has its amount read separately under its own key,
        ' and the amount is not derived from the quantity.
        _qty_Refunds = dictionary.TryGetValueFromDictionary("Qty_Refunds", 0)
        _qty_EFTRefunds = dictionary.TryGetValueFromDictionary("Qty_EFTRefunds", 0)
        _qty_MiscReductions = dictionary.TryGetValueFromDictionary("Qty_MiscReductions", 0)
        _qty_DeletionsBefore = dictionary.TryGetValueFromDictionary("Qty_DeletionsBefore", 0)
        _qty_DeletionsAfter = dictionary.TryGetValueFromDictionary("Qty_DeletionsAfter", 0)
        _qty_TransactionCount = dictionary.TryGetValueFromDictionary("Qty_TransactionCount", 0)
        _amt_Refunds = dictionary.TryGetValueFromDictionary("Amt_Refunds", 0.0)
        _amt_EFTRefunds = dictionary.TryGetValueFromDictionary("Amt_EFTRefunds", 0.0)
        _amt_MiscReductions = dictionary.TryGetValueFromDictionary("Amt_MiscReductions", 0.0)
        _amt_DeletionsBefore = dictionary.TryGetValueFromDictionary("Amt_DeletionsBefore", 0.0)
        _amt_DeletionsAfter = dictionary.TryGetValueFromDictionary("Amt_DeletionsAfter", 0.0)
        _amt_TransactionCount = dictionary.TryGetValueFromDictionary("Amt_TransactionCount", 0.0)
        _cashierName = dictionary.TryGetValueFromDictionary("CashierName", String.Empty)
        ' The F-prefixed keys form a second set of denomination counts that mirrors the first.
        ' Every Dollar or Cent key in this constructor, including the larger notes and the Half
        ' and Quarter coins added further down, has an FDollar or FCent counterpart. Each
        ' counterpart is also paired with Double.MinValue.
        _fDollar200 = dictionary.TryGetValueFromDictionary("FDollar200", Double.MinValue)
        _fDollar100 = dictionary.TryGetValueFromDictionary("FDollar100", Double.MinValue)
        _fDollar50 = dictionary.TryGetValueFromDictionary("FDollar50", Double.MinValue)
        _fDollar20 = dictionary.TryGetValueFromDictionary("FDollar20", Double.MinValue)
        _fDollar10 = dictionary.TryGetValueFromDictionary("FDollar10", Double.MinValue)
        _fDollar5 = dictionary.TryGetValueFromDictionary("FDollar5", Double.MinValue)
        _fDollar2 = dictionary.TryGetValueFromDictionary("FDollar2", Double.MinValue)
        _fDollar1 = dictionary.TryGetValueFromDictionary("FDollar1", Double.MinValue)
        _fCent50 = dictionary.TryGetValueFromDictionary("FCent50", Double.MinValue)
        _fCent25 = dictionary.TryGetValueFromDictionary("FCent25", Double.MinValue)
        _fCent20 = dictionary.TryGetValueFromDictionary("FCent20", Double.MinValue)
        _fCent10 = dictionary.TryGetValueFromDictionary("FCent10", Double.MinValue)
        _fCent5 = dictionary.TryGetValueFromDictionary("FCent5", Double.MinValue)
        _fCent2 = dictionary.TryGetValueFromDictionary("FCent2", Double.MinValue)
        _fCent1 = dictionary.TryGetValueFromDictionary("FCent1", Double.MinValue)
        _comments2 = dictionary.TryGetValueFromDictionary("Comments2", String.Empty)
        ' OperatorID and ManagerID use the Long.MinValue pairing. These are separate keys from the
        ' TeamMemberUserID, ManagerUserID and WitnessUserID keys read later, so filling one does
        ' not fill the other.
        _operatorID = dictionary.TryGetValueFromDictionary("OperatorID", Long.MinValue)
        _managerID = dictionary.TryGetValueFromDictionary("ManagerID", Long.MinValue)
        _creditCard = dictionary.TryGetValueFromDictionary("CreditCard", 0.0)
        _totalOver = dictionary.TryGetValueFromDictionary("TotalOver", 0.0)
        _qty_Promo = dictionary.TryGetValueFromDictionary("Qty_Promo", 0)
        _qty_Vouchers = dictionary.TryGetValueFromDictionary("Qty_Vouchers", 0)
        _qty_OverRing = dictionary.TryGetValueFromDictionary("Qty_OverRing", 0)
        _banked = dictionary.TryGetValueFromDictionary("Banked", 0.0)
        _qty_Skims = dictionary.TryGetValueFromDictionary("Qty_Skims", 0)
        _amt_Skims = dictionary.TryGetValueFromDictionary("Amt_Skims", 0.0)
        _gSTAmount = dictionary.TryGetValueFromDictionary("GSTAmount", 0.0)
        _netSales = dictionary.TryGetValueFromDictionary("NetSales", 0.0)
        _cashInDrawer = dictionary.TryGetValueFromDictionary("CashInDrawer", 0.0)
        _weather = dictionary.TryGetValueFromDictionary("Weather", String.Empty)
        _specialEvent = dictionary.TryGetValueFromDictionary("SpecialEvent", String.Empty)
        _cardVisa = dictionary.TryGetValueFromDictionary("CardVisa", 0.0)
        _cardMaster = dictionary.TryGetValueFromDictionary("CardMaster", 0.0)
        _cardAMEX = dictionary.TryGetValueFromDictionary("CardAMEX", 0.0)
        _cardDiners = dictionary.TryGetValueFromDictionary("CardDiners", 0.0)
        _cardOther = dictionary.TryGetValueFromDictionary("CardOther", 0.0)
        _cardDebit = dictionary.TryGetValueFromDictionary("CardDebit", 0.0)
        _batchVisa = dictionary.TryGetValueFromDictionary("BatchVisa", String.Empty)
        _batchMaster = dictionary.TryGetValueFromDictionary("BatchMaster", String.Empty)
        _batchAMEX = dictionary.TryGetValueFromDictionary("BatchAMEX", String.Empty)
        _batchDiners = dictionary.TryGetValueFromDictionary("BatchDiners", String.Empty)
        _batchOther = dictionary.TryGetValueFromDictionary("BatchOther", String.Empty)
        _batchDebit = dictionary.TryGetValueFromDictionary("BatchDebit", String.Empty)
        _adjustment = dictionary.TryGetValueFromDictionary("Adjustment", 0.0)
        _notesPettycash = dictionary.TryGetValueFromDictionary("NotesPettycash", String.Empty)
        _notesAdjustment = dictionary.TryGetValueFromDictionary("NotesAdjustment", String.Empty)
        _adjustedCash = dictionary.TryGetValueFromDictionary("AdjustedCash", 0.0)
        _cashFloat2 = dictionary.TryGetValueFromDictionary("CashFloat2", 0.0)
        _otherUnPaid = dictionary.TryGetValueFromDictionary("OtherUnPaid", 0.0)
        _tillFloat = dictionary.TryGetValueFromDictionary("TillFloat", 0.0)
        _changeFloat = dictionary.TryGetValueFromDictionary("ChangeFloat", 0.0)
        _explainVariance = dictionary.TryGetValueFromDictionary("ExplainVariance", String.Empty)
        _openDate = dictionary.TryGetValueFromDictionary("OpenDate", MxConstants.DATETIME_NULL)
        _closeDate = dictionary.TryGetValueFromDictionary("CloseDate", MxConstants.DATETIME_NULL)
        ' The reference IDs RegisterCountRefID, FloatCountRefID and StartingFloatCountRefID, and
        ' also POSShiftID, are paired with -1L. They differ from the Long.MinValue used for the
        ' other identifiers. Code that tests for either value must use the one that belongs to the
        ' field in question.
        _registerCountRefID = dictionary.TryGetValueFromDictionary("RegisterCountRefID", -1L)
        _floatCountRefID = dictionary.TryGetValueFromDictionary("FloatCountRefID", -1L)
        _teamMemberUserID = dictionary.TryGetValueFromDictionary("TeamMemberUserID", Long.MinValue)
        _managerUserID = dictionary.TryGetValueFromDictionary("ManagerUserID", Long.MinValue)
        ' The verification flags follow the same Integer 0 pairing as StatusLocked and
        ' StatusAuthorised above.
        _statusVerificationLocked = dictionary.TryGetValueFromDictionary("StatusVerificationLocked", 0)
        _statusVerificationAuthorised = dictionary.TryGetValueFromDictionary("StatusVerificationAuthorised", 0)
        ' EFTPOSOriginal is the only tender amount paired with Double.MinValue. The EFTPOS field
        ' itself, read earlier, is paired with 0.0, so the two fields have different values when
        ' neither key is present.
        _eFTPOSOriginal = dictionary.TryGetValueFromDictionary("EFTPOSOriginal", Double.MinValue)
        _clerkName = dictionary.TryGetValueFromDictionary("ClerkName", String.Empty)
        ' The larger note denominations are read here as Dollar/FDollar pairs. They use the same
        ' Double.MinValue pairing as the smaller denominations above.
        _dollar500 = dictionary.TryGetValueFromDictionary("Dollar500", Double.MinValue)
        _dollar1000 = dictionary.TryGetValueFromDictionary("Dollar1000", Double.MinValue)
        _fDollar500 = dictionary.TryGetValueFromDictionary("FDollar500", Double.MinValue)
        _fDollar1000 = dictionary.TryGetValueFromDictionary("FDollar1000", Double.MinValue)
        _startingFloatCountRefID = dictionary.TryGetValueFromDictionary("StartingFloatCountRefID", -1L)
        ' The Half and Quarter coin keys are read here as pairs, like every other denomination.
        _dollarHalf = dictionary.TryGetValueFromDictionary("DollarHalf", Double.MinValue)
        _fDollarHalf = dictionary.TryGetValueFromDictionary("FDollarHalf", Double.MinValue)
        _dollarQuarter = dictionary.TryGetValueFromDictionary("DollarQuarter", Double.MinValue)
        _fDollarQuarter = dictionary.TryGetValueFromDictionary("FDollarQuarter", Double.MinValue)
        ' The remaining note denominations up to Dollar500000 are read here, each with its
        ' F-prefixed partner, using the same pairing as above.
        _dollar2000 = dictionary.TryGetValueFromDictionary("Dollar2000", Double.MinValue)
        _fDollar2000 = dictionary.TryGetValueFromDictionary("FDollar2000", Double.MinValue)
        _dollar5000 = dictionary.TryGetValueFromDictionary("Dollar5000", Double.MinValue)
        _fDollar5000 = dictionary.TryGetValueFromDictionary("FDollar5000", Double.MinValue)
        _dollar10000 = dictionary.TryGetValueFromDictionary("Dollar10000", Double.MinValue)
        _fDollar10000 = dictionary.TryGetValueFromDictionary("FDollar10000", Double.MinValue)
        _dollar20000 = dictionary.TryGetValueFromDictionary("Dollar20000", Double.MinValue)
        _fDollar20000 = dictionary.TryGetValueFromDictionary("FDollar20000", Double.MinValue)
        _dollar50000 = dictionary.TryGetValueFromDictionary("Dollar50000", Double.MinValue)
        _fDollar50000 = dictionary.TryGetValueFromDictionary("FDollar50000", Double.MinValue)
        _dollar100000 = dictionary.TryGetValueFromDictionary("Dollar100000", Double.MinValue)
        _fDollar100000 = dictionary.TryGetValueFromDictionary("FDollar100000", Double.MinValue)
        _dollar200000 = dictionary.TryGetValueFromDictionary("Dollar200000", Double.MinValue)
        _fDollar200000 = dictionary.TryGetValueFromDictionary("FDollar200000", Double.MinValue)
        _dollar500000 = dictionary.TryGetValueFromDictionary("Dollar500000", Double.MinValue)
        _fDollar500000 = dictionary.TryGetValueFromDictionary("FDollar500000", Double.MinValue)
        ' POSShiftID is the last -1L field. ShiftNumber, read near the end, is a separate key
        ' paired with 0L.
        _pOSShiftID = dictionary.TryGetValueFromDictionary("POSShiftID", -1L)
        _accounts = dictionary.TryGetValueFromDictionary("Accounts", 0.0)
        ' From CashOut onward, money fields are paired with Decimal.Zero. These fields receive
        ' Decimal values, unlike the Double 0.0 used for the earlier tender amounts. Moving a
        ' value between the two groups needs an explicit conversion, because Decimal and Double
        ' values do not convert into each other implicitly under strict typing.
        _cashOut = dictionary.TryGetValueFromDictionary("CashOut", Decimal.Zero)
        _giftCertificateSold = dictionary.TryGetValueFromDictionary("GiftCertificateSold", Decimal.Zero)
        _giftCertificateRedeemed = dictionary.TryGetValueFromDictionary("GiftCertificateRedeemed", Decimal.Zero)
        ' The Polled keys are read separately from their base keys, so GiftCertificateSold and
        ' GiftCertificateSoldPolled each hold their own value. The same applies to Vouchers and
        ' VouchersPolled, CashOut and CashOutPolled, and the cheque pairs.
        _giftCertificateSoldPolled = dictionary.TryGetValueFromDictionary("GiftCertificateSoldPolled", Decimal.Zero)
        _giftCertificateRedeemedPolled = dictionary.TryGetValueFromDictionary("GiftCertificateRedeemedPolled", Decimal.Zero)
        _bankingEnvelope = dictionary.TryGetValueFromDictionary("BankingEnvelope", String.Empty)
        _voucherCheques = dictionary.TryGetValueFromDictionary("VoucherCheques", Decimal.Zero)
        _vouchersPolled = dictionary.TryGetValueFromDictionary("VouchersPolled", Decimal.Zero)
        _chequesPolled = dictionary.TryGetValueFromDictionary("ChequesPolled", Decimal.Zero)
        _voucherChequesPolled = dictionary.TryGetValueFromDictionary("VoucherChequesPolled", Decimal.Zero)
        _closingFloat = dictionary.TryGetValueFromDictionary("ClosingFloat", Decimal.Zero)
        ' FloatNumber is paired with Integer.MinValue. It is the only Integer field that does not
        ' use 0.
        _floatNumber = dictionary.TryGetValueFromDictionary("FloatNumber", Integer.MinValue)
        _cashOutPolled = dictionary.TryGetValueFromDictionary("CashOutPolled", Decimal.Zero)
        _witnessUserID = dictionary.TryGetValueFromDictionary("WitnessUserID", Long.MinValue)
        _deposit = dictionary.TryGetValueFromDictionary("Deposit", Decimal.Zero)
        _previousDeposit = dictionary.TryGetValueFromDictionary("PreviousDeposit", Decimal.Zero)
        _loyaltyCard = dictionary.TryGetValueFromDictionary("LoyaltyCard", Decimal.Zero)
        _nonSales = dictionary.TryGetValueFromDictionary("NonSales", Decimal.Zero)
        _paidIn = dictionary.TryGetValueFromDictionary("PaidIn", Decimal.Zero)
        _linkedTotalBanking = dictionary.TryGetValueFromDictionary("LinkedTotalBanking", Decimal.Zero)
        ' The two override flags are the only fields paired with Boolean False. They can be used
        ' directly in conditions without comparing them to a number.
        _managerAuthorisationOverride = dictionary.TryGetValueFromDictionary("ManagerAuthorisationOverride", False)
        _managerVerificationAuthorisationOverride = dictionary.TryGetValueFromDictionary("ManagerVerificationAuthorisationOverride", False)
        _vouchersSales = dictionary.TryGetValueFromDictionary("VouchersSales", Decimal.Zero)
        _vouchersOver = dictionary.TryGetValueFromDictionary("VouchersOver", Decimal.Zero)
        ' TeamMemberName and ManagerName are read as their own text keys. They are not looked up
        ' from TeamMemberUserID or ManagerUserID.
        _teamMemberName = dictionary.TryGetValueFromDictionary("TeamMemberName", String.Empty)
        _managerName = dictionary.TryGetValueFromDictionary("ManagerName", String.Empty)
        _checkDeposit = dictionary.TryGetValueFromDictionary("CheckDeposit", Decimal.Zero)
        _couponCount = dictionary.TryGetValueFromDictionary("CouponCount", Decimal.Zero)
        _totalCoupon = dictionary.TryGetValueFromDictionary("TotalCoupon", Decimal.Zero)
        _couponOverShort = dictionary.TryGetValueFromDictionary("CouponOverShort", Decimal.Zero)
        ' ShiftNumber is paired with 0L, so it receives a Long. The ID-style fields above use
        ' Long.MinValue or -1L instead.
        _shiftNumber = dictionary.TryGetValueFromDictionary("ShiftNumber", 0L)
        ' CashierID is paired with Integer 0, unlike the other ID fields, which are paired with
        ' Long values. A missing CashierID key therefore produces zero rather than a MinValue.
        _cashierID = dictionary.TryGetValueFromDictionary("CashierID", 0)
    End Sub

#End Region

End Class
