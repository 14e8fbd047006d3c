' Keeps a TransactionCashDeposit record's fields in three parallel forms: a name-to-value
' dictionary, a shared placeholder instance filled with "no value" markers, and a copy constructor
' that duplicates one record into another. The Items getter reads the backing fields directly and
' caches the dictionary it builds in _items, while Empty and the copy constructor go through the
' public property setters. All three cover the same fields in the same order, from
' TransactionCashDepositID through CashierID. A field added to the record has to be added to each
' of the three by hand, or it will be missing from the dictionary, keep its type default on Empty,
' or be lost when a record is copied.
Imports System.Xml.Serialization
Imports Brinofen.Common
Imports Brinofen.Common.Utils
Imports Brinofen.Common.Domain
Imports Brinofen.Common.Collections


Partial Public Class TransactionCashDeposit
    Inherits EntityBase

#Region "     Fields      "


#End Region


#Region "     Properties      "

    ''' <summary>
    ''' XmlIgnore keeps XmlSerializer from trying to write this dictionary; the individual
    ''' properties are the serialized form, and Dictionary cannot be serialized by XmlSerializer
    ''' anyway.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            ' Lazy build: the dictionary is created once per object on the first read and the same
            ' instance is returned afterwards. Its entries hold the field values read at that
            ' moment, so later edits show up only if _items is set back to Nothing first. For
            ' example, if CashDeposit is 120 at the first read and is then set to 150,
            ' Items("CashDeposit") still gives 120.
            If _items Is Nothing Then
                ' Keys match the public property names exactly, including their case and odd
                ' spellings such as "Overing" next to "Qty_OverRing", so lookups elsewhere must
                ' use these literal strings.
                _items = New System.Collections.Generic.Dictionary(Of String, Object)

                ' Dictionary.Add throws ArgumentException on a repeated key, so every key in this
                ' list must stay unique; copying a line to add a new field without renaming the
                ' key breaks the getter on first use.
                _items.Add("TransactionCashDepositID", Me._transactionCashDepositID)
                _items.Add("EntityID", Me._entityID)
                _items.Add("EntityTypeID", Me._entityTypeID)
                _items.Add("OwnerEntityID", Me._ownerEntityID)
                ' Dates go in as stored, so an unset date shows up here as DATETIME_NULL (the
                ' value Empty uses) rather than Nothing.
                _items.Add("FiscalYear", Me._fiscalYear)
                _items.Add("StartDate", Me._startDate)
                _items.Add("EndDate", Me._endDate)
                _items.Add("PeriodNo", Me._periodNo)
                _items.Add("CashDepositDate", Me._cashDepositDate)
                _items.Add("OperatorName", Me._operatorName)
                _items.Add("AuthorisedBy", Me._authorisedBy)
                _items.Add("RegisterNumber", Me._registerNumber)
                ' Money and quantity entries are whatever numeric type the field has, boxed as
                ' Object; a reader has to cast them back to that type, not assume Decimal or
                ' Double for all of them.
                _items.Add("RegisterSales", Me._registerSales)
                _items.Add("CashDeposit", Me._cashDeposit)
                _items.Add("Cheque", Me._cheque)
                _items.Add("EFTPOS", Me._eFTPOS)
                _items.Add("Overing", Me._overing)
                _items.Add("PettyCash", Me._pettyCash)
                _items.Add("CashOver", Me._cashOver)
                _items.Add("Vouchers", Me._vouchers)
                _items.Add("Promo", Me._promo)
                _items.Add("Type", Me._type)
                _items.Add("Comments", Me._comments)
                ' Dollar200 down to Cent1 form the first group of per-denomination values. The
                ' FDollar/FCent entries below mirror them one for one, and the larger notes plus
                ' DollarHalf and DollarQuarter are added further down with their F twins beside
                ' them.
                _items.Add("Dollar200", Me._dollar200)
                _items.Add("Dollar100", Me._dollar100)
                _items.Add("Dollar50", Me._dollar50)
                _items.Add("Dollar20", Me._dollar20)
                _items.Add("Dollar10", Me._dollar10)
                _items.Add("Dollar5", Me._dollar5)
                _items.Add("Dollar2", Me._dollar2)
                _items.Add("Dollar1", Me._dollar1)
                _items.Add("Cent50", Me._cent50)
                _items.Add("Cent25", Me._cent25)
                _items.Add("Cent20", Me._cent20)
                _items.Add("Cent10", Me._cent10)
                _items.Add("Cent5", Me._cent5)
                _items.Add("Cent2", Me._cent2)
                _items.Add("Cent1", Me._cent1)
                ' The status and verification flags are stored numerically (Empty sets them to 0),
                ' so consumers compare against numbers here, not True/False.
                _items.Add("ActualDateTime", Me._actualDateTime)
                _items.Add("StatusLocked", Me._statusLocked)
                _items.Add("StatusAuthorised", Me._statusAuthorised)
                _items.Add("CashFloat", Me._cashFloat)
                _items.Add("CashSales", Me._cashSales)
                _items.Add("Qty_Refunds", Me._qty_Refunds)
                _items.Add("Qty_EFTRefunds", Me._qty_EFTRefunds)
                _items.Add("Qty_MiscReductions", Me._qty_MiscReductions)
                _items.Add("Qty_DeletionsBefore", Me._qty_DeletionsBefore)
                _items.Add("Qty_DeletionsAfter", Me._qty_DeletionsAfter)
                _items.Add("Qty_TransactionCount", Me._qty_TransactionCount)
                _items.Add("Amt_Refunds", Me._amt_Refunds)
                _items.Add("Amt_EFTRefunds", Me._amt_EFTRefunds)
                _items.Add("Amt_MiscReductions", Me._amt_MiscReductions)
                _items.Add("Amt_DeletionsBefore", Me._amt_DeletionsBefore)
                _items.Add("Amt_DeletionsAfter", Me._amt_DeletionsAfter)
                _items.Add("Amt_TransactionCount", Me._amt_TransactionCount)
                _items.Add("CashierName", Me._cashierName)
                ' Same denominations as the Dollar/Cent block above, with an F prefix; each pair
                ' must be kept together when one side is changed.
                _items.Add("FDollar200", Me._fDollar200)
                _items.Add("FDollar100", Me._fDollar100)
                _items.Add("FDollar50", Me._fDollar50)
                _items.Add("FDollar20", Me._fDollar20)
                _items.Add("FDollar10", Me._fDollar10)
                _items.Add("FDollar5", Me._fDollar5)
                _items.Add("FDollar2", Me._fDollar2)
                _items.Add("FDollar1", Me._fDollar1)
                _items.Add("FCent50", Me._fCent50)
                _items.Add("FCent25", Me._fCent25)
                _items.Add("FCent20", Me._fCent20)
                _items.Add("FCent10", Me._fCent10)
                _items.Add("FCent5", Me._fCent5)
                _items.Add("FCent2", Me._fCent2)
                _items.Add("FCent1", Me._fCent1)
                _items.Add("Comments2", Me._comments2)
                ' OperatorID and ManagerID sit next to OperatorName and ManagerName further on;
                ' the dictionary exposes both the IDs and the text names as separate entries.
                _items.Add("OperatorID", Me._operatorID)
                _items.Add("ManagerID", Me._managerID)
                _items.Add("CreditCard", Me._creditCard)
                _items.Add("TotalOver", Me._totalOver)
                _items.Add("Qty_Promo", Me._qty_Promo)
                _items.Add("Qty_Vouchers", Me._qty_Vouchers)
                _items.Add("Qty_OverRing", Me._qty_OverRing)
                _items.Add("Banked", Me._banked)
                _items.Add("Qty_Skims", Me._qty_Skims)
                _items.Add("Amt_Skims", Me._amt_Skims)
                _items.Add("GSTAmount", Me._gSTAmount)
                _items.Add("NetSales", Me._netSales)
                _items.Add("CashInDrawer", Me._cashInDrawer)
                _items.Add("Weather", Me._weather)
                _items.Add("SpecialEvent", Me._specialEvent)
                _items.Add("CardVisa", Me._cardVisa)
                _items.Add("CardMaster", Me._cardMaster)
                _items.Add("CardAMEX", Me._cardAMEX)
                _items.Add("CardDiners", Me._cardDiners)
                _items.Add("CardOther", Me._cardOther)
                _items.Add("CardDebit", Me._cardDebit)
                _items.Add("BatchVisa", Me._batchVisa)
                _items.Add("BatchMaster", Me._batchMaster)
                _items.Add("BatchAMEX", Me._batchAMEX)
                _items.Add("BatchDiners", Me._batchDiners)
                _items.Add("BatchOther", Me._batchOther)
                _items.Add("BatchDebit", Me._batchDebit)
                _items.Add("Adjustment", Me._adjustment)
                _items.Add("NotesPettycash", Me._notesPettycash)
                _items.Add("NotesAdjustment", Me._notesAdjustment)
                _items.Add("AdjustedCash", Me._adjustedCash)
                _items.Add("CashFloat2", Me._cashFloat2)
                _items.Add("OtherUnPaid", Me._otherUnPaid)
                _items.Add("TillFloat", Me._tillFloat)
                _items.Add("ChangeFloat", Me._changeFloat)
                _items.Add("ExplainVariance", Me._explainVariance)
                _items.Add("OpenDate", Me._openDate)
                _items.Add("CloseDate", Me._closeDate)
                ' RegisterCountRefID, FloatCountRefID and later StartingFloatCountRefID and
                ' POSShiftID use -1 in Empty, not Long.MinValue, so "no reference" must be tested
                ' per field with its own marker.
                _items.Add("RegisterCountRefID", Me._registerCountRefID)
                _items.Add("FloatCountRefID", Me._floatCountRefID)
                _items.Add("TeamMemberUserID", Me._teamMemberUserID)
                _items.Add("ManagerUserID", Me._managerUserID)
                _items.Add("StatusVerificationLocked", Me._statusVerificationLocked)
                _items.Add("StatusVerificationAuthorised", Me._statusVerificationAuthorised)
                _items.Add("EFTPOSOriginal", Me._eFTPOSOriginal)
                _items.Add("ClerkName", Me._clerkName)
                ' Higher notes (500, 1000 and from 2000 up to 500000) and the half/quarter coins
                ' were appended after the main blocks, so the key order here does not follow
                ' denomination size.
                _items.Add("Dollar500", Me._dollar500)
                _items.Add("Dollar1000", Me._dollar1000)
                _items.Add("FDollar500", Me._fDollar500)
                _items.Add("FDollar1000", Me._fDollar1000)
                _items.Add("StartingFloatCountRefID", Me._startingFloatCountRefID)
                _items.Add("DollarHalf", Me._dollarHalf)
                _items.Add("FDollarHalf", Me._fDollarHalf)
                _items.Add("DollarQuarter", Me._dollarQuarter)
                _items.Add("FDollarQuarter", Me._fDollarQuarter)
                _items.Add("Dollar2000", Me._dollar2000)
                _items.Add("FDollar2000", Me._fDollar2000)
                _items.Add("Dollar5000", Me._dollar5000)
                _items.Add("FDollar5000", Me._fDollar5000)
                _items.Add("Dollar10000", Me._dollar10000)
                _items.Add("FDollar10000", Me._fDollar10000)
                _items.Add("Dollar20000", Me._dollar20000)
                _items.Add("FDollar20000", Me._fDollar20000)
                _items.Add("Dollar50000", Me._dollar50000)
                _items.Add("FDollar50000", Me._fDollar50000)
                _items.Add("Dollar100000", Me._dollar100000)
                _items.Add("FDollar100000", Me._fDollar100000)
                _items.Add("Dollar200000", Me._dollar200000)
                _items.Add("FDollar200000", Me._fDollar200000)
                _items.Add("Dollar500000", Me._dollar500000)
                _items.Add("FDollar500000", Me._fDollar500000)
                ' From POSShiftID on, Empty fills most of these fields with Decimal.Zero, so they
                ' are zero rather than a marker when unset.
                _items.Add("POSShiftID", Me._pOSShiftID)
                _items.Add("Accounts", Me._accounts)
                _items.Add("CashOut", Me._cashOut)
                _items.Add("GiftCertificateSold", Me._giftCertificateSold)
                _items.Add("GiftCertificateRedeemed", Me._giftCertificateRedeemed)
                _items.Add("GiftCertificateSoldPolled", Me._giftCertificateSoldPolled)
                _items.Add("GiftCertificateRedeemedPolled", Me._giftCertificateRedeemedPolled)
                _items.Add("BankingEnvelope", Me._bankingEnvelope)
                _items.Add("VoucherCheques", Me._voucherCheques)
                _items.Add("VouchersPolled", Me._vouchersPolled)
                _items.Add("ChequesPolled", Me._chequesPolled)
                _items.Add("VoucherChequesPolled", Me._voucherChequesPolled)
                _items.Add("ClosingFloat", Me._closingFloat)
                _items.Add("FloatNumber", Me._floatNumber)
                _items.Add("CashOutPolled", Me._cashOutPolled)
                _items.Add("WitnessUserID", Me._witnessUserID)
                _items.Add("Deposit", Me._deposit)
                _items.Add("PreviousDeposit", Me._previousDeposit)
                _items.Add("LoyaltyCard", Me._loyaltyCard)
                _items.Add("NonSales", Me._nonSales)
                _items.Add("PaidIn", Me._paidIn)
                ' ManagerAuthorisationOverride and ManagerVerificationAuthorisationOverride are
                ' the only Boolean values in Empty (both False), so these two entries box a
                ' Boolean.
                _items.Add("LinkedTotalBanking", Me._linkedTotalBanking)
                _items.Add("ManagerAuthorisationOverride", Me._managerAuthorisationOverride)
                _items.Add("ManagerVerificationAuthorisationOverride", Me._managerVerificationAuthorisationOverride)
                _items.Add("VouchersSales", Me._vouchersSales)
                _items.Add("VouchersOver", Me._vouchersOver)
                _items.Add("TeamMemberName", Me._teamMemberName)
                _items.Add("ManagerName", Me._managerName)
                _items.Add("CheckDeposit", Me._checkDeposit)
                _items.Add("CouponCount", Me._couponCount)
                _items.Add("TotalCoupon", Me._totalCoupon)
                _items.Add("CouponOverShort", Me._couponOverShort)
                _items.Add("ShiftNumber", Me._shiftNumber)
                ' CashierID is the last key; Empty gives it 0, not Long.MinValue as for
                ' OperatorID, ManagerID and WitnessUserID.
                _items.Add("CashierID", Me._cashierID)
            End If
            ' Callers get the cached Dictionary itself, not a copy, so adding, removing or
            ' changing entries through it changes what every later Items read on this object
            ' returns.
            Return _items
        End Get
    End Property

#End Region

#Region "     Construtors     "

    ''' <summary>
    ''' Shadows hides the base class's Empty rather than overriding it, so code that reaches this
    ''' through an EntityBase reference gets the base member, not this placeholder.
    ''' </summary>
    Public Shared Shadows ReadOnly Property Empty() As TransactionCashDeposit
        Get
            ' Built once and cached in _empty; every caller then gets the same instance, so
            ' setting a property on the result changes the placeholder for all later callers.
            If _empty Is Nothing Then
                _empty = New TransactionCashDeposit
                ' Each value goes through the property setter, so any logic in a setter runs for
                ' Empty as well. A new field left out here keeps its type default instead of the
                ' marker its group uses.
                With _empty
                    ' Key fields use Long.MinValue as a "no ID" marker, which cannot clash with a
                    ' real positive database key. A test such as TransactionCashDepositID =
                    ' Long.MinValue therefore tells a placeholder from a loaded row.
                    .TransactionCashDepositID = Long.MinValue
                    .EntityID = Long.MinValue
                    .EntityTypeID = Long.MinValue
                    .OwnerEntityID = Long.MinValue
                    ' Text fields are emptied to String.Empty rather than Nothing, so string
                    ' methods on them do not throw on the placeholder.
                    .FiscalYear = String.Empty
                    ' DATETIME_NULL is the shared marker for an unset date; StartDate, EndDate,
                    ' CashDepositDate, ActualDateTime, OpenDate and CloseDate all use it, so date
                    ' checks should compare with this constant.
                    .StartDate = RENVATEC.Utilities.MxConstants.DATETIME_NULL
                    .EndDate = RENVATEC.Utilities.MxConstants.DATETIME_NULL
                    .PeriodNo = Integer.MinValue
                    .CashDepositDate = RENVATEC.Utilities.MxConstants.DATETIME_NULL
                    .OperatorName = String.Empty
                    .AuthorisedBy = String.Empty
                    ' Unlike the IDs, RegisterNumber and the money totals start at 0, so an unset
                    ' register number cannot be told from register 0 by value alone.
                    .RegisterNumber = 0
                    .RegisterSales = 0
                    .CashDeposit = 0
                    .Cheque = 0
                    .EFTPOS = 0
                    .Overing = 0
                    .PettyCash = 0
                    .CashOver = 0
                    .Vouchers = 0
                    .Promo = 0
                    .Type = String.Empty
                    .Comments = String.Empty
                    ' Denomination fields get Double.MinValue instead of 0, a value no real count
                    ' will take. Summing these fields on the placeholder without first filtering
                    ' that marker gives a huge negative total.
                    .Dollar200 = Double.MinValue
                    .Dollar100 = Double.MinValue
                    .Dollar50 = Double.MinValue
                    .Dollar20 = Double.MinValue
                    .Dollar10 = Double.MinValue
                    .Dollar5 = Double.MinValue
                    .Dollar2 = Double.MinValue
                    .Dollar1 = Double.MinValue
                    .Cent50 = Double.MinValue
                    .Cent25 = Double.MinValue
                    .Cent20 = Double.MinValue
                    .Cent10 = Double.MinValue
                    .Cent5 = Double.MinValue
                    .Cent2 = Double.MinValue
                    .Cent1 = Double.MinValue
                    ' ActualDateTime shares the date marker, while the status flags after it start
                    ' at 0.
                    .ActualDateTime = RENVATEC.Utilities.MxConstants.DATETIME_NULL
                    .StatusLocked = 0
                    .StatusAuthorised = 0
                    .CashFloat = 0
                    .CashSales = 0
                    .Qty_Refunds = 0
                    .Qty_EFTRefunds = 0
                    .Qty_MiscReductions = 0
                    .Qty_DeletionsBefore = 0
                    .Qty_DeletionsAfter = 0
                    .Qty_TransactionCount = 0
                    .Amt_Refunds = 0
                    .Amt_EFTRefunds = 0
                    .Amt_MiscReductions = 0
                    .Amt_DeletionsBefore = 0
                    .Amt_DeletionsAfter = 0
                    .Amt_TransactionCount = 0
                    .CashierName = String.Empty
                    .FDollar200 = Double.MinValue
                    .FDollar100 = Double.MinValue
                    .FDollar50 = Double.MinValue
                    .FDollar20 = Double.MinValue
                    .FDollar10 = Double.MinValue
                    .FDollar5 = Double.MinValue
                    .FDollar2 = Double.MinValue
                    .FDollar1 = Double.MinValue
                    .FCent50 = Double.MinValue
                    .FCent25 = Double.MinValue
                    .FCent20 = Double.MinValue
                    .FCent10 = Double.MinValue
                    .FCent5 = Double.MinValue
                    .FCent2 = Double.MinValue
                    .FCent1 = Double.MinValue
                    .Comments2 = String.Empty
                    ' OperatorID and ManagerID follow the Long.MinValue convention of the key
                    ' fields; TeamMemberUserID, ManagerUserID and WitnessUserID below do the same.
                    .OperatorID = Long.MinValue
                    .ManagerID = Long.MinValue
                    .CreditCard = 0
                    .TotalOver = 0
                    .Qty_Promo = 0
                    .Qty_Vouchers = 0
                    .Qty_OverRing = 0
                    .Banked = 0
                    .Qty_Skims = 0
                    .Amt_Skims = 0
                    .GSTAmount = 0
                    .NetSales = 0
                    .CashInDrawer = 0
                    .Weather = String.Empty
                    .SpecialEvent = String.Empty
                    .CardVisa = 0
                    .CardMaster = 0
                    .CardAMEX = 0
                    .CardDiners = 0
                    .CardOther = 0
                    .CardDebit = 0
                    ' Batch fields are strings (set to String.Empty), while the card fields just
                    ' above are numeric and start at 0.
                    .BatchVisa = String.Empty
                    .BatchMaster = String.Empty
                    .BatchAMEX = String.Empty
                    .BatchDiners = String.Empty
                    .BatchOther = String.Empty
                    .BatchDebit = String.Empty
                    .Adjustment = 0
                    .NotesPettycash = String.Empty
                    .NotesAdjustment = String.Empty
                    .AdjustedCash = 0
                    .CashFloat2 = 0
                    .OtherUnPaid = 0
                    .TillFloat = 0
                    .ChangeFloat = 0
                    .ExplainVariance = String.Empty
                    .OpenDate = RENVATEC.Utilities.MxConstants.DATETIME_NULL
                    .CloseDate = RENVATEC.Utilities.MxConstants.DATETIME_NULL
                    ' These reference IDs use -1 as their "none" marker. That differs from the
                    ' Long.MinValue used for the entity keys, so each field has to be checked
                    ' against its own marker.
                    .RegisterCountRefID = -1
                    .FloatCountRefID = -1
                    .TeamMemberUserID = Long.MinValue
                    .ManagerUserID = Long.MinValue
                    .StatusVerificationLocked = 0
                    .StatusVerificationAuthorised = 0
                    ' EFTPOSOriginal takes the denomination marker Double.MinValue, unlike EFTPOS,
                    ' which starts at 0.
                    .EFTPOSOriginal = Double.MinValue
                    .ClerkName = String.Empty
                    .Dollar500 = Double.MinValue
                    .Dollar1000 = Double.MinValue
                    .FDollar500 = Double.MinValue
                    .FDollar1000 = Double.MinValue
                    ' StartingFloatCountRefID follows the -1 marker of the other count references,
                    ' and the denominations after it keep Double.MinValue.
                    .StartingFloatCountRefID = -1
                    .DollarHalf = Double.MinValue
                    .FDollarHalf = Double.MinValue
                    .DollarQuarter = Double.MinValue
                    .FDollarQuarter = Double.MinValue
                    .Dollar2000 = Double.MinValue
                    .FDollar2000 = Double.MinValue
                    .Dollar5000 = Double.MinValue
                    .FDollar5000 = Double.MinValue
                    .Dollar10000 = Double.MinValue
                    .FDollar10000 = Double.MinValue
                    .Dollar20000 = Double.MinValue
                    .FDollar20000 = Double.MinValue
                    .Dollar50000 = Double.MinValue
                    .FDollar50000 = Double.MinValue
                    .Dollar100000 = Double.MinValue
                    .FDollar100000 = Double.MinValue
                    .Dollar200000 = Double.MinValue
                    .FDollar200000 = Double.MinValue
                    .Dollar500000 = Double.MinValue
                    .FDollar500000 = Double.MinValue
                    ' POSShiftID also uses -1; from Accounts on, the amount fields start at zero.
                    .POSShiftID = -1
                    .Accounts = 0
                    ' Decimal.Zero here equals 0 for a Decimal property; the literal form marks
                    ' these as Decimal fields.
                    .CashOut = Decimal.Zero
                    .GiftCertificateSold = Decimal.Zero
                    .GiftCertificateRedeemed = Decimal.Zero
                    .GiftCertificateSoldPolled = Decimal.Zero
                    .GiftCertificateRedeemedPolled = Decimal.Zero
                    .BankingEnvelope = String.Empty
                    .VoucherCheques = Decimal.Zero
                    .VouchersPolled = Decimal.Zero
                    .ChequesPolled = Decimal.Zero
                    .VoucherChequesPolled = Decimal.Zero
                    .ClosingFloat = Decimal.Zero
                    ' FloatNumber takes Integer.MinValue, the same marker as PeriodNo, so both
                    ' need an Integer.MinValue check before being shown or used.
                    .FloatNumber = Integer.MinValue
                    .CashOutPolled = Decimal.Zero
                    .WitnessUserID = Long.MinValue
                    .Deposit = Decimal.Zero
                    .PreviousDeposit = Decimal.Zero
                    .LoyaltyCard = Decimal.Zero
                    .NonSales = Decimal.Zero
                    .PaidIn = Decimal.Zero
                    .LinkedTotalBanking = Decimal.Zero
                    ' The two override flags start as False, so the placeholder reports no manager
                    ' override.
                    .ManagerAuthorisationOverride = False
                    .ManagerVerificationAuthorisationOverride = False
                    .VouchersSales = Decimal.Zero
                    .VouchersOver = Decimal.Zero
                    .TeamMemberName = String.Empty
                    .ManagerName = String.Empty
                    .CheckDeposit = Decimal.Zero
                    .CouponCount = Decimal.Zero
                    .TotalCoupon = Decimal.Zero
                    .CouponOverShort = Decimal.Zero
                    .ShiftNumber = 0
                    ' CashierID starts at 0 while OperatorID uses Long.MinValue, so an "is unset"
                    ' test written for one ID field does not carry over to this one.
                    .CashierID = 0
                End With
            End If
            ' Returns the cached placeholder; callers that need a record they can change should
            ' copy it with the constructor below rather than edit it directly.
            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' Copy constructor: every field is copied from source through the public getters and setters,
    ''' in the same order as Items. If source is Nothing, the first read throws a
    ''' NullReferenceException before any field is set. _items is not assigned here, so Items on the
    ''' new object reflects its own fields, not a dictionary cached on source.
    ''' </summary>
    Public Sub New(ByVal source As TransactionCashDeposit)
        ' The key is copied as well, so the copy refers to the same record as source; to store it
        ' as a new record, the caller has to reset TransactionCashDepositID.
        Me.TransactionCashDepositID = source.TransactionCashDepositID
        Me.EntityID = source.EntityID
        Me.EntityTypeID = source.EntityTypeID
        Me.OwnerEntityID = source.OwnerEntityID
        Me.FiscalYear = source.FiscalYear
        Me.StartDate = source.StartDate
        Me.EndDate = source.EndDate
        Me.PeriodNo = source.PeriodNo
        Me.CashDepositDate = source.CashDepositDate
        Me.OperatorName = source.OperatorName
        Me.AuthorisedBy = source.AuthorisedBy
        Me.RegisterNumber = source.RegisterNumber
        Me.RegisterSales = source.RegisterSales
        Me.CashDeposit = source.CashDeposit
        Me.Cheque = source.Cheque
        Me.EFTPOS = source.EFTPOS
        Me.Overing = source.Overing
        Me.PettyCash = source.PettyCash
        Me.CashOver = source.CashOver
        Me.Vouchers = source.Vouchers
        Me.Promo = source.Promo
        Me.Type = source.Type
        Me.Comments = source.Comments
        ' Denomination values, including any Double.MinValue markers, pass across unchanged;
        ' copying Empty yields a separate object that still carries every placeholder marker.
        Me.Dollar200 = source.Dollar200
        Me.Dollar100 = source.Dollar100
        Me.Dollar50 = source.Dollar50
        Me.Dollar20 = source.Dollar20
        Me.Dollar10 = source.Dollar10
        Me.Dollar5 = source.Dollar5
        Me.Dollar2 = source.Dollar2
        Me.Dollar1 = source.Dollar1
        Me.Cent50 = source.Cent50
        Me.Cent25 = source.Cent25
        Me.Cent20 = source.Cent20
        Me.Cent10 = source.Cent10
        Me.Cent5 = source.Cent5
        Me.Cent2 = source.Cent2
        Me.Cent1 = source.Cent1
        Me.ActualDateTime = source.ActualDateTime
        Me.StatusLocked = source.StatusLocked
        Me.StatusAuthorised = source.StatusAuthorised
        Me.CashFloat = source.CashFloat
        Me.CashSales = source.CashSales
        Me.Qty_Refunds = source.Qty_Refunds
        Me.Qty_EFTRefunds = source.Qty_EFTRefunds
        Me.Qty_MiscReductions = source.Qty_MiscReductions
        Me.Qty_DeletionsBefore = source.Qty_DeletionsBefore
        Me.Qty_DeletionsAfter = source.Qty_DeletionsAfter
        Me.Qty_TransactionCount = source.Qty_TransactionCount
        Me.Amt_Refunds = source.Amt_Refunds
        Me.Amt_EFTRefunds = source.Amt_EFTRefunds
        Me.Amt_MiscReductions = source.Amt_MiscReductions
        Me.Amt_DeletionsBefore = source.Amt_DeletionsBefore
        Me.Amt_DeletionsAfter = source.Amt_DeletionsAfter
        Me.Amt_TransactionCount = source.Amt_TransactionCount
        Me.CashierName = source.CashierName
        ' The F-prefixed denominations are copied separately from the plain ones; leaving either
        ' block out of this constructor would leave those fields at their defaults in the copy.
        Me.FDollar200 = source.FDollar200
        Me.FDollar100 = source.FDollar100
        Me.FDollar50 = source.FDollar50
        Me.FDollar20 = source.FDollar20
        Me.FDollar10 = source.FDollar10
        Me.FDollar5 = source.FDollar5
        Me.FDollar2 = source.FDollar2
        Me.FDollar1 = source.FDollar1
        Me.FCent50 = source.FCent50
        Me.FCent25 = source.FCent25
        Me.FCent20 = source.FCent20
        Me.FCent10 = source.FCent10
        Me.FCent5 = source.FCent5
        Me.FCent2 = source.FCent2
        Me.FCent1 = source.FCent1
        Me.Comments2 = source.Comments2
        Me.OperatorID = source.OperatorID
        Me.ManagerID = source.ManagerID
        Me.CreditCard = source.CreditCard
        Me.TotalOver = source.TotalOver
        Me.Qty_Promo = source.Qty_Promo
        Me.Qty_Vouchers = source.Qty_Vouchers
        Me.Qty_OverRing = source.Qty_OverRing
        Me.Banked = source.Banked
        Me.Qty_Skims = source.Qty_Skims
        Me.Amt_Skims = source.Amt_Skims
        Me.GSTAmount = source.GSTAmount
        Me.NetSales = source.NetSales
        Me.CashInDrawer = source.CashInDrawer
        Me.Weather = source.Weather
        Me.SpecialEvent = source.SpecialEvent
        Me.CardVisa = source.CardVisa
        Me.CardMaster = source.CardMaster
        Me.CardAMEX = source.CardAMEX
        Me.CardDiners = source.CardDiners
        Me.CardOther = source.CardOther
        Me.CardDebit = source.CardDebit
        Me.BatchVisa = source.BatchVisa
        Me.BatchMaster = source.BatchMaster
        Me.BatchAMEX = source.BatchAMEX
        Me.BatchDiners = source.BatchDiners
        Me.BatchOther = source.BatchOther
        Me.BatchDebit = source.BatchDebit
        Me.Adjustment = source.Adjustment
        Me.NotesPettycash = source.NotesPettycash
        Me.NotesAdjustment = source.NotesAdjustment
        Me.AdjustedCash = source.AdjustedCash
        Me.CashFloat2 = source.CashFloat2
        Me.OtherUnPaid = source.OtherUnPaid
        Me.TillFloat = source.TillFloat
        Me.ChangeFloat = source.ChangeFloat
        Me.ExplainVariance = source.ExplainVariance
        Me.OpenDate = source.OpenDate
        Me.CloseDate = source.CloseDate
        ' Reference IDs keep their -1 marker when source has none, so the copy reports the same
        ' "no reference" state.
        Me.RegisterCountRefID = source.RegisterCountRefID
        Me.FloatCountRefID = source.FloatCountRefID
        Me.TeamMemberUserID = source.TeamMemberUserID
        Me.ManagerUserID = source.ManagerUserID
        Me.StatusVerificationLocked = source.StatusVerificationLocked
        Me.StatusVerificationAuthorised = source.StatusVerificationAuthorised
        Me.EFTPOSOriginal = source.EFTPOSOriginal
        Me.ClerkName = source.ClerkName
        Me.Dollar500 = source.Dollar500
        Me.Dollar1000 = source.Dollar1000
        Me.FDollar500 = source.FDollar500
        Me.FDollar1000 = source.FDollar1000
        Me.StartingFloatCountRefID = source.StartingFloatCountRefID
        Me.DollarHalf = source.DollarHalf
        Me.FDollarHalf = source.FDollarHalf
        Me.DollarQuarter = source.DollarQuarter
        Me.FDollarQuarter = source.FDollarQuarter
        Me.Dollar2000 = source.Dollar2000
        Me.FDollar2000 = source.FDollar2000
        Me.Dollar5000 = source.Dollar5000
        Me.FDollar5000 = source.FDollar5000
        Me.Dollar10000 = source.Dollar10000
        Me.FDollar10000 = source.FDollar10000
        Me.Dollar20000 = source.Dollar20000
        Me.FDollar20000 = source.FDollar20000
        Me.Dollar50000 = source.Dollar50000
        Me.FDollar50000 = source.FDollar50000
        Me.Dollar100000 = source.Dollar100000
        Me.FDollar100000 = source.FDollar100000
        Me.Dollar200000 = source.Dollar200000
        Me.FDollar200000 = source.FDollar200000
        Me.Dollar500000 = source.Dollar500000
        Me.FDollar500000 = source.FDollar500000
        ' Decimal, Integer and Boolean fields are copied by value, so later changes to source
        ' amounts or flags do not reach the copy.
        Me.POSShiftID = source.POSShiftID
        Me.Accounts = source.Accounts
        Me.CashOut = source.CashOut
        Me.GiftCertificateSold = source.GiftCertificateSold
        Me.GiftCertificateRedeemed = source.GiftCertificateRedeemed
        Me.GiftCertificateSoldPolled = source.GiftCertificateSoldPolled
        Me.GiftCertificateRedeemedPolled = source.GiftCertificateRedeemedPolled
        Me.BankingEnvelope = source.BankingEnvelope
        Me.VoucherCheques = source.VoucherCheques
        Me.VouchersPolled = source.VouchersPolled
        Me.ChequesPolled = source.ChequesPolled
        Me.VoucherChequesPolled = source.VoucherChequesPolled
        Me.ClosingFloat = source.ClosingFloat
        Me.FloatNumber = source.FloatNumber
        Me.CashOutPolled = source.CashOutPolled
        Me.WitnessUserID = source.WitnessUserID
        Me.Deposit = source.Deposit
        Me.PreviousDeposit = source.PreviousDeposit
        Me.LoyaltyCard = source.LoyaltyCard
        Me.NonSales = source.NonSales
        Me.PaidIn = source.PaidIn
        Me.LinkedTotalBanking = source.LinkedTotalBanking
        ' Both override flags are copied, so a copy keeps any manager override recorded on source.
        Me.ManagerAuthorisationOverride = source.ManagerAuthorisationOverride
        Me.ManagerVerificationAuthorisationOverride = source.ManagerVerificationAuthorisationOverride
        Me.VouchersSales = source.VouchersSales
        Me.VouchersOver = source.VouchersOver
        Me.TeamMemberName = source.TeamMemberName
        Me.ManagerName = source.ManagerName
        Me.CheckDeposit = source.CheckDeposit
        Me.CouponCount = source.CouponCount
        Me.TotalCoupon = source.TotalCoupon
        Me.CouponOverShort = source.CouponOverShort
        Me.ShiftNumber = source.ShiftNumber
        ' CashierID is the last field copied, matching the end of the Items list; new fields
        ' should be appended in all three places so the lists stay easy to compare line by line.
        Me.CashierID = source.CashierID
    End Sub

#End Region

End Class
