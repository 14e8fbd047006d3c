Imports System.Xml.Serialization
Imports Brinofen.Common.Domain
Imports System.Collections.Generic
Imports System.Data
Imports Brinofen.Common.Data
Imports System.Reflection
Imports RENVATEC.Utilities

''' <summary>
''' Each setting appears in a field, a property, the full constructor, the reader and dictionary
''' constructors, Items, Empty and PropertyInformation. A new or renamed setting must be changed
''' in all of them under the same name, or the loaders, the name lookup and the property list
''' fall out of step. _items is not marked NonSerialized, so binary serialization also carries
''' the cached snapshot; Items itself is excluded from XML serialization.
''' </summary>
<Serializable()> Public Class FloatCountSettings 
	Inherits EntityBase


''' <summary>
'''Get or set Property FloatCountSettingsID
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _floatCountSettingsID As Integer
''' <summary>
'''Get or set Property Description
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _description As String
''' <summary>
'''Get or set Property UseBlindCount
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _useBlindCount As Boolean
''' <summary>
'''Get or set Property CashCountDisplay
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _cashCountDisplay As Byte
''' <summary>
'''Get or set Property AllowRelease
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _allowRelease As Boolean
''' <summary>
'''Get or set Property AllowVariance
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _allowVariance As Boolean
''' <summary>
'''Get or set Property ShowRegisters
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _showRegisters As Boolean
''' <summary>
'''Get or set Property ShowLooseCoins
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _showLooseCoins As Boolean
''' <summary>
'''Get or set Property ShowWitnessForMorning
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _showWitnessForMorning As Boolean
''' <summary>
'''Get or set Property ShowWitnessForChangeOver
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _showWitnessForChangeOver As Boolean
''' <summary>
'''Get or set Property ShowWitnessForNight
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _showWitnessForNight As Boolean
''' <summary>
'''Get or set Property ShowChangeRebank
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _showChangeRebank As Boolean
''' <summary>
'''Get or set Property ShowChangeReceive
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _showChangeReceive As Boolean
''' <summary>
'''Get or set Property ShowChangeSwap
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _showChangeSwap As Boolean
''' <summary>
'''Get or set Property ShowChangeBagNo
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _showChangeBagNo As Boolean
''' <summary>
'''Get or set Property ChangeBagNoDefaultValue
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _changeBagNoDefaultValue As String
''' <summary>
'''Get or set Property VarianceToleranceForReason
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _varianceToleranceForReason As Decimal
''' <summary>
'''Get or set Property VarianceToleranceForNotification
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _varianceToleranceForNotification As Decimal
''' <summary>
'''Get or set Property ShowDisclaimers
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _showDisclaimers As Boolean
''' <summary>
'''Get or set Property ShowComment
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _showComment As Boolean
''' <summary>
'''Get or set Property AutoPopulateRegisters
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _autoPopulateRegisters As Boolean
''' <summary>
'''Get or set Property RecountAllowance
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _recountAllowance As Integer
''' <summary>
'''Get or set Property ShowFinalMessage
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _showFinalMessage As Boolean = true
''' <summary>
'''Get or set Property PrintOnVarianceFilePath
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _printOnVarianceFilePath As String
''' <summary>
'''Get or set Property ShowBankingInfo
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _showBankingInfo As Boolean
''' <summary>
'''Get or set Property BankingDenominationCutoff
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _bankingDenominationCutoff As String
''' <summary>
'''Get or set Property UseChangeFund
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _useChangeFund As Boolean
''' <summary>
'''Get or set Property ChangeReceiveCashCountDisplay
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _changeReceiveCashCountDisplay As Byte
''' <summary>
'''Get or set Property ChangeRebankCashCountDisplay
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _changeRebankCashCountDisplay As Byte
''' <summary>
'''Get or set Property ShowWitnessForChangeReceive
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _showWitnessForChangeReceive As Boolean
''' <summary>
'''Get or set Property ShowWitnessForChangeRebank
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _showWitnessForChangeRebank As Boolean
''' <summary>
'''Get or set Property SyncOffline
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _syncOffline As Boolean
''' <summary>
'''Get or set Property SingleAuthorisationButton
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _singleAuthorisationButton As Boolean
''' <summary>
'''Get or set Property AllowBagNumberEdit
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _allowBagNumberEdit As Boolean
''' <summary>
'''Get or set Property ShowTargetStoreFloat
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _showTargetStoreFloat As Boolean
''' <summary>
'''Get or set Property RegisterConfirmationEnabled
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _registerConfirmationEnabled As Boolean
''' <summary>
'''Get or set Property EnforceSeparateAuthorisingUsers
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _enforceSeparateAuthorisingUsers As Boolean
''' <summary>
'''Get or set Property ShowCustom1OnChangeReceived
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _showCustom1OnChangeReceived As Boolean
''' <summary>
'''Get or set Property ShowCustom1OnChangeRebank
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _showCustom1OnChangeRebank As Boolean
''' <summary>
'''Get or set Property ShowCustom2OnChangeRebank
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _showCustom2OnChangeRebank As Boolean
''' <summary>
'''Get or set Property AllowNegativeEntries
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _allowNegativeEntries As Boolean
''' <summary>
'''Get or set Property TabOrderChangeBeforeFloatCount
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _tabOrderChangeBeforeFloatCount As Boolean
''' <summary>
'''Get or set Property ShowChangeFundDetail
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _showChangeFundDetail As Boolean
''' <summary>
'''Get or set Property LockPastFloatCount
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _lockPastFloatCount As Boolean
''' <summary>
'''Get or set Property ShowCustomField2
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _showCustomField2 As Boolean
''' <summary>
'''Get or set Property ShowCustomField3
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _showCustomField3 As Boolean
''' <summary>
'''Get or set Property FloatCountAuthorizerPlacement
''' </summary>
''' <remarks></remarks>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private _floatCountAuthorizerPlacement As Byte

''' <summary>
''' Backing field for Empty, created on first read and shared by all instances.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
Private Shared _empty As FloatCountSettings

''' <summary>
''' Lazily built snapshot for Items. Nothing means it must be rebuilt on the next read, and
''' every setter resets it when its value changes.
''' </summary>
Private _items As Dictionary(Of String, Object)

''' <summary>
'''Get or Set Property FloatCountSettingsID
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property FloatCountSettingsID() As Integer
	Get
		Return _floatCountSettingsID
	End Get
	Set(ByVal Value As Integer)
		' CObj on an Integer always boxes to a non-Nothing object, so the first and third
		' tests here are always False and only the Equals test decides. PropertyChanged is
		' raised and the Items cache dropped only when the value really differs; setting 5
		' over 5 does nothing.
		If ((CObj(_floatCountSettingsID) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_floatCountSettingsID.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_floatCountSettingsID) IsNot Nothing)) Then
			_floatCountSettingsID = Value
			' PropertyChanged is raised before _items is cleared. A handler that reads Items
			' during the event gets the snapshot built before this change, if one had been
			' built.
			MyBase.OnPropertyChanged("FloatCountSettingsID")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property Description
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property Description() As String
	Get
		Return _description
	End Get
	Set(ByVal Value As String)
		' The first test handles the Nothing-to-text case before the second test can call
		' Equals, so Equals is never called on a Nothing _description. The comparison is
		' ordinal and case-sensitive, so "Till" to "till" counts as a change, and so does
		' Nothing to String.Empty.
		If (_description Is Nothing AndAlso Value IsNot Nothing) OrElse (Value IsNot Nothing AndAlso Not _description.Equals(Value)) OrElse (Value Is Nothing AndAlso _description IsNot Nothing) Then
			_description = Value
			MyBase.OnPropertyChanged("Description")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property UseBlindCount
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property UseBlindCount() As Boolean
	Get
		Return _useBlindCount
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_useBlindCount) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_useBlindCount.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_useBlindCount) IsNot Nothing)) Then
			_useBlindCount = Value
			MyBase.OnPropertyChanged("UseBlindCount")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property CashCountDisplay
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property CashCountDisplay() As Byte
	Get
		Return _cashCountDisplay
	End Get
	Set(ByVal Value As Byte)
		If ((CObj(_cashCountDisplay) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_cashCountDisplay.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_cashCountDisplay) IsNot Nothing)) Then
			_cashCountDisplay = Value
			MyBase.OnPropertyChanged("CashCountDisplay")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property AllowRelease
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property AllowRelease() As Boolean
	Get
		Return _allowRelease
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_allowRelease) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_allowRelease.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_allowRelease) IsNot Nothing)) Then
			_allowRelease = Value
			MyBase.OnPropertyChanged("AllowRelease")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property AllowVariance
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property AllowVariance() As Boolean
	Get
		Return _allowVariance
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_allowVariance) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_allowVariance.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_allowVariance) IsNot Nothing)) Then
			_allowVariance = Value
			MyBase.OnPropertyChanged("AllowVariance")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ShowRegisters
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ShowRegisters() As Boolean
	Get
		Return _showRegisters
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_showRegisters) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_showRegisters.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_showRegisters) IsNot Nothing)) Then
			_showRegisters = Value
			MyBase.OnPropertyChanged("ShowRegisters")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ShowLooseCoins
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ShowLooseCoins() As Boolean
	Get
		Return _showLooseCoins
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_showLooseCoins) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_showLooseCoins.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_showLooseCoins) IsNot Nothing)) Then
			_showLooseCoins = Value
			MyBase.OnPropertyChanged("ShowLooseCoins")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ShowWitnessForMorning
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ShowWitnessForMorning() As Boolean
	Get
		Return _showWitnessForMorning
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_showWitnessForMorning) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_showWitnessForMorning.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_showWitnessForMorning) IsNot Nothing)) Then
			_showWitnessForMorning = Value
			MyBase.OnPropertyChanged("ShowWitnessForMorning")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ShowWitnessForChangeOver
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ShowWitnessForChangeOver() As Boolean
	Get
		Return _showWitnessForChangeOver
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_showWitnessForChangeOver) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_showWitnessForChangeOver.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_showWitnessForChangeOver) IsNot Nothing)) Then
			_showWitnessForChangeOver = Value
			MyBase.OnPropertyChanged("ShowWitnessForChangeOver")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ShowWitnessForNight
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ShowWitnessForNight() As Boolean
	Get
		Return _showWitnessForNight
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_showWitnessForNight) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_showWitnessForNight.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_showWitnessForNight) IsNot Nothing)) Then
			_showWitnessForNight = Value
			MyBase.OnPropertyChanged("ShowWitnessForNight")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ShowChangeRebank
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ShowChangeRebank() As Boolean
	Get
		Return _showChangeRebank
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_showChangeRebank) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_showChangeRebank.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_showChangeRebank) IsNot Nothing)) Then
			_showChangeRebank = Value
			MyBase.OnPropertyChanged("ShowChangeRebank")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ShowChangeReceive
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ShowChangeReceive() As Boolean
	Get
		Return _showChangeReceive
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_showChangeReceive) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_showChangeReceive.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_showChangeReceive) IsNot Nothing)) Then
			_showChangeReceive = Value
			MyBase.OnPropertyChanged("ShowChangeReceive")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ShowChangeSwap
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ShowChangeSwap() As Boolean
	Get
		Return _showChangeSwap
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_showChangeSwap) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_showChangeSwap.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_showChangeSwap) IsNot Nothing)) Then
			_showChangeSwap = Value
			MyBase.OnPropertyChanged("ShowChangeSwap")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ShowChangeBagNo
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ShowChangeBagNo() As Boolean
	Get
		Return _showChangeBagNo
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_showChangeBagNo) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_showChangeBagNo.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_showChangeBagNo) IsNot Nothing)) Then
			_showChangeBagNo = Value
			MyBase.OnPropertyChanged("ShowChangeBagNo")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ChangeBagNoDefaultValue
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ChangeBagNoDefaultValue() As String
	Get
		Return _changeBagNoDefaultValue
	End Get
	Set(ByVal Value As String)
		If (_changeBagNoDefaultValue Is Nothing AndAlso Value IsNot Nothing) OrElse (Value IsNot Nothing AndAlso Not _changeBagNoDefaultValue.Equals(Value)) OrElse (Value Is Nothing AndAlso _changeBagNoDefaultValue IsNot Nothing) Then
			_changeBagNoDefaultValue = Value
			MyBase.OnPropertyChanged("ChangeBagNoDefaultValue")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property VarianceToleranceForReason
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property VarianceToleranceForReason() As Decimal
	Get
		Return _varianceToleranceForReason
	End Get
	Set(ByVal Value As Decimal)
		' Decimal.Equals compares numeric value, not scale. Replacing 1.0 with 1.00 raises no
		' PropertyChanged and keeps the Items cache.
		If ((CObj(_varianceToleranceForReason) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_varianceToleranceForReason.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_varianceToleranceForReason) IsNot Nothing)) Then
			_varianceToleranceForReason = Value
			MyBase.OnPropertyChanged("VarianceToleranceForReason")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property VarianceToleranceForNotification
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property VarianceToleranceForNotification() As Decimal
	Get
		Return _varianceToleranceForNotification
	End Get
	Set(ByVal Value As Decimal)
		If ((CObj(_varianceToleranceForNotification) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_varianceToleranceForNotification.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_varianceToleranceForNotification) IsNot Nothing)) Then
			_varianceToleranceForNotification = Value
			MyBase.OnPropertyChanged("VarianceToleranceForNotification")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ShowDisclaimers
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ShowDisclaimers() As Boolean
	Get
		Return _showDisclaimers
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_showDisclaimers) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_showDisclaimers.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_showDisclaimers) IsNot Nothing)) Then
			_showDisclaimers = Value
			MyBase.OnPropertyChanged("ShowDisclaimers")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ShowComment
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ShowComment() As Boolean
	Get
		Return _showComment
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_showComment) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_showComment.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_showComment) IsNot Nothing)) Then
			_showComment = Value
			MyBase.OnPropertyChanged("ShowComment")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property AutoPopulateRegisters
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property AutoPopulateRegisters() As Boolean
	Get
		Return _autoPopulateRegisters
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_autoPopulateRegisters) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_autoPopulateRegisters.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_autoPopulateRegisters) IsNot Nothing)) Then
			_autoPopulateRegisters = Value
			MyBase.OnPropertyChanged("AutoPopulateRegisters")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property RecountAllowance
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property RecountAllowance() As Integer
	Get
		Return _recountAllowance
	End Get
	Set(ByVal Value As Integer)
		If ((CObj(_recountAllowance) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_recountAllowance.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_recountAllowance) IsNot Nothing)) Then
			_recountAllowance = Value
			MyBase.OnPropertyChanged("RecountAllowance")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ShowFinalMessage
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ShowFinalMessage() As Boolean
	Get
		Return _showFinalMessage
	End Get
	Set(ByVal Value As Boolean)
		' The field starts True, so assigning True to a new instance raises nothing.
		If ((CObj(_showFinalMessage) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_showFinalMessage.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_showFinalMessage) IsNot Nothing)) Then
			_showFinalMessage = Value
			MyBase.OnPropertyChanged("ShowFinalMessage")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property PrintOnVarianceFilePath
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property PrintOnVarianceFilePath() As String
	Get
		Return _printOnVarianceFilePath
	End Get
	Set(ByVal Value As String)
		If (_printOnVarianceFilePath Is Nothing AndAlso Value IsNot Nothing) OrElse (Value IsNot Nothing AndAlso Not _printOnVarianceFilePath.Equals(Value)) OrElse (Value Is Nothing AndAlso _printOnVarianceFilePath IsNot Nothing) Then
			_printOnVarianceFilePath = Value
			MyBase.OnPropertyChanged("PrintOnVarianceFilePath")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ShowBankingInfo
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ShowBankingInfo() As Boolean
	Get
		Return _showBankingInfo
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_showBankingInfo) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_showBankingInfo.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_showBankingInfo) IsNot Nothing)) Then
			_showBankingInfo = Value
			MyBase.OnPropertyChanged("ShowBankingInfo")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property BankingDenominationCutoff
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property BankingDenominationCutoff() As String
	Get
		Return _bankingDenominationCutoff
	End Get
	Set(ByVal Value As String)
		If (_bankingDenominationCutoff Is Nothing AndAlso Value IsNot Nothing) OrElse (Value IsNot Nothing AndAlso Not _bankingDenominationCutoff.Equals(Value)) OrElse (Value Is Nothing AndAlso _bankingDenominationCutoff IsNot Nothing) Then
			_bankingDenominationCutoff = Value
			MyBase.OnPropertyChanged("BankingDenominationCutoff")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property UseChangeFund
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property UseChangeFund() As Boolean
	Get
		Return _useChangeFund
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_useChangeFund) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_useChangeFund.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_useChangeFund) IsNot Nothing)) Then
			_useChangeFund = Value
			MyBase.OnPropertyChanged("UseChangeFund")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ChangeReceiveCashCountDisplay
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ChangeReceiveCashCountDisplay() As Byte
	Get
		Return _changeReceiveCashCountDisplay
	End Get
	Set(ByVal Value As Byte)
		If ((CObj(_changeReceiveCashCountDisplay) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_changeReceiveCashCountDisplay.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_changeReceiveCashCountDisplay) IsNot Nothing)) Then
			_changeReceiveCashCountDisplay = Value
			MyBase.OnPropertyChanged("ChangeReceiveCashCountDisplay")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ChangeRebankCashCountDisplay
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ChangeRebankCashCountDisplay() As Byte
	Get
		Return _changeRebankCashCountDisplay
	End Get
	Set(ByVal Value As Byte)
		If ((CObj(_changeRebankCashCountDisplay) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_changeRebankCashCountDisplay.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_changeRebankCashCountDisplay) IsNot Nothing)) Then
			_changeRebankCashCountDisplay = Value
			MyBase.OnPropertyChanged("ChangeRebankCashCountDisplay")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ShowWitnessForChangeReceive
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ShowWitnessForChangeReceive() As Boolean
	Get
		Return _showWitnessForChangeReceive
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_showWitnessForChangeReceive) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_showWitnessForChangeReceive.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_showWitnessForChangeReceive) IsNot Nothing)) Then
			_showWitnessForChangeReceive = Value
			MyBase.OnPropertyChanged("ShowWitnessForChangeReceive")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ShowWitnessForChangeRebank
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ShowWitnessForChangeRebank() As Boolean
	Get
		Return _showWitnessForChangeRebank
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_showWitnessForChangeRebank) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_showWitnessForChangeRebank.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_showWitnessForChangeRebank) IsNot Nothing)) Then
			_showWitnessForChangeRebank = Value
			MyBase.OnPropertyChanged("ShowWitnessForChangeRebank")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property SyncOffline
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property SyncOffline() As Boolean
	Get
		Return _syncOffline
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_syncOffline) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_syncOffline.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_syncOffline) IsNot Nothing)) Then
			_syncOffline = Value
			MyBase.OnPropertyChanged("SyncOffline")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property SingleAuthorisationButton
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property SingleAuthorisationButton() As Boolean
	Get
		Return _singleAuthorisationButton
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_singleAuthorisationButton) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_singleAuthorisationButton.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_singleAuthorisationButton) IsNot Nothing)) Then
			_singleAuthorisationButton = Value
			MyBase.OnPropertyChanged("SingleAuthorisationButton")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property AllowBagNumberEdit
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property AllowBagNumberEdit() As Boolean
	Get
		Return _allowBagNumberEdit
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_allowBagNumberEdit) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_allowBagNumberEdit.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_allowBagNumberEdit) IsNot Nothing)) Then
			_allowBagNumberEdit = Value
			MyBase.OnPropertyChanged("AllowBagNumberEdit")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ShowTargetStoreFloat
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ShowTargetStoreFloat() As Boolean
	Get
		Return _showTargetStoreFloat
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_showTargetStoreFloat) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_showTargetStoreFloat.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_showTargetStoreFloat) IsNot Nothing)) Then
			_showTargetStoreFloat = Value
			MyBase.OnPropertyChanged("ShowTargetStoreFloat")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property RegisterConfirmationEnabled
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property RegisterConfirmationEnabled() As Boolean
	Get
		Return _registerConfirmationEnabled
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_registerConfirmationEnabled) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_registerConfirmationEnabled.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_registerConfirmationEnabled) IsNot Nothing)) Then
			_registerConfirmationEnabled = Value
			MyBase.OnPropertyChanged("RegisterConfirmationEnabled")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property EnforceSeparateAuthorisingUsers
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property EnforceSeparateAuthorisingUsers() As Boolean
	Get
		Return _enforceSeparateAuthorisingUsers
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_enforceSeparateAuthorisingUsers) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_enforceSeparateAuthorisingUsers.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_enforceSeparateAuthorisingUsers) IsNot Nothing)) Then
			_enforceSeparateAuthorisingUsers = Value
			MyBase.OnPropertyChanged("EnforceSeparateAuthorisingUsers")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ShowCustom1OnChangeReceived
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ShowCustom1OnChangeReceived() As Boolean
	Get
		Return _showCustom1OnChangeReceived
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_showCustom1OnChangeReceived) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_showCustom1OnChangeReceived.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_showCustom1OnChangeReceived) IsNot Nothing)) Then
			_showCustom1OnChangeReceived = Value
			MyBase.OnPropertyChanged("ShowCustom1OnChangeReceived")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ShowCustom1OnChangeRebank
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ShowCustom1OnChangeRebank() As Boolean
	Get
		Return _showCustom1OnChangeRebank
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_showCustom1OnChangeRebank) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_showCustom1OnChangeRebank.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_showCustom1OnChangeRebank) IsNot Nothing)) Then
			_showCustom1OnChangeRebank = Value
			MyBase.OnPropertyChanged("ShowCustom1OnChangeRebank")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ShowCustom2OnChangeRebank
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ShowCustom2OnChangeRebank() As Boolean
	Get
		Return _showCustom2OnChangeRebank
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_showCustom2OnChangeRebank) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_showCustom2OnChangeRebank.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_showCustom2OnChangeRebank) IsNot Nothing)) Then
			_showCustom2OnChangeRebank = Value
			MyBase.OnPropertyChanged("ShowCustom2OnChangeRebank")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property AllowNegativeEntries
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property AllowNegativeEntries() As Boolean
	Get
		Return _allowNegativeEntries
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_allowNegativeEntries) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_allowNegativeEntries.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_allowNegativeEntries) IsNot Nothing)) Then
			_allowNegativeEntries = Value
			MyBase.OnPropertyChanged("AllowNegativeEntries")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property TabOrderChangeBeforeFloatCount
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property TabOrderChangeBeforeFloatCount() As Boolean
	Get
		Return _tabOrderChangeBeforeFloatCount
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_tabOrderChangeBeforeFloatCount) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_tabOrderChangeBeforeFloatCount.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_tabOrderChangeBeforeFloatCount) IsNot Nothing)) Then
			_tabOrderChangeBeforeFloatCount = Value
			MyBase.OnPropertyChanged("TabOrderChangeBeforeFloatCount")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ShowChangeFundDetail
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ShowChangeFundDetail() As Boolean
	Get
		Return _showChangeFundDetail
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_showChangeFundDetail) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_showChangeFundDetail.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_showChangeFundDetail) IsNot Nothing)) Then
			_showChangeFundDetail = Value
			MyBase.OnPropertyChanged("ShowChangeFundDetail")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property LockPastFloatCount
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property LockPastFloatCount() As Boolean
	Get
		Return _lockPastFloatCount
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_lockPastFloatCount) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_lockPastFloatCount.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_lockPastFloatCount) IsNot Nothing)) Then
			_lockPastFloatCount = Value
			MyBase.OnPropertyChanged("LockPastFloatCount")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ShowCustomField2
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ShowCustomField2() As Boolean
	Get
		Return _showCustomField2
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_showCustomField2) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_showCustomField2.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_showCustomField2) IsNot Nothing)) Then
			_showCustomField2 = Value
			MyBase.OnPropertyChanged("ShowCustomField2")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property ShowCustomField3
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property ShowCustomField3() As Boolean
	Get
		Return _showCustomField3
	End Get
	Set(ByVal Value As Boolean)
		If ((CObj(_showCustomField3) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_showCustomField3.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_showCustomField3) IsNot Nothing)) Then
			_showCustomField3 = Value
			MyBase.OnPropertyChanged("ShowCustomField3")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property
''' <summary>
'''Get or Set Property FloatCountAuthorizerPlacement
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Overridable Property FloatCountAuthorizerPlacement() As Byte
	Get
		Return _floatCountAuthorizerPlacement
	End Get
	Set(ByVal Value As Byte)
		If ((CObj(_floatCountAuthorizerPlacement) Is Nothing) AndAlso (CObj(Value) IsNot Nothing)) OrElse ((CObj(Value) IsNot Nothing) AndAlso (Not (_floatCountAuthorizerPlacement.Equals(Value)))) OrElse ((CObj(Value) Is Nothing) AndAlso (CObj(_floatCountAuthorizerPlacement) IsNot Nothing)) Then
			_floatCountAuthorizerPlacement = Value
			MyBase.OnPropertyChanged("FloatCountAuthorizerPlacement")
			'Make sure we regenerate the items collection
			_items = Nothing
		End If
	End Set
End Property

''' <summary>
'''Creates a new instance of the object
''' </summary>
''' <remarks></remarks>
Public Sub New()
End Sub

''' <summary>
'''Creates a new instance of the object, with a populated state
''' </summary>
''' <param name="floatCountSettingsID"></param>
''' <param name="description"></param>
''' <param name="useBlindCount"></param>
''' <param name="cashCountDisplay"></param>
''' <param name="allowRelease"></param>
''' <param name="allowVariance"></param>
''' <param name="showRegisters"></param>
''' <param name="showLooseCoins"></param>
''' <param name="showWitnessForMorning"></param>
''' <param name="showWitnessForChangeOver"></param>
''' <param name="showWitnessForNight"></param>
''' <param name="showChangeRebank"></param>
''' <param name="showChangeReceive"></param>
''' <param name="showChangeSwap"></param>
''' <param name="showChangeBagNo"></param>
''' <param name="changeBagNoDefaultValue"></param>
''' <param name="varianceToleranceForReason"></param>
''' <param name="varianceToleranceForNotification"></param>
''' <param name="showDisclaimers"></param>
''' <param name="showComment"></param>
''' <param name="autoPopulateRegisters"></param>
''' <param name="recountAllowance"></param>
''' <param name="showFinalMessage"></param>
''' <param name="printOnVarianceFilePath"></param>
''' <param name="showBankingInfo"></param>
''' <param name="bankingDenominationCutoff"></param>
''' <param name="useChangeFund"></param>
''' <param name="changeReceiveCashCountDisplay"></param>
''' <param name="changeRebankCashCountDisplay"></param>
''' <param name="showWitnessForChangeReceive"></param>
''' <param name="showWitnessForChangeRebank"></param>
''' <param name="syncOffline"></param>
''' <param name="singleAuthorisationButton"></param>
''' <param name="allowBagNumberEdit"></param>
''' <param name="showTargetStoreFloat"></param>
''' <param name="registerConfirmationEnabled"></param>
''' <param name="enforceSeparateAuthorisingUsers"></param>
''' <param name="showCustom1OnChangeReceived"></param>
''' <param name="showCustom1OnChangeRebank"></param>
''' <param name="showCustom2OnChangeRebank"></param>
''' <param name="allowNegativeEntries"></param>
''' <param name="tabOrderChangeBeforeFloatCount"></param>
''' <param name="showChangeFundDetail"></param>
''' <param name="lockPastFloatCount"></param>
''' <param name="showCustomField2"></param>
''' <param name="showCustomField3"></param>
''' <param name="floatCountAuthorizerPlacement"></param>
''' <remarks></remarks>
Public Sub New( _
	ByVal floatCountSettingsID As Integer, _
	ByVal description As String, _
	ByVal useBlindCount As Boolean, _
	ByVal cashCountDisplay As Byte, _
	ByVal allowRelease As Boolean, _
	ByVal allowVariance As Boolean, _
	ByVal showRegisters As Boolean, _
	ByVal showLooseCoins As Boolean, _
	ByVal showWitnessForMorning As Boolean, _
	ByVal showWitnessForChangeOver As Boolean, _
	ByVal showWitnessForNight As Boolean, _
	ByVal showChangeRebank As Boolean, _
	ByVal showChangeReceive As Boolean, _
	ByVal showChangeSwap As Boolean, _
	ByVal showChangeBagNo As Boolean, _
	ByVal changeBagNoDefaultValue As String, _
	ByVal varianceToleranceForReason As Decimal, _
	ByVal varianceToleranceForNotification As Decimal, _
	ByVal showDisclaimers As Boolean, _
	ByVal showComment As Boolean, _
	ByVal autoPopulateRegisters As Boolean, _
	ByVal recountAllowance As Integer, _
	ByVal showFinalMessage As Boolean, _
	ByVal printOnVarianceFilePath As String, _
	ByVal showBankingInfo As Boolean, _
	ByVal bankingDenominationCutoff As String, _
	ByVal useChangeFund As Boolean, _
	ByVal changeReceiveCashCountDisplay As Byte, _
	ByVal changeRebankCashCountDisplay As Byte, _
	ByVal showWitnessForChangeReceive As Boolean, _
	ByVal showWitnessForChangeRebank As Boolean, _
	ByVal syncOffline As Boolean, _
	ByVal singleAuthorisationButton As Boolean, _
	ByVal allowBagNumberEdit As Boolean, _
	ByVal showTargetStoreFloat As Boolean, _
	ByVal registerConfirmationEnabled As Boolean, _
	ByVal enforceSeparateAuthorisingUsers As Boolean, _
	ByVal showCustom1OnChangeReceived As Boolean, _
	ByVal showCustom1OnChangeRebank As Boolean, _
	ByVal showCustom2OnChangeRebank As Boolean, _
	ByVal allowNegativeEntries As Boolean, _
	ByVal tabOrderChangeBeforeFloatCount As Boolean, _
	ByVal showChangeFundDetail As Boolean, _
	ByVal lockPastFloatCount As Boolean, _
	ByVal showCustomField2 As Boolean, _
	ByVal showCustomField3 As Boolean, _
	ByVal floatCountAuthorizerPlacement As Byte _
)
	' Fields are assigned directly rather than through the setters, so construction raises no
	' PropertyChanged and _items stays Nothing until Items is first read. Every argument is
	' positional and most are Boolean, so swapping two adjacent arguments still compiles;
	' callers must follow this exact order.
	MyBase.New
	_floatCountSettingsID = floatCountSettingsID
	_description = description
	_useBlindCount = useBlindCount
	_cashCountDisplay = cashCountDisplay
	_allowRelease = allowRelease
	_allowVariance = allowVariance
	_showRegisters = showRegisters
	_showLooseCoins = showLooseCoins
	_showWitnessForMorning = showWitnessForMorning
	_showWitnessForChangeOver = showWitnessForChangeOver
	_showWitnessForNight = showWitnessForNight
	_showChangeRebank = showChangeRebank
	_showChangeReceive = showChangeReceive
	_showChangeSwap = showChangeSwap
	_showChangeBagNo = showChangeBagNo
	_changeBagNoDefaultValue = changeBagNoDefaultValue
	_varianceToleranceForReason = varianceToleranceForReason
	_varianceToleranceForNotification = varianceToleranceForNotification
	_showDisclaimers = showDisclaimers
	_showComment = showComment
	_autoPopulateRegisters = autoPopulateRegisters
	_recountAllowance = recountAllowance
	_showFinalMessage = showFinalMessage
	_printOnVarianceFilePath = printOnVarianceFilePath
	_showBankingInfo = showBankingInfo
	_bankingDenominationCutoff = bankingDenominationCutoff
	_useChangeFund = useChangeFund
	_changeReceiveCashCountDisplay = changeReceiveCashCountDisplay
	_changeRebankCashCountDisplay = changeRebankCashCountDisplay
	_showWitnessForChangeReceive = showWitnessForChangeReceive
	_showWitnessForChangeRebank = showWitnessForChangeRebank
	_syncOffline = syncOffline
	_singleAuthorisationButton = singleAuthorisationButton
	_allowBagNumberEdit = allowBagNumberEdit
	_showTargetStoreFloat = showTargetStoreFloat
	_registerConfirmationEnabled = registerConfirmationEnabled
	_enforceSeparateAuthorisingUsers = enforceSeparateAuthorisingUsers
	_showCustom1OnChangeReceived = showCustom1OnChangeReceived
	_showCustom1OnChangeRebank = showCustom1OnChangeRebank
	_showCustom2OnChangeRebank = showCustom2OnChangeRebank
	_allowNegativeEntries = allowNegativeEntries
	_tabOrderChangeBeforeFloatCount = tabOrderChangeBeforeFloatCount
	_showChangeFundDetail = showChangeFundDetail
	_lockPastFloatCount = lockPastFloatCount
	_showCustomField2 = showCustomField2
	_showCustomField3 = showCustomField3
	_floatCountAuthorizerPlacement = floatCountAuthorizerPlacement
End Sub

''' <summary>
'''Creates a new instance of the object from the specified <paramref name="reader"/>
''' </summary>
''' <param name="reader">The <see cref="IDataReader"/></param>
''' <remarks>The <see cref="IDataReader"/> will be closed after use</remarks>
Public Sub New(ByVal reader As IDataReader)
	' This overload closes the reader after one row, so it cannot be used while looping over a
	' result with several rows; use the two-argument form with False for that.
	Me.New(reader, True)
End Sub

''' <summary>
'''Creates a new instance of the object from the Specified <paramref name="reader"/>
''' </summary>
''' <param name="reader">The <see cref="IDataReader"/></param>
''' <param name="closeAfterRead">Indicates if the <see cref="IDataReader"/> should be closed after read</param>
''' <remarks></remarks>
Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
	MyBase.New()
	' Integer.MinValue is the same ID the Empty instance carries.
	_floatCountSettingsID = DataHelper.TryGetValueFromReader(Of Integer)(reader, "FloatCountSettingsID", Integer.MinValue)
	' The reader path passes Nothing as the string default, while the dictionary path passes
	' String.Empty. The same absent value can therefore load as Nothing or as an empty string
	' depending on the source, and the two compare as different in the setters.
	_description = DataHelper.TryGetValueFromReader(Of String)(reader, "Description", Nothing)
	' Nothing given for a Boolean or Byte type argument becomes that type's default, False or
	' 0.
	_useBlindCount = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "UseBlindCount", Nothing)
	_cashCountDisplay = DataHelper.TryGetValueFromReader(Of Byte)(reader, "CashCountDisplay", Nothing)
	_allowRelease = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "AllowRelease", Nothing)
	_allowVariance = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "AllowVariance", Nothing)
	_showRegisters = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowRegisters", Nothing)
	_showLooseCoins = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowLooseCoins", Nothing)
	_showWitnessForMorning = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowWitnessForMorning", Nothing)
	_showWitnessForChangeOver = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowWitnessForChangeOver", Nothing)
	_showWitnessForNight = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowWitnessForNight", Nothing)
	_showChangeRebank = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowChangeRebank", Nothing)
	_showChangeReceive = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowChangeReceive", Nothing)
	_showChangeSwap = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowChangeSwap", Nothing)
	_showChangeBagNo = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowChangeBagNo", Nothing)
	_changeBagNoDefaultValue = DataHelper.TryGetValueFromReader(Of String)(reader, "ChangeBagNoDefaultValue", Nothing)
	' Decimal.MinValue is the default for both tolerances, the same value Empty uses. Any real
	' variance compared against it is greater, so it has to be recognised before being used as
	' a limit.
	_varianceToleranceForReason = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "VarianceToleranceForReason", Decimal.MinValue)
	_varianceToleranceForNotification = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "VarianceToleranceForNotification", Decimal.MinValue)
	_showDisclaimers = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowDisclaimers", Nothing)
	_showComment = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowComment", Nothing)
	_autoPopulateRegisters = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "AutoPopulateRegisters", Nothing)
	' Integer.MinValue, the same value Empty uses for RecountAllowance.
	_recountAllowance = DataHelper.TryGetValueFromReader(Of Integer)(reader, "RecountAllowance", Integer.MinValue)
	' True here, in the dictionary constructor, in the field initializer and in Empty, so
	' ShowFinalMessage is on unless a False value is supplied.
	_showFinalMessage = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowFinalMessage", True)
	_printOnVarianceFilePath = DataHelper.TryGetValueFromReader(Of String)(reader, "PrintOnVarianceFilePath", Nothing)
	_showBankingInfo = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowBankingInfo", Nothing)
	_bankingDenominationCutoff = DataHelper.TryGetValueFromReader(Of String)(reader, "BankingDenominationCutoff", Nothing)
	_useChangeFund = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "UseChangeFund", Nothing)
	_changeReceiveCashCountDisplay = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ChangeReceiveCashCountDisplay", Nothing)
	_changeRebankCashCountDisplay = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ChangeRebankCashCountDisplay", Nothing)
	_showWitnessForChangeReceive = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowWitnessForChangeReceive", Nothing)
	_showWitnessForChangeRebank = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowWitnessForChangeRebank", Nothing)
	_syncOffline = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "SyncOffline", Nothing)
	_singleAuthorisationButton = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "SingleAuthorisationButton", Nothing)
	_allowBagNumberEdit = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "AllowBagNumberEdit", Nothing)
	_showTargetStoreFloat = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowTargetStoreFloat", Nothing)
	_registerConfirmationEnabled = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "RegisterConfirmationEnabled", Nothing)
	_enforceSeparateAuthorisingUsers = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "EnforceSeparateAuthorisingUsers", Nothing)
	_showCustom1OnChangeReceived = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowCustom1OnChangeReceived", Nothing)
	_showCustom1OnChangeRebank = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowCustom1OnChangeRebank", Nothing)
	_showCustom2OnChangeRebank = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowCustom2OnChangeRebank", Nothing)
	_allowNegativeEntries = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "AllowNegativeEntries", Nothing)
	_tabOrderChangeBeforeFloatCount = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "TabOrderChangeBeforeFloatCount", Nothing)
	_showChangeFundDetail = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowChangeFundDetail", Nothing)
	_lockPastFloatCount = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "LockPastFloatCount", Nothing)
	_showCustomField2 = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowCustomField2", Nothing)
	_showCustomField3 = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowCustomField3", Nothing)
	_floatCountAuthorizerPlacement = DataHelper.TryGetValueFromReader(Of Byte)(reader, "FloatCountAuthorizerPlacement", Nothing)
	' Read is never called in this constructor, so the reader must already be positioned on
	' the row to load. With closeAfterRead True the reader is closed after that one row. With
	' False the caller keeps ownership and must close it.
	If(closeAfterRead) Then
		reader.Close
	End If
End Sub

''' <summary>
'''Creates a new instance of the object from the specified <paramref name="dictionary"/>
''' </summary>
''' <param name="dictionary">The <see cref="IDictionary"/> which contains the values</param>
''' <remarks></remarks>
Public Sub New(ByVal dictionary As IDictionary)
	MyBase.New()
	' Integer.MinValue, matching the reader constructor and Empty.
	_floatCountSettingsID = DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "FloatCountSettingsID", Integer.MinValue)
	' String.Empty here, where the reader constructor uses Nothing.
	_description = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "Description", String.Empty)
	_useBlindCount = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "UseBlindCount", Nothing)
	_cashCountDisplay = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "CashCountDisplay", Nothing)
	_allowRelease = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "AllowRelease", Nothing)
	_allowVariance = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "AllowVariance", Nothing)
	_showRegisters = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowRegisters", Nothing)
	_showLooseCoins = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowLooseCoins", Nothing)
	_showWitnessForMorning = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowWitnessForMorning", Nothing)
	_showWitnessForChangeOver = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowWitnessForChangeOver", Nothing)
	_showWitnessForNight = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowWitnessForNight", Nothing)
	_showChangeRebank = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowChangeRebank", Nothing)
	_showChangeReceive = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowChangeReceive", Nothing)
	_showChangeSwap = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowChangeSwap", Nothing)
	_showChangeBagNo = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowChangeBagNo", Nothing)
	_changeBagNoDefaultValue = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "ChangeBagNoDefaultValue", String.Empty)
	_varianceToleranceForReason = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "VarianceToleranceForReason", Decimal.MinValue)
	_varianceToleranceForNotification = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "VarianceToleranceForNotification", Decimal.MinValue)
	_showDisclaimers = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowDisclaimers", Nothing)
	_showComment = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowComment", Nothing)
	_autoPopulateRegisters = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "AutoPopulateRegisters", Nothing)
	_recountAllowance = DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "RecountAllowance", Integer.MinValue)
	_showFinalMessage = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowFinalMessage", True)
	_printOnVarianceFilePath = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "PrintOnVarianceFilePath", String.Empty)
	_showBankingInfo = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowBankingInfo", Nothing)
	_bankingDenominationCutoff = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "BankingDenominationCutoff", String.Empty)
	_useChangeFund = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "UseChangeFund", Nothing)
	_changeReceiveCashCountDisplay = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ChangeReceiveCashCountDisplay", Nothing)
	_changeRebankCashCountDisplay = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ChangeRebankCashCountDisplay", Nothing)
	_showWitnessForChangeReceive = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowWitnessForChangeReceive", Nothing)
	_showWitnessForChangeRebank = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowWitnessForChangeRebank", Nothing)
	_syncOffline = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "SyncOffline", Nothing)
	_singleAuthorisationButton = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "SingleAuthorisationButton", Nothing)
	_allowBagNumberEdit = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "AllowBagNumberEdit", Nothing)
	_showTargetStoreFloat = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowTargetStoreFloat", Nothing)
	_registerConfirmationEnabled = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "RegisterConfirmationEnabled", Nothing)
	_enforceSeparateAuthorisingUsers = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "EnforceSeparateAuthorisingUsers", Nothing)
	_showCustom1OnChangeReceived = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowCustom1OnChangeReceived", Nothing)
	_showCustom1OnChangeRebank = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowCustom1OnChangeRebank", Nothing)
	_showCustom2OnChangeRebank = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowCustom2OnChangeRebank", Nothing)
	_allowNegativeEntries = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "AllowNegativeEntries", Nothing)
	_tabOrderChangeBeforeFloatCount = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "TabOrderChangeBeforeFloatCount", Nothing)
	_showChangeFundDetail = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowChangeFundDetail", Nothing)
	_lockPastFloatCount = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "LockPastFloatCount", Nothing)
	_showCustomField2 = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowCustomField2", Nothing)
	_showCustomField3 = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowCustomField3", Nothing)
	_floatCountAuthorizerPlacement = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "FloatCountAuthorizerPlacement", Nothing)
End Sub

''' <summary>
'''Gets all the properties of this instance of the <see cref="FloatCountSettings"/> class in an <see cref="IDictionary"/>
''' </summary>
''' <value></value>
''' <remarks>The idea here is to be able to iterate a collection of
''' property names and obtain the value from the items collection based on
''' each iterated property name to provide for a dynamic way of querying the
''' state of an object based on a list of property names of it's type</remarks>
<System.Xml.Serialization.XmlIgnore()>  _
	Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
	Get
		' Built only on the first read after construction, or after a setter has reset the
		' cache.
		If (_items Is Nothing) Then
			_items = New Dictionary(Of String, Object)
			' Values are copied into the dictionary when it is built, so later field changes
			' show only after the cache is cleared. Keys must equal the property names for
			' name-based lookup, and Dictionary.Add throws on a repeated key.
			_items.Add("FloatCountSettingsID", _floatCountSettingsID)
			_items.Add("Description", _description)
			_items.Add("UseBlindCount", _useBlindCount)
			_items.Add("CashCountDisplay", _cashCountDisplay)
			_items.Add("AllowRelease", _allowRelease)
			_items.Add("AllowVariance", _allowVariance)
			_items.Add("ShowRegisters", _showRegisters)
			_items.Add("ShowLooseCoins", _showLooseCoins)
			_items.Add("ShowWitnessForMorning", _showWitnessForMorning)
			_items.Add("ShowWitnessForChangeOver", _showWitnessForChangeOver)
			_items.Add("ShowWitnessForNight", _showWitnessForNight)
			_items.Add("ShowChangeRebank", _showChangeRebank)
			_items.Add("ShowChangeReceive", _showChangeReceive)
			_items.Add("ShowChangeSwap", _showChangeSwap)
			_items.Add("ShowChangeBagNo", _showChangeBagNo)
			_items.Add("ChangeBagNoDefaultValue", _changeBagNoDefaultValue)
			_items.Add("VarianceToleranceForReason", _varianceToleranceForReason)
			_items.Add("VarianceToleranceForNotification", _varianceToleranceForNotification)
			_items.Add("ShowDisclaimers", _showDisclaimers)
			_items.Add("ShowComment", _showComment)
			_items.Add("AutoPopulateRegisters", _autoPopulateRegisters)
			_items.Add("RecountAllowance", _recountAllowance)
			_items.Add("ShowFinalMessage", _showFinalMessage)
			_items.Add("PrintOnVarianceFilePath", _printOnVarianceFilePath)
			_items.Add("ShowBankingInfo", _showBankingInfo)
			_items.Add("BankingDenominationCutoff", _bankingDenominationCutoff)
			_items.Add("UseChangeFund", _useChangeFund)
			_items.Add("ChangeReceiveCashCountDisplay", _changeReceiveCashCountDisplay)
			_items.Add("ChangeRebankCashCountDisplay", _changeRebankCashCountDisplay)
			_items.Add("ShowWitnessForChangeReceive", _showWitnessForChangeReceive)
			_items.Add("ShowWitnessForChangeRebank", _showWitnessForChangeRebank)
			_items.Add("SyncOffline", _syncOffline)
			_items.Add("SingleAuthorisationButton", _singleAuthorisationButton)
			_items.Add("AllowBagNumberEdit", _allowBagNumberEdit)
			_items.Add("ShowTargetStoreFloat", _showTargetStoreFloat)
			_items.Add("RegisterConfirmationEnabled", _registerConfirmationEnabled)
			_items.Add("EnforceSeparateAuthorisingUsers", _enforceSeparateAuthorisingUsers)
			_items.Add("ShowCustom1OnChangeReceived", _showCustom1OnChangeReceived)
			_items.Add("ShowCustom1OnChangeRebank", _showCustom1OnChangeRebank)
			_items.Add("ShowCustom2OnChangeRebank", _showCustom2OnChangeRebank)
			_items.Add("AllowNegativeEntries", _allowNegativeEntries)
			_items.Add("TabOrderChangeBeforeFloatCount", _tabOrderChangeBeforeFloatCount)
			_items.Add("ShowChangeFundDetail", _showChangeFundDetail)
			_items.Add("LockPastFloatCount", _lockPastFloatCount)
			_items.Add("ShowCustomField2", _showCustomField2)
			_items.Add("ShowCustomField3", _showCustomField3)
			_items.Add("FloatCountAuthorizerPlacement", _floatCountAuthorizerPlacement)
		End If
		' The cached dictionary itself is returned, not a copy. Entries a caller changes stay
		' in it until the next property change clears the cache, and they never reach the
		' fields or the properties.
		Return _items
	End Get
End Property

''' <summary>
'''Gets the static <see cref="Empty"/> instance of the <see cref="FloatCountSettings"/>
''' </summary>
''' <value></value>
''' <remarks></remarks>
Public Shared ReadOnly Property Empty() As FloatCountSettings
	Get
		' One shared instance serves every caller and its setters are public. A change made
		' through Empty is seen everywhere Empty is used.
		If (_empty Is Nothing) Then
			_empty = New FloatCountSettings
			' Empty is filled through the setters on a fresh instance. Values equal to the
			' field defaults (False, 0, and True for ShowFinalMessage) leave the fields
			' unchanged and raise nothing. Only the ID, the strings, the two tolerances and
			' RecountAllowance actually change.
			_empty.FloatCountSettingsID = Integer.MinValue
			_empty.Description = String.Empty
			_empty.UseBlindCount = false
			_empty.CashCountDisplay = 0
			_empty.AllowRelease = false
			_empty.AllowVariance = false
			_empty.ShowRegisters = false
			_empty.ShowLooseCoins = false
			_empty.ShowWitnessForMorning = false
			_empty.ShowWitnessForChangeOver = false
			_empty.ShowWitnessForNight = false
			_empty.ShowChangeRebank = false
			_empty.ShowChangeReceive = false
			_empty.ShowChangeSwap = false
			_empty.ShowChangeBagNo = false
			_empty.ChangeBagNoDefaultValue = String.Empty
			_empty.VarianceToleranceForReason = Decimal.MinValue
			_empty.VarianceToleranceForNotification = Decimal.MinValue
			_empty.ShowDisclaimers = false
			_empty.ShowComment = false
			_empty.AutoPopulateRegisters = false
			_empty.RecountAllowance = Integer.MinValue
			_empty.ShowFinalMessage = true
			_empty.PrintOnVarianceFilePath = String.Empty
			_empty.ShowBankingInfo = false
			_empty.BankingDenominationCutoff = String.Empty
			_empty.UseChangeFund = false
			_empty.ChangeReceiveCashCountDisplay = 0
			_empty.ChangeRebankCashCountDisplay = 0
			_empty.ShowWitnessForChangeReceive = false
			_empty.ShowWitnessForChangeRebank = false
			_empty.SyncOffline = false
			_empty.SingleAuthorisationButton = false
			_empty.AllowBagNumberEdit = false
			_empty.ShowTargetStoreFloat = false
			_empty.RegisterConfirmationEnabled = false
			_empty.EnforceSeparateAuthorisingUsers = false
			_empty.ShowCustom1OnChangeReceived = false
			_empty.ShowCustom1OnChangeRebank = false
			_empty.ShowCustom2OnChangeRebank = false
			_empty.AllowNegativeEntries = false
			_empty.TabOrderChangeBeforeFloatCount = false
			_empty.ShowChangeFundDetail = false
			_empty.LockPastFloatCount = false
			_empty.ShowCustomField2 = false
			_empty.ShowCustomField3 = false
			_empty.FloatCountAuthorizerPlacement = 0
		End If
		Return _empty
	End Get
End Property

''' <summary>
''' Returns a PropertyInfoCollection, containing property info for all Properties of this object
''' </summary>
Public Shared Function PropertyInformation() As PropertyInfoCollection
	Dim col As New PropertyInfoCollection
	Dim t As type = GetType(FloatCountSettings)
	' Type.GetProperty returns Nothing for a name that matches no public property, so these
	' strings must follow any property rename.
	col.Add(t.GetProperty("FloatCountSettingsID"))
	col.Add(t.GetProperty("Description"))
	col.Add(t.GetProperty("UseBlindCount"))
	col.Add(t.GetProperty("CashCountDisplay"))
	col.Add(t.GetProperty("AllowRelease"))
	col.Add(t.GetProperty("AllowVariance"))
	col.Add(t.GetProperty("ShowRegisters"))
	col.Add(t.GetProperty("ShowLooseCoins"))
	col.Add(t.GetProperty("ShowWitnessForMorning"))
	col.Add(t.GetProperty("ShowWitnessForChangeOver"))
	col.Add(t.GetProperty("ShowWitnessForNight"))
	col.Add(t.GetProperty("ShowChangeRebank"))
	col.Add(t.GetProperty("ShowChangeReceive"))
	col.Add(t.GetProperty("ShowChangeSwap"))
	col.Add(t.GetProperty("ShowChangeBagNo"))
	col.Add(t.GetProperty("ChangeBagNoDefaultValue"))
	col.Add(t.GetProperty("VarianceToleranceForReason"))
	col.Add(t.GetProperty("VarianceToleranceForNotification"))
	col.Add(t.GetProperty("ShowDisclaimers"))
	col.Add(t.GetProperty("ShowComment"))
	col.Add(t.GetProperty("AutoPopulateRegisters"))
	col.Add(t.GetProperty("RecountAllowance"))
	col.Add(t.GetProperty("ShowFinalMessage"))
	col.Add(t.GetProperty("PrintOnVarianceFilePath"))
	col.Add(t.GetProperty("ShowBankingInfo"))
	col.Add(t.GetProperty("BankingDenominationCutoff"))
	col.Add(t.GetProperty("UseChangeFund"))
	col.Add(t.GetProperty("ChangeReceiveCashCountDisplay"))
	col.Add(t.GetProperty("ChangeRebankCashCountDisplay"))
	col.Add(t.GetProperty("ShowWitnessForChangeReceive"))
	col.Add(t.GetProperty("ShowWitnessForChangeRebank"))
	col.Add(t.GetProperty("SyncOffline"))
	col.Add(t.GetProperty("SingleAuthorisationButton"))
	col.Add(t.GetProperty("AllowBagNumberEdit"))
	col.Add(t.GetProperty("ShowTargetStoreFloat"))
	col.Add(t.GetProperty("RegisterConfirmationEnabled"))
	col.Add(t.GetProperty("EnforceSeparateAuthorisingUsers"))
	col.Add(t.GetProperty("ShowCustom1OnChangeReceived"))
	col.Add(t.GetProperty("ShowCustom1OnChangeRebank"))
	col.Add(t.GetProperty("ShowCustom2OnChangeRebank"))
	col.Add(t.GetProperty("AllowNegativeEntries"))
	col.Add(t.GetProperty("TabOrderChangeBeforeFloatCount"))
	col.Add(t.GetProperty("ShowChangeFundDetail"))
	col.Add(t.GetProperty("LockPastFloatCount"))
	col.Add(t.GetProperty("ShowCustomField2"))
	col.Add(t.GetProperty("ShowCustomField3"))
	col.Add(t.GetProperty("FloatCountAuthorizerPlacement"))
	Return col
End Function

''' <summary>
''' Returns a PropertyInfoCollection, containing property info for all Properties of this object
'''
''' </summary>
''' <remarks>
''' Returns the same set of properties of this object that are populated when using an <see cref="IDataReader"/>
'''
''' </remarks>
Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
	' This is the same list because the reader constructor reads a column for every property.
	Return PropertyInformation
End Function

End Class
