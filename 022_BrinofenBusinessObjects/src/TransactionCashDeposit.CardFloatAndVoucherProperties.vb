' Declares the overridable data properties of the partial TransactionCashDeposit entity, each
' backed by its own underscore-prefixed field. Every setter follows the same sequence. It compares
' the incoming value with the stored one through Object.Equals. Only when they differ does it
' store the value, call OnPropertyChanged with the property's name as a literal string, and set
' _items to Nothing. Getters return the field with no computation, so reads never raise
' notifications or touch _items. The properties do not read or update one another, so they can be
' set in any order; the only state they share is _items, which any real change discards.
Imports Brinofen.Configuration
Imports Brinofen.Common.Domain

Partial Public Class TransactionCashDeposit
	Inherits EntityBase


#Region "Section: 3"
#Region " Properties "


	''' <summary>
	''' Held as a Double. Object.Equals boxes both values and defers to Double.Equals, so the guard
	''' is exact binary equality. For example, a computed 0.1 + 0.2 (0.30000000000000004) replacing
	''' a stored 0.3 counts as a change and raises a notification.
	''' </summary>
	Public Overridable Property CardOther() As Double
		Get
			' Returns the field as stored, with no rounding or lazy computation, so reading any
			' property here is free of side effects.
			Return _cardOther
		End Get
		Set(ByVal Value As Double)
			' Reassigning the current value is a no-op: no event fires and _items keeps whatever
			' it holds. For Double, Double.Equals also treats NaN as equal to NaN, so writing NaN
			' twice raises only once, where the = operator would see every NaN as different.
			If Not Object.Equals(_cardOther, Value) Then
				' The field is written before the notification, so a handler that reads CardOther
				' back inside OnPropertyChanged already gets the new value.
				_cardOther = Value
				' The name is a literal string and must stay identical to the property name; after
				' a rename, a listener matching on the name would no longer recognise this change.
				OnPropertyChanged("CardOther")
				' _items is cleared only after the event is raised. A handler that reads _items
				' during the notification still sees the contents from before this change, and
				' only later readers find it Nothing.
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' Double.Equals treats 0.0 and -0.0 as equal. Replacing a stored 0 with a negative zero, such
	''' as the result of -1 * 0.0, is therefore ignored and no event fires.
	''' </summary>
	Public Overridable Property CardDebit() As Double
		Get
			Return _cardDebit
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_cardDebit, Value) Then
				_cardDebit = Value
				OnPropertyChanged("CardDebit")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' For String the guard is an ordinal, case-sensitive comparison, so changing "abc" to "ABC"
	''' counts as a change. Nothing and a zero-length string are also different values, so switching
	''' between them raises a notification and clears _items.
	''' </summary>
	Public Overridable Property BatchVisa() As String
		Get
			Return _batchVisa
		End Get
		Set(ByVal Value As String)
			' Nothing is trimmed or validated before the comparison. A value that differs only by
			' trailing spaces is stored exactly as given and counts as a change.
			If Not Object.Equals(_batchVisa, Value) Then
				_batchVisa = Value
				OnPropertyChanged("BatchVisa")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' Accepts Nothing, and the getter then hands Nothing back. Callers that invoke instance
	''' members such as Length on the result must allow for it.
	''' </summary>
	Public Overridable Property BatchMaster() As String
		Get
			Return _batchMaster
		End Get
		Set(ByVal Value As String)
			If Not Object.Equals(_batchMaster, Value) Then
				_batchMaster = Value
				OnPropertyChanged("BatchMaster")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' Each batch string is independent; setting one leaves the other batch fields untouched, yet
	''' any of them clears the shared _items.
	''' </summary>
	Public Overridable Property BatchAMEX() As String
		Get
			Return _batchAMEX
		End Get
		Set(ByVal Value As String)
			If Not Object.Equals(_batchAMEX, Value) Then
				_batchAMEX = Value
				OnPropertyChanged("BatchAMEX")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property BatchDiners() As String
		Get
			Return _batchDiners
		End Get
		Set(ByVal Value As String)
			If Not Object.Equals(_batchDiners, Value) Then
				_batchDiners = Value
				OnPropertyChanged("BatchDiners")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property BatchOther() As String
		Get
			Return _batchOther
		End Get
		Set(ByVal Value As String)
			If Not Object.Equals(_batchOther, Value) Then
				_batchOther = Value
				OnPropertyChanged("BatchOther")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property BatchDebit() As String
		Get
			Return _batchDebit
		End Get
		Set(ByVal Value As String)
			If Not Object.Equals(_batchDebit, Value) Then
				_batchDebit = Value
				OnPropertyChanged("BatchDebit")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' No range check is made: negative, zero and very large values are all stored as given.
	''' PositiveInfinity is accepted as well and compares equal to itself in the guard.
	''' </summary>
	Public Overridable Property Adjustment() As Double
		Get
			Return _adjustment
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_adjustment, Value) Then
				_adjustment = Value
				OnPropertyChanged("Adjustment")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' Free text of any length is stored unchanged. Two notes fields that differ only in case still
	''' count as different values.
	''' </summary>
	Public Overridable Property NotesPettycash() As String
		Get
			Return _notesPettycash
		End Get
		Set(ByVal Value As String)
			If Not Object.Equals(_notesPettycash, Value) Then
				_notesPettycash = Value
				OnPropertyChanged("NotesPettycash")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property NotesAdjustment() As String
		Get
			Return _notesAdjustment
		End Get
		Set(ByVal Value As String)
			If Not Object.Equals(_notesAdjustment, Value) Then
				_notesAdjustment = Value
				OnPropertyChanged("NotesAdjustment")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' Not derived from Adjustment or any other property in this class. It holds only what a caller
	''' assigns, so changing Adjustment leaves AdjustedCash as it was.
	''' </summary>
	Public Overridable Property AdjustedCash() As Double
		Get
			Return _adjustedCash
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_adjustedCash, Value) Then
				_adjustedCash = Value
				OnPropertyChanged("AdjustedCash")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' CashFloat2, TillFloat and ChangeFloat are separate stored Doubles with no total kept between
	''' them; any sum must be computed by the reader.
	''' </summary>
	Public Overridable Property CashFloat2() As Double
		Get
			Return _cashFloat2
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_cashFloat2, Value) Then
				_cashFloat2 = Value
				OnPropertyChanged("CashFloat2")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property OtherUnPaid() As Double
		Get
			Return _otherUnPaid
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_otherUnPaid, Value) Then
				_otherUnPaid = Value
				OnPropertyChanged("OtherUnPaid")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property TillFloat() As Double
		Get
			Return _tillFloat
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_tillFloat, Value) Then
				_tillFloat = Value
				OnPropertyChanged("TillFloat")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property ChangeFloat() As Double
		Get
			Return _changeFloat
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_changeFloat, Value) Then
				_changeFloat = Value
				OnPropertyChanged("ChangeFloat")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property ExplainVariance() As String
		Get
			Return _explainVariance
		End Get
		Set(ByVal Value As String)
			If Not Object.Equals(_explainVariance, Value) Then
				_explainVariance = Value
				OnPropertyChanged("ExplainVariance")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' Date values compare through DateTime.Equals, which looks only at ticks and ignores Kind.
	''' Assigning the same clock time with a different Kind, such as Utc over Local, counts as no
	''' change, and the stored Kind stays as before.
	''' </summary>
	Public Overridable Property OpenDate() As Date
		Get
			Return _openDate
		End Get
		Set(ByVal Value As Date)
			If Not Object.Equals(_openDate, Value) Then
				_openDate = Value
				OnPropertyChanged("OpenDate")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' No ordering against OpenDate is enforced, so a CloseDate earlier than OpenDate is stored as
	''' given.
	''' </summary>
	Public Overridable Property CloseDate() As Date
		Get
			Return _closeDate
		End Get
		Set(ByVal Value As Date)
			If Not Object.Equals(_closeDate, Value) Then
				_closeDate = Value
				OnPropertyChanged("CloseDate")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' The reference ID compares as a plain Long. This setter checks neither that it is positive
	''' nor that anything with that ID exists.
	''' </summary>
	Public Overridable Property RegisterCountRefID() As Long
		Get
			Return _registerCountRefID
		End Get
		Set(ByVal Value As Long)
			If Not Object.Equals(_registerCountRefID, Value) Then
				_registerCountRefID = Value
				OnPropertyChanged("RegisterCountRefID")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property FloatCountRefID() As Long
		Get
			Return _floatCountRefID
		End Get
		Set(ByVal Value As Long)
			If Not Object.Equals(_floatCountRefID, Value) Then
				_floatCountRefID = Value
				OnPropertyChanged("FloatCountRefID")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property TeamMemberUserID() As Long
		Get
			Return _teamMemberUserID
		End Get
		Set(ByVal Value As Long)
			If Not Object.Equals(_teamMemberUserID, Value) Then
				_teamMemberUserID = Value
				OnPropertyChanged("TeamMemberUserID")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property ManagerUserID() As Long
		Get
			Return _managerUserID
		End Get
		Set(ByVal Value As Long)
			If Not Object.Equals(_managerUserID, Value) Then
				_managerUserID = Value
				OnPropertyChanged("ManagerUserID")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' Kept as an Integer rather than a Boolean, and any Integer is accepted. Moving from 1 to 2
	''' raises a change just as 0 to 1 does.
	''' </summary>
	Public Overridable Property StatusVerificationLocked() As Integer
		Get
			Return _statusVerificationLocked
		End Get
		Set(ByVal Value As Integer)
			If Not Object.Equals(_statusVerificationLocked, Value) Then
				_statusVerificationLocked = Value
				OnPropertyChanged("StatusVerificationLocked")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property StatusVerificationAuthorised() As Integer
		Get
			Return _statusVerificationAuthorised
		End Get
		Set(ByVal Value As Integer)
			If Not Object.Equals(_statusVerificationAuthorised, Value) Then
				_statusVerificationAuthorised = Value
				OnPropertyChanged("StatusVerificationAuthorised")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' Stored independently of the card amounts above; nothing here keeps it in step with CardDebit
	''' or CardOther.
	''' </summary>
	Public Overridable Property EFTPOSOriginal() As Double
		Get
			Return _eFTPOSOriginal
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_eFTPOSOriginal, Value) Then
				_eFTPOSOriginal = Value
				OnPropertyChanged("EFTPOSOriginal")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property ClerkName() As String
		Get
			Return _clerkName
		End Get
		Set(ByVal Value As String)
			If Not Object.Equals(_clerkName, Value) Then
				_clerkName = Value
				OnPropertyChanged("ClerkName")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' Each DollarN property and its FDollarN counterpart use separate fields, so writing one never
	''' alters the other. Both are Doubles, so fractional counts are accepted without rounding.
	''' </summary>
	Public Overridable Property Dollar500() As Double
		Get
			Return _dollar500
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_dollar500, Value) Then
				_dollar500 = Value
				OnPropertyChanged("Dollar500")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property Dollar1000() As Double
		Get
			Return _dollar1000
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_dollar1000, Value) Then
				_dollar1000 = Value
				OnPropertyChanged("Dollar1000")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property FDollar500() As Double
		Get
			Return _fDollar500
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_fDollar500, Value) Then
				_fDollar500 = Value
				OnPropertyChanged("FDollar500")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property FDollar1000() As Double
		Get
			Return _fDollar1000
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_fDollar1000, Value) Then
				_fDollar1000 = Value
				OnPropertyChanged("FDollar1000")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property StartingFloatCountRefID() As Long
		Get
			Return _startingFloatCountRefID
		End Get
		Set(ByVal Value As Long)
			If Not Object.Equals(_startingFloatCountRefID, Value) Then
				_startingFloatCountRefID = Value
				OnPropertyChanged("StartingFloatCountRefID")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' The Half and Quarter pairs follow the same independent-field pattern as the whole-number
	''' pairs; no total across them is maintained.
	''' </summary>
	Public Overridable Property DollarHalf() As Double
		Get
			Return _dollarHalf
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_dollarHalf, Value) Then
				_dollarHalf = Value
				OnPropertyChanged("DollarHalf")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property FDollarHalf() As Double
		Get
			Return _fDollarHalf
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_fDollarHalf, Value) Then
				_fDollarHalf = Value
				OnPropertyChanged("FDollarHalf")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property DollarQuarter() As Double
		Get
			Return _dollarQuarter
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_dollarQuarter, Value) Then
				_dollarQuarter = Value
				OnPropertyChanged("DollarQuarter")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property FDollarQuarter() As Double
		Get
			Return _fDollarQuarter
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_fDollarQuarter, Value) Then
				_fDollarQuarter = Value
				OnPropertyChanged("FDollarQuarter")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property Dollar2000() As Double
		Get
			Return _dollar2000
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_dollar2000, Value) Then
				_dollar2000 = Value
				OnPropertyChanged("Dollar2000")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property FDollar2000() As Double
		Get
			Return _fDollar2000
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_fDollar2000, Value) Then
				_fDollar2000 = Value
				OnPropertyChanged("FDollar2000")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property Dollar5000() As Double
		Get
			Return _dollar5000
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_dollar5000, Value) Then
				_dollar5000 = Value
				OnPropertyChanged("Dollar5000")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property FDollar5000() As Double
		Get
			Return _fDollar5000
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_fDollar5000, Value) Then
				_fDollar5000 = Value
				OnPropertyChanged("FDollar5000")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property Dollar10000() As Double
		Get
			Return _dollar10000
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_dollar10000, Value) Then
				_dollar10000 = Value
				OnPropertyChanged("Dollar10000")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property FDollar10000() As Double
		Get
			Return _fDollar10000
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_fDollar10000, Value) Then
				_fDollar10000 = Value
				OnPropertyChanged("FDollar10000")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property Dollar20000() As Double
		Get
			Return _dollar20000
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_dollar20000, Value) Then
				_dollar20000 = Value
				OnPropertyChanged("Dollar20000")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property FDollar20000() As Double
		Get
			Return _fDollar20000
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_fDollar20000, Value) Then
				_fDollar20000 = Value
				OnPropertyChanged("FDollar20000")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property Dollar50000() As Double
		Get
			Return _dollar50000
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_dollar50000, Value) Then
				_dollar50000 = Value
				OnPropertyChanged("Dollar50000")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property FDollar50000() As Double
		Get
			Return _fDollar50000
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_fDollar50000, Value) Then
				_fDollar50000 = Value
				OnPropertyChanged("FDollar50000")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property Dollar100000() As Double
		Get
			Return _dollar100000
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_dollar100000, Value) Then
				_dollar100000 = Value
				OnPropertyChanged("Dollar100000")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property FDollar100000() As Double
		Get
			Return _fDollar100000
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_fDollar100000, Value) Then
				_fDollar100000 = Value
				OnPropertyChanged("FDollar100000")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property Dollar200000() As Double
		Get
			Return _dollar200000
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_dollar200000, Value) Then
				_dollar200000 = Value
				OnPropertyChanged("Dollar200000")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property FDollar200000() As Double
		Get
			Return _fDollar200000
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_fDollar200000, Value) Then
				_fDollar200000 = Value
				OnPropertyChanged("FDollar200000")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property Dollar500000() As Double
		Get
			Return _dollar500000
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_dollar500000, Value) Then
				_dollar500000 = Value
				OnPropertyChanged("Dollar500000")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property FDollar500000() As Double
		Get
			Return _fDollar500000
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_fDollar500000, Value) Then
				_fDollar500000 = Value
				OnPropertyChanged("FDollar500000")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' A Long identifier with no validation. Assigning the same ID again raises nothing and leaves
	''' _items intact.
	''' </summary>
	Public Overridable Property POSShiftID() As Long
		Get
			Return _pOSShiftID
		End Get
		Set(ByVal Value As Long)
			If Not Object.Equals(_pOSShiftID, Value) Then
				_pOSShiftID = Value
				OnPropertyChanged("POSShiftID")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' Still a Double, while the amounts that follow are mostly Decimal. Combining the two in
	''' arithmetic needs an explicit conversion in VB, and CDec of a Double keeps at most 15
	''' significant digits.
	''' </summary>
	Public Overridable Property Accounts() As Double
		Get
			Return _accounts
		End Get
		Set(ByVal Value As Double)
			If Not Object.Equals(_accounts, Value) Then
				_accounts = Value
				OnPropertyChanged("Accounts")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' Decimal.Equals compares numeric value, not scale. Assigning 1.00 over a stored 1.0 therefore
	''' counts as no change, and the stored value keeps its original scale, which shows when it is
	''' later formatted with ToString.
	''' </summary>
	Public Overridable Property CashOut() As Decimal
		Get
			Return _cashOut
		End Get
		Set(ByVal Value As Decimal)
			If Not Object.Equals(_cashOut, Value) Then
				_cashOut = Value
				OnPropertyChanged("CashOut")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property GiftCertificateSold() As Decimal
		Get
			Return _giftCertificateSold
		End Get
		Set(ByVal Value As Decimal)
			If Not Object.Equals(_giftCertificateSold, Value) Then
				_giftCertificateSold = Value
				OnPropertyChanged("GiftCertificateSold")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property GiftCertificateRedeemed() As Decimal
		Get
			Return _giftCertificateRedeemed
		End Get
		Set(ByVal Value As Decimal)
			If Not Object.Equals(_giftCertificateRedeemed, Value) Then
				_giftCertificateRedeemed = Value
				OnPropertyChanged("GiftCertificateRedeemed")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' Kept apart from GiftCertificateSold; neither setter copies to, subtracts from or compares
	''' with the other.
	''' </summary>
	Public Overridable Property GiftCertificateSoldPolled() As Decimal
		Get
			Return _giftCertificateSoldPolled
		End Get
		Set(ByVal Value As Decimal)
			If Not Object.Equals(_giftCertificateSoldPolled, Value) Then
				_giftCertificateSoldPolled = Value
				OnPropertyChanged("GiftCertificateSoldPolled")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property GiftCertificateRedeemedPolled() As Decimal
		Get
			Return _giftCertificateRedeemedPolled
		End Get
		Set(ByVal Value As Decimal)
			If Not Object.Equals(_giftCertificateRedeemedPolled, Value) Then
				_giftCertificateRedeemedPolled = Value
				OnPropertyChanged("GiftCertificateRedeemedPolled")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' Free text stored as given, including Nothing. Case differences alone are enough to raise a
	''' change.
	''' </summary>
	Public Overridable Property BankingEnvelope() As String
		Get
			Return _bankingEnvelope
		End Get
		Set(ByVal Value As String)
			If Not Object.Equals(_bankingEnvelope, Value) Then
				_bankingEnvelope = Value
				OnPropertyChanged("BankingEnvelope")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' VoucherCheques, VouchersPolled, ChequesPolled and VoucherChequesPolled are stored
	''' separately. No setter here checks that one equals the sum of others.
	''' </summary>
	Public Overridable Property VoucherCheques() As Decimal
		Get
			Return _voucherCheques
		End Get
		Set(ByVal Value As Decimal)
			If Not Object.Equals(_voucherCheques, Value) Then
				_voucherCheques = Value
				OnPropertyChanged("VoucherCheques")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property VouchersPolled() As Decimal
		Get
			Return _vouchersPolled
		End Get
		Set(ByVal Value As Decimal)
			If Not Object.Equals(_vouchersPolled, Value) Then
				_vouchersPolled = Value
				OnPropertyChanged("VouchersPolled")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property ChequesPolled() As Decimal
		Get
			Return _chequesPolled
		End Get
		Set(ByVal Value As Decimal)
			If Not Object.Equals(_chequesPolled, Value) Then
				_chequesPolled = Value
				OnPropertyChanged("ChequesPolled")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property VoucherChequesPolled() As Decimal
		Get
			Return _voucherChequesPolled
		End Get
		Set(ByVal Value As Decimal)
			If Not Object.Equals(_voucherChequesPolled, Value) Then
				_voucherChequesPolled = Value
				OnPropertyChanged("VoucherChequesPolled")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' Decimal, whereas TillFloat and ChangeFloat are Double. Comparing them elsewhere means
	''' converting one side, and 0.1 as a Double becomes exactly 0.1 only after CDec rounds it to 15
	''' significant digits.
	''' </summary>
	Public Overridable Property ClosingFloat() As Decimal
		Get
			Return _closingFloat
		End Get
		Set(ByVal Value As Decimal)
			If Not Object.Equals(_closingFloat, Value) Then
				_closingFloat = Value
				OnPropertyChanged("ClosingFloat")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' Any Integer is accepted, including zero and negatives, with no check against other float
	''' properties.
	''' </summary>
	Public Overridable Property FloatNumber() As Integer
		Get
			Return _floatNumber
		End Get
		Set(ByVal Value As Integer)
			If Not Object.Equals(_floatNumber, Value) Then
				_floatNumber = Value
				OnPropertyChanged("FloatNumber")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property CashOutPolled() As Decimal
		Get
			Return _cashOutPolled
		End Get
		Set(ByVal Value As Decimal)
			If Not Object.Equals(_cashOutPolled, Value) Then
				_cashOutPolled = Value
				OnPropertyChanged("CashOutPolled")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' Stored independently of TeamMemberUserID and ManagerUserID. Nothing here stops the same user
	''' ID from being written into more than one of them.
	''' </summary>
	Public Overridable Property WitnessUserID() As Long
		Get
			Return _witnessUserID
		End Get
		Set(ByVal Value As Long)
			If Not Object.Equals(_witnessUserID, Value) Then
				_witnessUserID = Value
				OnPropertyChanged("WitnessUserID")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property Deposit() As Decimal
		Get
			Return _deposit
		End Get
		Set(ByVal Value As Decimal)
			If Not Object.Equals(_deposit, Value) Then
				_deposit = Value
				OnPropertyChanged("Deposit")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' Nothing in this class copies Deposit into PreviousDeposit; each changes only through its own
	''' setter.
	''' </summary>
	Public Overridable Property PreviousDeposit() As Decimal
		Get
			Return _previousDeposit
		End Get
		Set(ByVal Value As Decimal)
			If Not Object.Equals(_previousDeposit, Value) Then
				_previousDeposit = Value
				OnPropertyChanged("PreviousDeposit")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property LoyaltyCard() As Decimal
		Get
			Return _loyaltyCard
		End Get
		Set(ByVal Value As Decimal)
			If Not Object.Equals(_loyaltyCard, Value) Then
				_loyaltyCard = Value
				OnPropertyChanged("LoyaltyCard")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property NonSales() As Decimal
		Get
			Return _nonSales
		End Get
		Set(ByVal Value As Decimal)
			If Not Object.Equals(_nonSales, Value) Then
				_nonSales = Value
				OnPropertyChanged("NonSales")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property PaidIn() As Decimal
		Get
			Return _paidIn
		End Get
		Set(ByVal Value As Decimal)
			If Not Object.Equals(_paidIn, Value) Then
				_paidIn = Value
				OnPropertyChanged("PaidIn")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property LinkedTotalBanking() As Decimal
		Get
			Return _linkedTotalBanking
		End Get
		Set(ByVal Value As Decimal)
			If Not Object.Equals(_linkedTotalBanking, Value) Then
				_linkedTotalBanking = Value
				OnPropertyChanged("LinkedTotalBanking")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' Boolean values compare as plain True or False. Setting True twice raises one notification
	''' and clears _items once.
	''' </summary>
	Public Overridable Property ManagerAuthorisationOverride() As Boolean
		Get
			Return _managerAuthorisationOverride
		End Get
		Set(ByVal Value As Boolean)
			If Not Object.Equals(_managerAuthorisationOverride, Value) Then
				_managerAuthorisationOverride = Value
				OnPropertyChanged("ManagerAuthorisationOverride")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property ManagerVerificationAuthorisationOverride() As Boolean
		Get
			Return _managerVerificationAuthorisationOverride
		End Get
		Set(ByVal Value As Boolean)
			If Not Object.Equals(_managerVerificationAuthorisationOverride, Value) Then
				_managerVerificationAuthorisationOverride = Value
				OnPropertyChanged("ManagerVerificationAuthorisationOverride")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property VouchersSales() As Decimal
		Get
			Return _vouchersSales
		End Get
		Set(ByVal Value As Decimal)
			If Not Object.Equals(_vouchersSales, Value) Then
				_vouchersSales = Value
				OnPropertyChanged("VouchersSales")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property VouchersOver() As Decimal
		Get
			Return _vouchersOver
		End Get
		Set(ByVal Value As Decimal)
			If Not Object.Equals(_vouchersOver, Value) Then
				_vouchersOver = Value
				OnPropertyChanged("VouchersOver")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' Held apart from TeamMemberUserID. Changing the ID does not refresh this name, so the two can
	''' disagree until a caller sets both.
	''' </summary>
	Public Overridable Property TeamMemberName() As String
		Get
			Return _teamMemberName
		End Get
		Set(ByVal Value As String)
			If Not Object.Equals(_teamMemberName, Value) Then
				_teamMemberName = Value
				OnPropertyChanged("TeamMemberName")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property ManagerName() As String
		Get
			Return _managerName
		End Get
		Set(ByVal Value As String)
			If Not Object.Equals(_managerName, Value) Then
				_managerName = Value
				OnPropertyChanged("ManagerName")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property CheckDeposit() As Decimal
		Get
			Return _checkDeposit
		End Get
		Set(ByVal Value As Decimal)
			If Not Object.Equals(_checkDeposit, Value) Then
				_checkDeposit = Value
				OnPropertyChanged("CheckDeposit")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' Declared as Decimal, so a fractional count such as 2.5 is stored without rounding or
	''' rejection.
	''' </summary>
	Public Overridable Property CouponCount() As Decimal
		Get
			Return _couponCount
		End Get
		Set(ByVal Value As Decimal)
			If Not Object.Equals(_couponCount, Value) Then
				_couponCount = Value
				OnPropertyChanged("CouponCount")
				_items = Nothing
			End If
		End Set
	End Property

	''' <summary>
	''' Not computed from CouponCount. It holds only the amount assigned, so setting CouponCount
	''' leaves TotalCoupon unchanged.
	''' </summary>
	Public Overridable Property TotalCoupon() As Decimal
		Get
			Return _totalCoupon
		End Get
		Set(ByVal Value As Decimal)
			If Not Object.Equals(_totalCoupon, Value) Then
				_totalCoupon = Value
				OnPropertyChanged("TotalCoupon")
				' Like every setter here, this one clears _items after a real change. Whatever
				' order the properties are set in, _items is Nothing after the last one that
				' actually changed.
				_items = Nothing
			End If
		End Set
	End Property

#End Region
#End Region

End Class
