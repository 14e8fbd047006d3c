' Represents one banking deposit as a serializable entity with 32 stored values covering amounts,
' IDs, bag and receipt references, authorisation and dispatch details. Instances are filled from
' constructor arguments, from named columns of an IDataReader, from an IDictionary, or by copying
' another BankingDeposit through its setters. Each setter stores a value only when it differs from
' the current one. It then calls OnPropertyChanged with the property name and clears the cached
' _items map, which Items rebuilds on its next read. Empty hands out one shared sentinel instance,
' and PropertyInformation reflects the same 32 properties in the same order as the Items keys.
#Region " Imports "

Imports RENVATEC.Utilities
Imports System.Xml.Serialization
Imports Brinofen.Common.Domain
Imports System.Reflection


#End Region

#Region " BankingDeposit Object "
''' <summary>
''' Marked Serializable, so formatters that honour this attribute write every instance field,
''' including the _items cache when it has been built; the Shared _empty instance is not part of any
''' instance's serialized state.
''' </summary>
<Serializable()> _
Public Class BankingDeposit
	Inherits EntityBase

#Region " Member Variables "

	''' <summary>
	''' Every backing field carries DebuggerBrowsable Never, so debugger windows show the public
	''' properties rather than the raw fields, while the fields hold the actual state the properties
	''' wrap.
	''' </summary>
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _bankingDepositID As Long
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _bankingID As Long
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _collected As Boolean
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _amountCollected As Decimal
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _variance As Decimal
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _amountDeposit As Decimal = Nothing
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _autoBillAmount As Decimal = Nothing
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _manualCashAmount As Decimal = Nothing
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _manualCheckAmount As Decimal = Nothing
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _amountExpected As Decimal
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _transactionDate As Date
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _hOConfirmedByUserID As Long
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _entityID As Long
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _bagNo As String
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _lost As Boolean
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _receiptNo As String
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _dateAuthorised As Date
	''' <summary>
	''' Starts False explicitly, which is also the Boolean default, so a parameterless instance and
	''' Empty agree on this flag.
	''' </summary>
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _excludeFromBanking As Boolean = False
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _hOWitnessedByUserID As Long
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _depositManagerID As Long
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _depositWitnessID As Long
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _depositManager As String
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _depositWitnessName As String
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _dispatched As Boolean
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _dispatchedRefNum As String
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _dispatchedWitnessUserName As String
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _dispatchedUserName As String
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _dispatchLost As Boolean
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _dispatchDate As Date
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _createDate As Date
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _dispatchTime As Date
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _alternateBagNo As String
	''' <summary>
	''' Backing store for Empty; being Shared, it is built once on first access and the same object
	''' is returned to every caller afterwards.
	''' </summary>
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private Shared _empty As BankingDeposit
	''' <summary>
	''' Computed on each read from the two manual amounts rather than stored; for example 150.25
	''' cash plus 49.75 check returns 200.00. It has no setter and raises no notification of its
	''' own, and it is absent from Items and PropertyInformation, so code that walks those lists
	''' never sees it.
	''' </summary>
	Public ReadOnly Property TotalManualAmount() As Decimal
		Get
			Return ManualCashAmount + ManualCheckAmount
		End Get

	End Property

#End Region

#Region " Properties "

	Public Overridable Property BankingDepositID() As Long
		Get
			Return _bankingDepositID
		End Get
		Set(ByVal value As Long)
			' Long is a value type, so CObj boxes it and a boxed value is never Nothing; the
			' Nothing checks are therefore always false and the test reduces to Not
			' _bankingDepositID.Equals(value), so assigning the same ID again does nothing. On a
			' real change the field is stored before the notification, so anything reading the
			' property during OnPropertyChanged sees the new value.
			If (CObj(_bankingDepositID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _bankingDepositID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_bankingDepositID) IsNot Nothing)) Then
				_bankingDepositID = value
				OnPropertyChanged("BankingDepositID")
				' Clearing the whole cache rather than updating one entry means the next Items
				' read rebuilds all 32 entries from the current fields.
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property BankingID() As Long
		Get
			Return _bankingID
		End Get
		Set(ByVal value As Long)
			If (CObj(_bankingID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _bankingID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_bankingID) IsNot Nothing)) Then
				_bankingID = value
				OnPropertyChanged("BankingID")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property Collected() As Boolean
		Get
			Return _collected
		End Get
		Set(ByVal value As Boolean)
			If (CObj(_collected) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _collected.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_collected) IsNot Nothing)) Then
				_collected = value
				OnPropertyChanged("Collected")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property AmountCollected() As Decimal
		Get
			Return _amountCollected
		End Get
		Set(ByVal value As Decimal)
			' Decimal.Equals compares numeric value, so replacing 5.0 with 5.00 counts as no
			' change: nothing is notified, Items stays cached, and the stored scale remains that
			' of the old value.
			If (CObj(_amountCollected) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _amountCollected.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_amountCollected) IsNot Nothing)) Then
				_amountCollected = value
				OnPropertyChanged("AmountCollected")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property Variance() As Decimal
		Get
			Return _variance
		End Get
		Set(ByVal value As Decimal)
			' Nothing here recomputes Variance from AmountCollected or AmountExpected, so it only
			' changes when it is set directly or supplied by a constructor.
			If (CObj(_variance) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _variance.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_variance) IsNot Nothing)) Then
				_variance = value
				OnPropertyChanged("Variance")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property AmountDeposit() As Decimal
		Get
			Return _amountDeposit
		End Get
		Set(ByVal value As Decimal)
			If (CObj(_amountDeposit) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _amountDeposit.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_amountDeposit) IsNot Nothing)) Then
				_amountDeposit = value
				OnPropertyChanged("AmountDeposit")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property AutoBillAmount() As Decimal
		Get
			Return _autoBillAmount
		End Get
		Set(ByVal value As Decimal)
			If (CObj(_autoBillAmount) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _autoBillAmount.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_autoBillAmount) IsNot Nothing)) Then
				_autoBillAmount = value
				OnPropertyChanged("AutoBillAmount")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property ManualCashAmount() As Decimal
		Get
			Return _manualCashAmount
		End Get
		Set(ByVal value As Decimal)
			' Changing this amount also changes TotalManualAmount, but only the name
			' ManualCashAmount is announced; a listener bound to TotalManualAmount has to react to
			' this name or to ManualCheckAmount.
			If (CObj(_manualCashAmount) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _manualCashAmount.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_manualCashAmount) IsNot Nothing)) Then
				_manualCashAmount = value
				OnPropertyChanged("ManualCashAmount")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property ManualCheckAmount() As Decimal
		Get
			Return _manualCheckAmount
		End Get
		Set(ByVal value As Decimal)
			' Same relation to TotalManualAmount as ManualCashAmount: only this property's own
			' name is passed to OnPropertyChanged.
			If (CObj(_manualCheckAmount) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _manualCheckAmount.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_manualCheckAmount) IsNot Nothing)) Then
				_manualCheckAmount = value
				OnPropertyChanged("ManualCheckAmount")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property AmountExpected() As Decimal
		Get
			Return _amountExpected
		End Get
		Set(ByVal value As Decimal)
			If (CObj(_amountExpected) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _amountExpected.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_amountExpected) IsNot Nothing)) Then
				_amountExpected = value
				OnPropertyChanged("AmountExpected")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property TransactionDate() As Date
		Get
			Return _transactionDate
		End Get
		Set(ByVal value As Date)
			' Date.Equals compares ticks only, so two values for the same instant that differ only
			' in Kind count as equal and leave the field unchanged.
			If (CObj(_transactionDate) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _transactionDate.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_transactionDate) IsNot Nothing)) Then
				_transactionDate = value
				OnPropertyChanged("TransactionDate")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property HOConfirmedByUserID() As Long
		Get
			Return _hOConfirmedByUserID
		End Get
		Set(ByVal value As Long)
			If (CObj(_hOConfirmedByUserID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _hOConfirmedByUserID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_hOConfirmedByUserID) IsNot Nothing)) Then
				_hOConfirmedByUserID = value
				OnPropertyChanged("HOConfirmedByUserID")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property EntityID() As Long
		Get
			Return _entityID
		End Get
		Set(ByVal value As Long)
			If (CObj(_entityID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _entityID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_entityID) IsNot Nothing)) Then
				_entityID = value
				OnPropertyChanged("EntityID")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property BagNo() As String
		Get
			Return _bagNo
		End Get
		Set(ByVal value As String)
			' For strings the Nothing checks take effect. The clauses cover Nothing to text, text
			' to different text, and text to Nothing. OrElse short-circuits, so _bagNo.Equals runs
			' only when both sides are non-Nothing. String.Equals is ordinal and case-sensitive,
			' so bag123 to BAG123 is a change, and String.Empty versus Nothing also counts as a
			' change.
			If (_bagNo Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _bagNo.Equals(value)) OrElse (value Is Nothing AndAlso _bagNo IsNot Nothing)) Then
				_bagNo = value
				OnPropertyChanged("BagNo")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property Lost() As Boolean
		Get
			Return _lost
		End Get
		Set(ByVal value As Boolean)
			If (CObj(_lost) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _lost.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_lost) IsNot Nothing)) Then
				_lost = value
				OnPropertyChanged("Lost")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property ReceiptNo() As String
		Get
			Return _receiptNo
		End Get
		Set(ByVal value As String)
			If (_receiptNo Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _receiptNo.Equals(value)) OrElse (value Is Nothing AndAlso _receiptNo IsNot Nothing)) Then
				_receiptNo = value
				OnPropertyChanged("ReceiptNo")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property DateAuthorised() As Date
		Get
			Return _dateAuthorised
		End Get
		Set(ByVal value As Date)
			' A plain New() leaves this at Date's default, whereas Empty and the reader and
			' dictionary constructors use MxConstants.DATETIME_NULL, so tests for an unset date
			' need to match how the instance was built.
			If (CObj(_dateAuthorised) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _dateAuthorised.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_dateAuthorised) IsNot Nothing)) Then
				_dateAuthorised = value
				OnPropertyChanged("DateAuthorised")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property ExcludeFromBanking() As Boolean
		Get
			Return _excludeFromBanking
		End Get
		Set(ByVal value As Boolean)
			If (CObj(_excludeFromBanking) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _excludeFromBanking.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_excludeFromBanking) IsNot Nothing)) Then
				_excludeFromBanking = value
				OnPropertyChanged("ExcludeFromBanking")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property HOWitnessedByUserID() As Long
		Get
			Return _hOWitnessedByUserID
		End Get
		Set(ByVal value As Long)
			If (CObj(_hOWitnessedByUserID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _hOWitnessedByUserID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_hOWitnessedByUserID) IsNot Nothing)) Then
				_hOWitnessedByUserID = value
				OnPropertyChanged("HOWitnessedByUserID")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property DepositManagerID() As Long
		Get
			Return _depositManagerID
		End Get
		Set(ByVal value As Long)
			If (CObj(_depositManagerID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _depositManagerID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_depositManagerID) IsNot Nothing)) Then
				_depositManagerID = value
				OnPropertyChanged("DepositManagerID")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property DepositWitnessID() As Long
		Get
			Return _depositWitnessID
		End Get
		Set(ByVal value As Long)
			If (CObj(_depositWitnessID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _depositWitnessID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_depositWitnessID) IsNot Nothing)) Then
				_depositWitnessID = value
				OnPropertyChanged("DepositWitnessID")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property DepositManager() As String
		Get
			Return _depositManager
		End Get
		Set(ByVal value As String)
			' The manager's name and DepositManagerID are separate properties with no link kept
			' between them; changing one leaves the other as it was.
			If (_depositManager Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _depositManager.Equals(value)) OrElse (value Is Nothing AndAlso _depositManager IsNot Nothing)) Then
				_depositManager = value
				OnPropertyChanged("DepositManager")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property DepositWitnessName() As String
		Get
			Return _depositWitnessName
		End Get
		Set(ByVal value As String)
			If (_depositWitnessName Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _depositWitnessName.Equals(value)) OrElse (value Is Nothing AndAlso _depositWitnessName IsNot Nothing)) Then
				_depositWitnessName = value
				OnPropertyChanged("DepositWitnessName")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property Dispatched() As Boolean
		Get
			Return _dispatched
		End Get
		Set(ByVal value As Boolean)
			' Setting Dispatched does not touch DispatchDate, DispatchTime or DispatchedRefNum;
			' each of those changes only through its own setter or a constructor.
			If (CObj(_dispatched) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _dispatched.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_dispatched) IsNot Nothing)) Then
				_dispatched = value
				OnPropertyChanged("Dispatched")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property DispatchedRefNum() As String
		Get
			Return _dispatchedRefNum
		End Get
		Set(ByVal value As String)
			If (_dispatchedRefNum Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _dispatchedRefNum.Equals(value)) OrElse (value Is Nothing AndAlso _dispatchedRefNum IsNot Nothing)) Then
				_dispatchedRefNum = value
				OnPropertyChanged("DispatchedRefNum")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property DispatchedWitnessUserName() As String
		Get
			Return _dispatchedWitnessUserName
		End Get
		Set(ByVal value As String)
			If (_dispatchedWitnessUserName Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _dispatchedWitnessUserName.Equals(value)) OrElse (value Is Nothing AndAlso _dispatchedWitnessUserName IsNot Nothing)) Then
				_dispatchedWitnessUserName = value
				OnPropertyChanged("DispatchedWitnessUserName")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property DispatchedUserName() As String
		Get
			Return _dispatchedUserName
		End Get
		Set(ByVal value As String)
			If (_dispatchedUserName Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _dispatchedUserName.Equals(value)) OrElse (value Is Nothing AndAlso _dispatchedUserName IsNot Nothing)) Then
				_dispatchedUserName = value
				OnPropertyChanged("DispatchedUserName")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property DispatchLost() As Boolean
		Get
			Return _dispatchLost
		End Get
		Set(ByVal value As Boolean)
			' Lost and DispatchLost are independent flags; setting one leaves the other unchanged.
			If (CObj(_dispatchLost) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _dispatchLost.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_dispatchLost) IsNot Nothing)) Then
				_dispatchLost = value
				OnPropertyChanged("DispatchLost")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property DispatchDate() As Date
		Get
			Return _dispatchDate
		End Get
		Set(ByVal value As Date)
			If (CObj(_dispatchDate) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _dispatchDate.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_dispatchDate) IsNot Nothing)) Then
				_dispatchDate = value
				OnPropertyChanged("DispatchDate")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property CreateDate() As Date
		Get
			Return _createDate
		End Get
		Set(ByVal value As Date)
			If (CObj(_createDate) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _createDate.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_createDate) IsNot Nothing)) Then
				_createDate = value
				OnPropertyChanged("CreateDate")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property DispatchTime() As Date
		Get
			Return _dispatchTime
		End Get
		Set(ByVal value As Date)
			' DispatchDate and DispatchTime are separate Date fields, each compared in full by
			' Date.Equals, so a change to only the time part of either one still counts as a
			' change.
			If (CObj(_dispatchTime) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _dispatchTime.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_dispatchTime) IsNot Nothing)) Then
				_dispatchTime = value
				OnPropertyChanged("DispatchTime")
				_items = Nothing
			End If
		End Set
	End Property

	Public Overridable Property AlternateBagNo() As String
		Get
			Return _alternateBagNo
		End Get
		Set(ByVal value As String)
			If (_alternateBagNo Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _alternateBagNo.Equals(value)) OrElse (value Is Nothing AndAlso _alternateBagNo IsNot Nothing)) Then
				_alternateBagNo = value
				OnPropertyChanged("AlternateBagNo")
				_items = Nothing
			End If
		End Set
	End Property

#End Region

	''' <summary>
	''' Leaves every field at its type default (0, False, Nothing, Date's default), which differs
	''' from the sentinels Empty uses for IDs, some amounts, dates and strings.
	''' </summary>
	Public Sub New()
	End Sub
	''' <summary>
	''' Assigns all 32 fields directly, so no change notification is raised, and _items, still
	''' Nothing on a new instance, needs no clearing. The parameter order follows the field order,
	''' so two arguments of the same type passed in swapped positions, such as two Long IDs, still
	''' compile.
	''' </summary>
	Public Sub New(ByVal bankingDepositID As Long, ByVal bankingID As Long, ByVal collected As Boolean, ByVal amountCollected As Decimal, ByVal variance As Decimal, ByVal amountDeposit As Decimal, ByVal autoBillAmount As Decimal, ByVal manualCashAmount As Decimal, ByVal manualCheckAmount As Decimal, ByVal amountExpected As Decimal, ByVal transactionDate As Date, ByVal hOConfirmedByUserID As Long, ByVal entityID As Long, ByVal bagNo As String, ByVal lost As Boolean, ByVal receiptNo As String, ByVal dateAuthorised As Date, ByVal excludeFromBanking As Boolean, ByVal hOWitnessedByUserID As Long, ByVal depositManagerID As Long, ByVal depositWitnessID As Long, ByVal depositManager As String, ByVal depositWitnessName As String, ByVal dispatched As Boolean, ByVal dispatchedRefNum As String, ByVal dispatchedWitnessUserName As String, ByVal dispatchedUserName As String, ByVal dispatchLost As Boolean, ByVal dispatchDate As Date, ByVal createDate As Date, ByVal dispatchTime As Date, ByVal alternateBagNo As String)
		_bankingDepositID = bankingDepositID
		_bankingID = bankingID
		_collected = collected
		_amountCollected = amountCollected
		_variance = variance
		_amountDeposit = amountDeposit
		_autoBillAmount = autoBillAmount
		_manualCashAmount = manualCashAmount
		_manualCheckAmount = manualCheckAmount
		_amountExpected = amountExpected
		_transactionDate = transactionDate
		_hOConfirmedByUserID = hOConfirmedByUserID
		_entityID = entityID
		_bagNo = bagNo
		_lost = lost
		_receiptNo = receiptNo
		_dateAuthorised = dateAuthorised
		_excludeFromBanking = excludeFromBanking
		_hOWitnessedByUserID = hOWitnessedByUserID
		_depositManagerID = depositManagerID
		_depositWitnessID = depositWitnessID
		_depositManager = depositManager
		_depositWitnessName = depositWitnessName
		_dispatched = dispatched
		_dispatchedRefNum = dispatchedRefNum
		_dispatchedWitnessUserName = dispatchedWitnessUserName
		_dispatchedUserName = dispatchedUserName
		_dispatchLost = dispatchLost
		_dispatchDate = dispatchDate
		_createDate = createDate
		_dispatchTime = dispatchTime
		_alternateBagNo = alternateBagNo
	End Sub
	''' <summary>
	''' Always passes True, so the reader is closed after this one record is read; the two-argument
	''' form keeps it open for reading further rows.
	''' </summary>
	Public Sub New(ByVal reader As IDataReader)
		Me.New(reader, True)
	End Sub
	Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
		' Each field is read by its column name through DataHelper with a per-field sentinel as
		' the third argument. IDs use Long.MinValue and dates use MxConstants.DATETIME_NULL.
		' AmountCollected, Variance and AmountExpected use Decimal.MinValue, while the other four
		' amounts use 0D. Booleans use Nothing (False), and strings also use Nothing.
		_bankingDepositID = Common.Data.DataHelper.TryGetValueFromReader(Of Long)(reader, "BankingDepositID", Long.MinValue)
		_bankingID = Common.Data.DataHelper.TryGetValueFromReader(Of Long)(reader, "BankingID", Long.MinValue)
		_collected = Common.Data.DataHelper.TryGetValueFromReader(Of Boolean)(reader, "Collected", Nothing)
		' Using Decimal.MinValue rather than 0D here keeps a stored zero distinguishable from the
		' sentinel, whereas the four amounts below use 0D, so TotalManualAmount adds up to 0 when
		' both manual amounts take their sentinel.
		_amountCollected = Common.Data.DataHelper.TryGetValueFromReader(Of Decimal)(reader, "AmountCollected", Decimal.MinValue)
		_variance = Common.Data.DataHelper.TryGetValueFromReader(Of Decimal)(reader, "Variance", Decimal.MinValue)
		_amountDeposit = Common.Data.DataHelper.TryGetValueFromReader(Of Decimal)(reader, "AmountDeposit", 0D)
		_autoBillAmount = Common.Data.DataHelper.TryGetValueFromReader(Of Decimal)(reader, "AutoBillAmount", 0D)
		_manualCashAmount = Common.Data.DataHelper.TryGetValueFromReader(Of Decimal)(reader, "ManualCashAmount", 0D)
		_manualCheckAmount = Common.Data.DataHelper.TryGetValueFromReader(Of Decimal)(reader, "ManualCheckAmount", 0D)
		_amountExpected = Common.Data.DataHelper.TryGetValueFromReader(Of Decimal)(reader, "AmountExpected", Decimal.MinValue)
		_transactionDate = Common.Data.DataHelper.TryGetValueFromReader(Of Date)(reader, "TransactionDate", MxConstants.DATETIME_NULL)
		_hOConfirmedByUserID = Common.Data.DataHelper.TryGetValueFromReader(Of Long)(reader, "HOConfirmedByUserID", Long.MinValue)
		_entityID = Common.Data.DataHelper.TryGetValueFromReader(Of Long)(reader, "EntityID", Long.MinValue)
		' Strings use Nothing here but String.Empty in the dictionary constructor and in Empty, so
		' string checks on reader-built instances need to allow for Nothing.
		_bagNo = Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "BagNo", Nothing)
		_lost = Common.Data.DataHelper.TryGetValueFromReader(Of Boolean)(reader, "Lost", Nothing)
		_receiptNo = Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "ReceiptNo", Nothing)
		_dateAuthorised = Common.Data.DataHelper.TryGetValueFromReader(Of Date)(reader, "DateAuthorised", MxConstants.DATETIME_NULL)
		_excludeFromBanking = Common.Data.DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ExcludeFromBanking", Nothing)
		_hOWitnessedByUserID = Common.Data.DataHelper.TryGetValueFromReader(Of Long)(reader, "HOWitnessedByUserID", Long.MinValue)
		_depositManagerID = Common.Data.DataHelper.TryGetValueFromReader(Of Long)(reader, "DepositManagerID", Long.MinValue)
		_depositWitnessID = Common.Data.DataHelper.TryGetValueFromReader(Of Long)(reader, "DepositWitnessID", Long.MinValue)
		_depositManager = Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "DepositManager", Nothing)
		_depositWitnessName = Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "DepositWitnessName", Nothing)
		_dispatched = Common.Data.DataHelper.TryGetValueFromReader(Of Boolean)(reader, "Dispatched", Nothing)
		_dispatchedRefNum = Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "DispatchedRefNum", Nothing)
		_dispatchedWitnessUserName = Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "DispatchedWitnessUserName", Nothing)
		_dispatchedUserName = Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "DispatchedUserName", Nothing)
		_dispatchLost = Common.Data.DataHelper.TryGetValueFromReader(Of Boolean)(reader, "DispatchLost", Nothing)
		_dispatchDate = Common.Data.DataHelper.TryGetValueFromReader(Of Date)(reader, "DispatchDate", MxConstants.DATETIME_NULL)
		_createDate = Common.Data.DataHelper.TryGetValueFromReader(Of Date)(reader, "CreateDate", MxConstants.DATETIME_NULL)
		_dispatchTime = Common.Data.DataHelper.TryGetValueFromReader(Of Date)(reader, "DispatchTime", MxConstants.DATETIME_NULL)
		_alternateBagNo = Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "AlternateBagNo", Nothing)
		' Closing happens only after all 32 reads; with closeAfterRead False the reader stays open
		' and remains the caller's to close. Fields are assigned directly, so no notifications are
		' raised.
		If closeAfterRead Then
			reader.Close()
		End If
	End Sub

	''' <summary>
	''' Reads each field by key with the same sentinels as the reader constructor, except that
	''' strings use String.Empty instead of Nothing; fields are assigned directly, so no
	''' notifications are raised.
	''' </summary>
	Public Sub New(ByVal dictionary As IDictionary)
		_bankingDepositID = Common.Data.DataHelper.TryGetValueFromDictionary(Of Long)(dictionary, "BankingDepositID", Long.MinValue)
		_bankingID = Common.Data.DataHelper.TryGetValueFromDictionary(Of Long)(dictionary, "BankingID", Long.MinValue)
		_collected = Common.Data.DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "Collected", Nothing)
		_amountCollected = Common.Data.DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "AmountCollected", Decimal.MinValue)
		_variance = Common.Data.DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "Variance", Decimal.MinValue)
		_amountDeposit = Common.Data.DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "AmountDeposit", 0D)
		_autoBillAmount = Common.Data.DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "AutoBillAmount", 0D)
		_manualCashAmount = Common.Data.DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "ManualCashAmount", 0D)
		_manualCheckAmount = Common.Data.DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "ManualCheckAmount", 0D)
		_amountExpected = Common.Data.DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "AmountExpected", Decimal.MinValue)
		_transactionDate = Common.Data.DataHelper.TryGetValueFromDictionary(Of Date)(dictionary, "TransactionDate", MxConstants.DATETIME_NULL)
		_hOConfirmedByUserID = Common.Data.DataHelper.TryGetValueFromDictionary(Of Long)(dictionary, "HOConfirmedByUserID", Long.MinValue)
		_entityID = Common.Data.DataHelper.TryGetValueFromDictionary(Of Long)(dictionary, "EntityID", Long.MinValue)
		_bagNo = Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "BagNo", String.Empty)
		_lost = Common.Data.DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "Lost", Nothing)
		_receiptNo = Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "ReceiptNo", String.Empty)
		_dateAuthorised = Common.Data.DataHelper.TryGetValueFromDictionary(Of Date)(dictionary, "DateAuthorised", MxConstants.DATETIME_NULL)
		_excludeFromBanking = Common.Data.DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ExcludeFromBanking", Nothing)
		_hOWitnessedByUserID = Common.Data.DataHelper.TryGetValueFromDictionary(Of Long)(dictionary, "HOWitnessedByUserID", Long.MinValue)
		_depositManagerID = Common.Data.DataHelper.TryGetValueFromDictionary(Of Long)(dictionary, "DepositManagerID", Long.MinValue)
		_depositWitnessID = Common.Data.DataHelper.TryGetValueFromDictionary(Of Long)(dictionary, "DepositWitnessID", Long.MinValue)
		_depositManager = Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "DepositManager", String.Empty)
		_depositWitnessName = Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "DepositWitnessName", String.Empty)
		_dispatched = Common.Data.DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "Dispatched", Nothing)
		_dispatchedRefNum = Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "DispatchedRefNum", String.Empty)
		_dispatchedWitnessUserName = Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "DispatchedWitnessUserName", String.Empty)
		_dispatchedUserName = Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "DispatchedUserName", String.Empty)
		_dispatchLost = Common.Data.DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "DispatchLost", Nothing)
		_dispatchDate = Common.Data.DataHelper.TryGetValueFromDictionary(Of Date)(dictionary, "DispatchDate", MxConstants.DATETIME_NULL)
		_createDate = Common.Data.DataHelper.TryGetValueFromDictionary(Of Date)(dictionary, "CreateDate", MxConstants.DATETIME_NULL)
		_dispatchTime = Common.Data.DataHelper.TryGetValueFromDictionary(Of Date)(dictionary, "DispatchTime", MxConstants.DATETIME_NULL)
		_alternateBagNo = Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "AlternateBagNo", String.Empty)
	End Sub

	''' <summary>
	''' Copies through the public setters, so each value that differs from this new instance's
	''' defaults raises a notification and clears _items. For example, a source BankingDepositID of
	''' 42 differs from the default 0 and notifies, while a source Lost of False does not. Because
	''' the properties are Overridable, a derived class's overrides run here during construction. A
	''' Nothing source throws NullReferenceException on the first read.
	''' </summary>
	Public Sub New(ByVal source As BankingDeposit)
		BankingDepositID = source.BankingDepositID
		BankingID = source.BankingID
		Collected = source.Collected
		AmountCollected = source.AmountCollected
		Variance = source.Variance
		AmountDeposit = source.AmountDeposit
		AutoBillAmount = source.AutoBillAmount
		ManualCashAmount = source.ManualCashAmount
		ManualCheckAmount = source.ManualCheckAmount
		AmountExpected = source.AmountExpected
		TransactionDate = source.TransactionDate
		HOConfirmedByUserID = source.HOConfirmedByUserID
		EntityID = source.EntityID
		BagNo = source.BagNo
		Lost = source.Lost
		ReceiptNo = source.ReceiptNo
		DateAuthorised = source.DateAuthorised
		ExcludeFromBanking = source.ExcludeFromBanking
		HOWitnessedByUserID = source.HOWitnessedByUserID
		DepositManagerID = source.DepositManagerID
		DepositWitnessID = source.DepositWitnessID
		DepositManager = source.DepositManager
		DepositWitnessName = source.DepositWitnessName
		Dispatched = source.Dispatched
		DispatchedRefNum = source.DispatchedRefNum
		DispatchedWitnessUserName = source.DispatchedWitnessUserName
		DispatchedUserName = source.DispatchedUserName
		DispatchLost = source.DispatchLost
		DispatchDate = source.DispatchDate
		CreateDate = source.CreateDate
		DispatchTime = source.DispatchTime
		AlternateBagNo = source.AlternateBagNo
	End Sub

	''' <summary>
	''' Cached name-to-value map behind Items; Nothing means not yet built or outdated, and every
	''' setter resets it to Nothing on a real change.
	''' </summary>
	Private _items As Dictionary(Of String, Object)
	''' <summary>
	''' XmlIgnore keeps Items out of XML serialization, so only the individual properties are
	''' written, and the cache is rebuilt on the first read after deserialization.
	''' </summary>
	<XmlIgnore()> _
	Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
		Get
			' Built on the first read after construction or after any setter changed a value.
			' Value-type fields are boxed copies taken at that moment, so the dictionary is a
			' snapshot that later field changes reach only through the setters' reset.
			If Me._items Is Nothing Then
				Me._items = New Dictionary(Of String, Object)

				' Keys are spelled exactly like the property names and added in the same order as
				' PropertyInformation lists them; Dictionary.Add throws on a duplicate key, so a
				' repeated name here would fail on the first read.
				With Me
					Me._items.Add("BankingDepositID", ._bankingDepositID)
					Me._items.Add("BankingID", ._bankingID)
					Me._items.Add("Collected", ._collected)
					Me._items.Add("AmountCollected", ._amountCollected)
					Me._items.Add("Variance", ._variance)
					Me._items.Add("AmountDeposit", ._amountDeposit)
					Me._items.Add("AutoBillAmount", ._autoBillAmount)
					Me._items.Add("ManualCashAmount", ._manualCashAmount)
					Me._items.Add("ManualCheckAmount", ._manualCheckAmount)
					Me._items.Add("AmountExpected", ._amountExpected)
					Me._items.Add("TransactionDate", ._transactionDate)
					Me._items.Add("HOConfirmedByUserID", ._hOConfirmedByUserID)
					Me._items.Add("EntityID", ._entityID)
					Me._items.Add("BagNo", ._bagNo)
					Me._items.Add("Lost", ._lost)
					Me._items.Add("ReceiptNo", ._receiptNo)
					Me._items.Add("DateAuthorised", ._dateAuthorised)
					Me._items.Add("ExcludeFromBanking", ._excludeFromBanking)
					Me._items.Add("HOWitnessedByUserID", ._hOWitnessedByUserID)
					Me._items.Add("DepositManagerID", ._depositManagerID)
					Me._items.Add("DepositWitnessID", ._depositWitnessID)
					Me._items.Add("DepositManager", ._depositManager)
					Me._items.Add("DepositWitnessName", ._depositWitnessName)
					Me._items.Add("Dispatched", ._dispatched)
					Me._items.Add("DispatchedRefNum", ._dispatchedRefNum)
					Me._items.Add("DispatchedWitnessUserName", ._dispatchedWitnessUserName)
					Me._items.Add("DispatchedUserName", ._dispatchedUserName)
					Me._items.Add("DispatchLost", ._dispatchLost)
					Me._items.Add("DispatchDate", ._dispatchDate)
					Me._items.Add("CreateDate", ._createDate)
					Me._items.Add("DispatchTime", ._dispatchTime)
					Me._items.Add("AlternateBagNo", ._alternateBagNo)
				End With

			End If
			' Returns the cached dictionary itself, so a caller that adds or changes entries
			' alters what later readers of Items see until a setter clears it.
			Return Me._items
		End Get
	End Property

	''' <summary>
	''' Shared sentinel: IDs are Long.MinValue, the collected, variance and expected amounts are
	''' Decimal.MinValue, the other amounts are 0D, dates are MxConstants.DATETIME_NULL, strings are
	''' String.Empty and flags are False. The same object goes to every caller, so any change made
	''' through its setters is seen by all later users of Empty.
	''' </summary>
	Public Shared ReadOnly Property Empty() As BankingDeposit
		Get
			If _empty Is Nothing Then
				' Values are set through the properties, so each value that differs from New()'s
				' defaults raises a notification on this fresh instance. Collected, Lost,
				' Dispatched and DispatchLost receive Nothing, which for Boolean is False and
				' equal to the default, so those four raise none.
				_empty = New BankingDeposit
				With _empty
					.BankingDepositID = Long.MinValue
					.BankingID = Long.MinValue
					.Collected = Nothing
					.AmountCollected = Decimal.MinValue
					.Variance = Decimal.MinValue
					.AmountDeposit = 0D
					.AutoBillAmount = 0D
					.ManualCashAmount = 0D
					.ManualCheckAmount = 0D
					.AmountExpected = Decimal.MinValue
					.TransactionDate = MxConstants.DATETIME_NULL
					.HOConfirmedByUserID = Long.MinValue
					.EntityID = Long.MinValue
					.BagNo = String.Empty
					.Lost = Nothing
					.ReceiptNo = String.Empty
					.DateAuthorised = MxConstants.DATETIME_NULL
					.ExcludeFromBanking = False
					.HOWitnessedByUserID = Long.MinValue
					.DepositManagerID = Long.MinValue
					.DepositWitnessID = Long.MinValue
					.DepositManager = String.Empty
					.DepositWitnessName = String.Empty
					.Dispatched = Nothing
					.DispatchedRefNum = String.Empty
					.DispatchedWitnessUserName = String.Empty
					.DispatchedUserName = String.Empty
					.DispatchLost = Nothing
					.DispatchDate = MxConstants.DATETIME_NULL
					.CreateDate = MxConstants.DATETIME_NULL
					.DispatchTime = MxConstants.DATETIME_NULL
					.AlternateBagNo = String.Empty
				End With
			End If
			Return _empty
		End Get
	End Property

	''' <summary>
	''' Builds a new collection on every call by reflecting on BankingDeposit for the same 32 names,
	''' in the same order, as the Items keys. Type.GetProperty returns Nothing for a name with no
	''' matching public property, so renaming a property without updating its string here adds
	''' Nothing to the list instead of failing.
	''' </summary>
	Public Shared Function PropertyInformation() As PropertyInfoCollection
		Dim properties As New PropertyInfoCollection
		Dim depositType As Type = GetType(BankingDeposit)
		properties.Add(depositType.GetProperty("BankingDepositID"))
		properties.Add(depositType.GetProperty("BankingID"))
		properties.Add(depositType.GetProperty("Collected"))
		properties.Add(depositType.GetProperty("AmountCollected"))
		properties.Add(depositType.GetProperty("Variance"))
		properties.Add(depositType.GetProperty("AmountDeposit"))
		properties.Add(depositType.GetProperty("AutoBillAmount"))
		properties.Add(depositType.GetProperty("ManualCashAmount"))
		properties.Add(depositType.GetProperty("ManualCheckAmount"))
		properties.Add(depositType.GetProperty("AmountExpected"))
		properties.Add(depositType.GetProperty("TransactionDate"))
		properties.Add(depositType.GetProperty("HOConfirmedByUserID"))
		properties.Add(depositType.GetProperty("EntityID"))
		properties.Add(depositType.GetProperty("BagNo"))
		properties.Add(depositType.GetProperty("Lost"))
		properties.Add(depositType.GetProperty("ReceiptNo"))
		properties.Add(depositType.GetProperty("DateAuthorised"))
		properties.Add(depositType.GetProperty("ExcludeFromBanking"))
		properties.Add(depositType.GetProperty("HOWitnessedByUserID"))
		properties.Add(depositType.GetProperty("DepositManagerID"))
		properties.Add(depositType.GetProperty("DepositWitnessID"))
		properties.Add(depositType.GetProperty("DepositManager"))
		properties.Add(depositType.GetProperty("DepositWitnessName"))
		properties.Add(depositType.GetProperty("Dispatched"))
		properties.Add(depositType.GetProperty("DispatchedRefNum"))
		properties.Add(depositType.GetProperty("DispatchedWitnessUserName"))
		properties.Add(depositType.GetProperty("DispatchedUserName"))
		properties.Add(depositType.GetProperty("DispatchLost"))
		properties.Add(depositType.GetProperty("DispatchDate"))
		properties.Add(depositType.GetProperty("CreateDate"))
		properties.Add(depositType.GetProperty("DispatchTime"))
		properties.Add(depositType.GetProperty("AlternateBagNo"))
		Return properties
	End Function

	''' <summary>
	''' Returns exactly what PropertyInformation builds, a fresh collection per call, so the list
	''' used for reader mapping always matches the general property metadata.
	''' </summary>
	Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
		Return PropertyInformation()
	End Function
End Class
#End Region
