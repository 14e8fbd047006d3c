Imports Brinofen.Common.Domain

Partial Public Class TransactionCashDeposit
    Inherits EntityBase

#Region " Declarations "
#End Region


#Region " Properties "
    ''' <summary>
    ''' CouponOverShort is Overridable, so a subclass can replace both the getter and the change
    ''' test below. When the object is built from a row, the field starts at Decimal.Zero if the
    ''' CouponOverShort column is absent, so a missing column and a stored zero read the same here.
    ''' </summary>
    Public Overridable Property CouponOverShort() As Decimal
        Get
            ' The getter does no work. It hands back whatever the row constructor, the full
            ' constructor or the last setter call left in the field.
            Return _couponOverShort
        End Get
        Set(ByVal value As Decimal)
            ' Boxing a Decimal never yields Nothing, so the Nothing tests here never hold and the
            ' check reduces to Not Equals. Decimal equality ignores scale, so setting 1.50D over
            ' 1.5D counts as no change: no event is raised and _items is kept.
            If (CObj(_couponOverShort) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _couponOverShort.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_couponOverShort) IsNot Nothing)) Then
                ' The field is written before OnPropertyChanged, so a handler that reads
                ' CouponOverShort during the event sees the new value.
                _couponOverShort = value
                ' The property name is passed as a string literal, so renaming the property leaves
                ' this string unchanged. Listeners would then still hear the old name.
                OnPropertyChanged("CouponOverShort")
                ' _items is cleared only when the value really changes, so repeated sets of the
                ' same value keep it. A new property written on this pattern needs the same line,
                ' or _items will survive a change to that property.
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' ShiftNumber is a Long, while PeriodNo, FloatNumber and CashierID are Integers. A value
    ''' copied into another member of those types must fit in Int32 or the conversion fails.
    ''' </summary>
    Public Overridable Property ShiftNumber() As Long
        Get
            ' The value comes straight from the field, which the row constructor fills with 0 when
            ' the ShiftNumber column is absent.
            Return _shiftNumber
        End Get
        Set(ByVal value As Long)
            ' Same test as CouponOverShort. For a Long it is a plain value comparison, so
            ' assigning the current shift number raises nothing and keeps _items.
            If (CObj(_shiftNumber) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _shiftNumber.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_shiftNumber) IsNot Nothing)) Then
                _shiftNumber = value
                ' The event is raised only after the field holds the new number. A handler reading
                ' ShiftNumber sees, for example, 4 rather than the previous 3.
                OnPropertyChanged("ShiftNumber")
                ' _items is cleared after OnPropertyChanged returns. A handler that reads _items
                ' while the event is running therefore still sees the value from before the
                ' change.
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' CashierID is an Integer backed by _cashierID. The row constructor gives it 0 when the
    ''' CashierID column is absent.
    ''' </summary>
    Public Overridable Property CashierID() As Integer
        Get
            ' The getter returns the field unchanged, with no lookup or conversion.
            Return _cashierID
        End Get
        Set(ByVal value As Integer)
            ' Same test again. Re-assigning the current cashier ID is ignored, and only a
            ' different ID notifies listeners and clears _items.
            If (CObj(_cashierID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _cashierID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_cashierID) IsNot Nothing)) Then
                ' Worked case: with _cashierID at 7, setting 7 makes Equals true and the whole
                ' test false. Setting 8 writes 8, raises "CashierID" and then clears _items.
                _cashierID = value
                ' As in the other setters, the field is already updated when listeners are told,
                ' so a handler reading CashierID gets the new ID.
                OnPropertyChanged("CashierID")
                ' Clearing _items here is what makes a cashier change drop whatever _items held.
                ' Without this line _items would outlive the change.
                _items = Nothing
            End If
        End Set
    End Property
#End Region


#Region " Constructors "
    ''' <summary>
    ''' Initialize a new instance.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Initialize a new instance with the specified parameters.
    ''' </summary>
    Public Sub New(ByVal transactionCashDepositID As Long, ByVal entityID As Long, ByVal entityTypeID As Long, ByVal ownerEntityID As Long, _
                    ByVal fiscalYear As String, ByVal startDate As DateTime, ByVal endDate As DateTime, ByVal periodNo As Integer, _
                    ByVal cashDepositDate As DateTime, ByVal operatorName As String, ByVal authorisedBy As String, _
                    ByVal registerNumber As Integer, ByVal registerSales As Double, ByVal cashDeposit As Double, ByVal cheque As Double, _
                    ByVal eFTPOS As Double, ByVal overing As Double, ByVal pettyCash As Double, ByVal cashOver As Double, _
                    ByVal vouchers As Double, ByVal promo As Double, ByVal type As String, ByVal comments As String, _
                    ByVal dollar200 As Double, ByVal dollar100 As Double, ByVal dollar50 As Double, ByVal dollar20 As Double, _
                    ByVal dollar10 As Double, ByVal dollar5 As Double, ByVal dollar2 As Double, ByVal dollar1 As Double, _
                    ByVal cent50 As Double, ByVal cent25 As Double, ByVal cent20 As Double, ByVal cent10 As Double, _
                    ByVal cent5 As Double, ByVal cent2 As Double, ByVal cent1 As Double, ByVal actualDateTime As DateTime, _
                    ByVal statusLocked As Integer, ByVal statusAuthorised As Integer, ByVal cashFloat As Double, ByVal cashSales As Double, _
                    ByVal qty_Refunds As Integer, ByVal qty_EFTRefunds As Integer, ByVal qty_MiscReductions As Integer, ByVal qty_DeletionsBefore As Integer, ByVal qty_DeletionsAfter As Integer, ByVal qty_TransactionCount As Integer, _
                    ByVal amt_Refunds As Double, ByVal amt_EFTRefunds As Double, ByVal amt_MiscReductions As Double, ByVal amt_DeletionsBefore As Double, ByVal amt_DeletionsAfter As Double, ByVal amt_TransactionCount As Double, _
                    ByVal cashierName As String, ByVal fDollar200 As Double, ByVal fDollar100 As Double, ByVal fDollar50 As Double, _
                    ByVal fDollar20 As Double, ByVal fDollar10 As Double, ByVal fDollar5 As Double, ByVal fDollar2 As Double, _
                    ByVal fDollar1 As Double, ByVal fCent50 As Double, ByVal fCent25 As Double, ByVal fCent20 As Double, _
                    ByVal fCent10 As Double, ByVal fCent5 As Double, ByVal fCent2 As Double, ByVal fCent1 As Double, _
                    ByVal comments2 As String, ByVal operatorID As Long, ByVal managerID As Long, ByVal creditCard As Double, ByVal totalOver As Double, _
                    ByVal qty_Promo As Integer, ByVal qty_Vouchers As Integer, ByVal qty_OverRing As Integer, ByVal banked As Double, _
                    ByVal qty_Skims As Integer, ByVal amt_Skims As Double, ByVal gSTAmount As Double, ByVal netSales As Double, ByVal cashInDrawer As Double, _
                    ByVal weather As String, ByVal specialEvent As String, ByVal cardVisa As Double, ByVal cardMaster As Double, ByVal cardAMEX As Double, _
                    ByVal cardDiners As Double, ByVal cardOther As Double, ByVal cardDebit As Double, ByVal batchVisa As String, ByVal batchMaster As String, _
                    ByVal batchAMEX As String, ByVal batchDiners As String, ByVal batchOther As String, ByVal batchDebit As String, _
                    ByVal adjustment As Double, ByVal notesPettycash As String, ByVal notesAdjustment As String, ByVal adjustedCash As Double, _
                    ByVal cashFloat2 As Double, ByVal otherUnPaid As Double, ByVal tillFloat As Double, ByVal changeFloat As Double, _
                    ByVal explainVariance As String, ByVal openDate As DateTime, ByVal closeDate As DateTime, _
            ByVal registerCountRefID As Long, ByVal floatCountRefID As Long, ByVal teamMemberUserID As Long, ByVal managerUserID As Long, _
           ByVal statusVerificationLocked As Integer, ByVal statusVerificationAuthorised As Integer, ByVal eFTPOSOriginal As Double, ByVal clerkName As String, _
            ByVal dollar500 As Double, ByVal dollar1000 As Double, ByVal fDollar500 As Double, ByVal fDollar1000 As Double, ByVal startingFloatCountRefID As Long, _
           ByVal dollarHalf As Double, ByVal fDollarHalf As Double, ByVal dollarQuarter As Double, ByVal fDollarQuarter As Double, _
           ByVal dollar2000 As Double, ByVal fDollar2000 As Double, ByVal dollar5000 As Double, ByVal fDollar5000 As Double, _
           ByVal dollar10000 As Double, ByVal fDollar10000 As Double, ByVal dollar20000 As Double, ByVal fDollar20000 As Double, _
           ByVal dollar50000 As Double, ByVal fDollar50000 As Double, ByVal dollar100000 As Double, ByVal fDollar100000 As Double, _
           ByVal dollar200000 As Double, ByVal fDollar200000 As Double, ByVal dollar500000 As Double, ByVal fDollar500000 As Double, _
           ByVal pOSShiftID As Long, ByVal accounts As Double, ByVal cashOut As Decimal, ByVal giftCertificateSold As Decimal, _
           ByVal giftCertificateRedeemed As Decimal, ByVal giftCertificateSoldPolled As Decimal, ByVal giftCertificateRedeemedPolled As Decimal, ByVal bankingEnvelope As String, _
           ByVal voucherCheques As Decimal, _
           ByVal vouchersPolled As Decimal, _
           ByVal chequesPolled As Decimal, _
           ByVal voucherChequesPolled As Decimal, _
           ByVal closingFloat As Decimal, _
           ByVal floatNumber As Integer, _
           ByVal cashOutPolled As Decimal, _
           ByVal witnessUserID As Long, _
           ByVal deposit As Decimal, _
           ByVal previousDeposit As Decimal, _
           ByVal loyaltyCard As Decimal, _
           ByVal nonSales As Decimal, _
           ByVal paidIn As Decimal, _
           ByVal linkedTotalBanking As Decimal, _
           ByVal managerAuthorisationOverride As Boolean, _
           ByVal managerVerificationAuthorisationOverride As Boolean, _
        ByVal vouchersSales As Decimal, _
        ByVal vouchersOver As Decimal, _
         ByVal teamMemberName As String, _
         ByVal managerName As String, _
       ByVal checkDeposit As Decimal, _
       ByVal couponCount As Decimal, _
       ByVal totalCoupon As Decimal, _
       ByVal couponOverShort As Decimal, _
       ByVal shiftNumber As Long, _
       ByVal cashierID As Integer)
        ' Every value goes straight into its field rather than through the properties. Building a
        ' record this way raises no PropertyChanged events and does not clear _items, so listeners
        ' only hear about values set after construction.
        MyBase.New()
        ' No argument is checked or converted. The row constructor's fallbacks, such as
        ' Int64.MinValue for IDs, do not apply here, so a caller building an empty record must
        ' pass those marker values itself.
        _transactionCashDepositID = transactionCashDepositID
        _entityID = entityID
        _entityTypeID = entityTypeID
        _ownerEntityID = ownerEntityID
        ' fiscalYear is kept as the given String, Nothing included. Any numeric use still has to
        ' parse it.
        _fiscalYear = fiscalYear
        ' Dates are stored exactly as passed. Code that finds a missing date by comparing with
        ' MxConstants.DATETIME_NULL treats any other value, DateTime.MinValue included, as a real
        ' date.
        _startDate = startDate
        _endDate = endDate
        ' The row constructor marks a missing period with Int32.MinValue. Passing 0 here gives
        ' period 0, not an absent period.
        _periodNo = periodNo
        _cashDepositDate = cashDepositDate
        _operatorName = operatorName
        _authorisedBy = authorisedBy
        _registerNumber = registerNumber
        _registerSales = registerSales
        _cashDeposit = cashDeposit
        _cheque = cheque
        _eFTPOS = eFTPOS
        _overing = overing
        _pettyCash = pettyCash
        _cashOver = cashOver
        _vouchers = vouchers
        _promo = promo
        _type = type
        _comments = comments
        ' Unlike the row constructor, nothing here substitutes Double.MinValue for an absent
        ' count. A caller passing 0 for a denomination records a real zero count, and one passing
        ' Double.MinValue records an absent one.
        _dollar200 = dollar200
        _dollar100 = dollar100
        _dollar50 = dollar50
        _dollar20 = dollar20
        _dollar10 = dollar10
        _dollar5 = dollar5
        _dollar2 = dollar2
        _dollar1 = dollar1
        _cent50 = cent50
        _cent25 = cent25
        _cent20 = cent20
        _cent10 = cent10
        _cent5 = cent5
        _cent2 = cent2
        _cent1 = cent1
        _actualDateTime = actualDateTime
        ' The status flags are plain Integers, stored without any range check.
        _statusLocked = statusLocked
        _statusAuthorised = statusAuthorised
        _cashFloat = cashFloat
        _cashSales = cashSales
        _qty_Refunds = qty_Refunds
        _qty_EFTRefunds = qty_EFTRefunds
        _qty_MiscReductions = qty_MiscReductions
        _qty_DeletionsBefore = qty_DeletionsBefore
        _qty_DeletionsAfter = qty_DeletionsAfter
        _qty_TransactionCount = qty_TransactionCount
        _amt_Refunds = amt_Refunds
        _amt_EFTRefunds = amt_EFTRefunds
        _amt_MiscReductions = amt_MiscReductions
        _amt_DeletionsBefore = amt_DeletionsBefore
        _amt_DeletionsAfter = amt_DeletionsAfter
        _amt_TransactionCount = amt_TransactionCount
        _cashierName = cashierName
        ' The float counts take the same values as the Dollar and Cent counts above.
        ' Double.MinValue means absent, matching what the row constructor produces.
        _fDollar200 = fDollar200
        _fDollar100 = fDollar100
        _fDollar50 = fDollar50
        _fDollar20 = fDollar20
        _fDollar10 = fDollar10
        _fDollar5 = fDollar5
        _fDollar2 = fDollar2
        _fDollar1 = fDollar1
        _fCent50 = fCent50
        _fCent25 = fCent25
        _fCent20 = fCent20
        _fCent10 = fCent10
        _fCent5 = fCent5
        _fCent2 = fCent2
        _fCent1 = fCent1
        _comments2 = comments2
        ' operatorID and managerID are stored as given. The row constructor uses Int64.MinValue
        ' for these when their columns are absent.
        _operatorID = operatorID
        _managerID = managerID
        _creditCard = creditCard
        _totalOver = totalOver
        _qty_Promo = qty_Promo
        _qty_Vouchers = qty_Vouchers
        _qty_OverRing = qty_OverRing
        _banked = banked
        _qty_Skims = qty_Skims
        _amt_Skims = amt_Skims
        _gSTAmount = gSTAmount
        _netSales = netSales
        _cashInDrawer = cashInDrawer
        _weather = weather
        _specialEvent = specialEvent
        _cardVisa = cardVisa
        _cardMaster = cardMaster
        _cardAMEX = cardAMEX
        _cardDiners = cardDiners
        _cardOther = cardOther
        _cardDebit = cardDebit
        _batchVisa = batchVisa
        _batchMaster = batchMaster
        _batchAMEX = batchAMEX
        _batchDiners = batchDiners
        _batchOther = batchOther
        _batchDebit = batchDebit
        _adjustment = adjustment
        _notesPettycash = notesPettycash
        _notesAdjustment = notesAdjustment
        _adjustedCash = adjustedCash
        _cashFloat2 = cashFloat2
        _otherUnPaid = otherUnPaid
        _tillFloat = tillFloat
        _changeFloat = changeFloat
        _explainVariance = explainVariance
        _openDate = openDate
        _closeDate = closeDate
        ' The count reference IDs use -1 as the missing marker in the row constructor, not
        ' Int64.MinValue. A caller copying one record into another keeps that distinction by
        ' passing the values through unchanged.
        _registerCountRefID = registerCountRefID
        _floatCountRefID = floatCountRefID
        ' teamMemberUserID and managerUserID, like the other user IDs, take Int64.MinValue when
        ' read from a row that lacks them.
        _teamMemberUserID = teamMemberUserID
        _managerUserID = managerUserID
        _statusVerificationLocked = statusVerificationLocked
        _statusVerificationAuthorised = statusVerificationAuthorised
        ' eFTPOSOriginal uses Double.MinValue for absent, while eFTPOS uses 0. Both are stored
        ' here exactly as passed.
        _eFTPOSOriginal = eFTPOSOriginal
        _clerkName = clerkName
        ' dollar500 and dollar1000 arrive ahead of fDollar500 and fDollar1000, but from dollarHalf
        ' onward each parameter alternates with its fDollar partner. Neighbouring parameters share
        ' a type, so a caller that swaps two of them still compiles and stores the counts in the
        ' wrong fields.
        _dollar500 = dollar500
        _dollar1000 = dollar1000
        _fDollar500 = fDollar500
        _fDollar1000 = fDollar1000
        _startingFloatCountRefID = startingFloatCountRefID
        _dollarHalf = dollarHalf
        _fDollarHalf = fDollarHalf
        _dollarQuarter = dollarQuarter
        _fDollarQuarter = fDollarQuarter
        _dollar2000 = dollar2000
        _fDollar2000 = fDollar2000
        _dollar5000 = dollar5000
        _fDollar5000 = fDollar5000
        _dollar10000 = dollar10000
        _fDollar10000 = fDollar10000
        _dollar20000 = dollar20000
        _fDollar20000 = fDollar20000
        _dollar50000 = dollar50000
        _fDollar50000 = fDollar50000
        _dollar100000 = dollar100000
        _fDollar100000 = fDollar100000
        _dollar200000 = dollar200000
        _fDollar200000 = fDollar200000
        _dollar500000 = dollar500000
        _fDollar500000 = fDollar500000
        ' pOSShiftID follows the -1 marker of the count reference IDs when loaded from a row.
        _pOSShiftID = pOSShiftID
        _accounts = accounts
        ' From cashOut on, most money values are Decimal, while the earlier ones such as
        ' cashDeposit are Double. An expression mixing the two is evaluated as Double under VB's
        ' widening rules.
        _cashOut = cashOut
        _giftCertificateSold = giftCertificateSold
        _giftCertificateRedeemed = giftCertificateRedeemed
        _giftCertificateSoldPolled = giftCertificateSoldPolled
        _giftCertificateRedeemedPolled = giftCertificateRedeemedPolled
        _bankingEnvelope = bankingEnvelope

        _voucherCheques = voucherCheques
        _vouchersPolled = vouchersPolled
        _chequesPolled = chequesPolled
        _voucherChequesPolled = voucherChequesPolled
        _closingFloat = closingFloat
        ' floatNumber's absent marker in the row constructor is Int32.MinValue, the same as
        ' periodNo.
        _floatNumber = floatNumber
        _cashOutPolled = cashOutPolled
        ' witnessUserID uses Int64.MinValue when read from a row without that column, like the
        ' other user IDs.
        _witnessUserID = witnessUserID
        _deposit = deposit
        _previousDeposit = previousDeposit
        _loyaltyCard = loyaltyCard
        _nonSales = nonSales
        _paidIn = paidIn
        _linkedTotalBanking = linkedTotalBanking
        ' Both override flags are stored as given. A row without these columns yields False for
        ' each.
        _managerAuthorisationOverride = managerAuthorisationOverride
        _managerVerificationAuthorisationOverride = managerVerificationAuthorisationOverride
        _vouchersSales = vouchersSales
        _vouchersOver = vouchersOver

        _teamMemberName = teamMemberName
        _managerName = managerName
        _checkDeposit = checkDeposit
        _couponCount = couponCount
        _totalCoupon = totalCoupon
        ' The field is set directly, so the equality test and OnPropertyChanged in the
        ' CouponOverShort setter do not run for the initial value.
        _couponOverShort = couponOverShort
        ' shiftNumber and cashierID are the last parameters and the last fields assigned, in the
        ' same order as the row constructor reads their columns.
        _shiftNumber = shiftNumber
        _cashierID = cashierID
    End Sub
#End Region


End Class
