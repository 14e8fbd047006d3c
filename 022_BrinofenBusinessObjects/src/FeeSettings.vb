' Holds one fee settings record as a FeeSetting business object and loads lists of them from a
' data reader. A FeeSetting is built from explicit values, from the current row of an IDataReader
' or an IDictionary, or taken from the shared Empty instance. It exposes its fifteen values as a
' lazily cached name-to-value dictionary through Items and as reflected properties through
' PropertyInformation. Every property setter clears that cache so Items follows the current
' fields. FeeSettingList reads each row of a reader into a FeeSetting and can turn itself back
' into an MxBusinessObjectDataReader over the same property set.
Imports System.Configuration
Imports System.Data
Imports RENVATEC.Utilities
Imports System.Data.Common

<Serializable()> _
Public Class FeeSetting
	Inherits MxBusinessObject

#Region "Fields"
	''' <summary>
	''' Backing fields are hidden from debugger variable windows so the public properties show
	''' instead.
	''' </summary>
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _feeSettingsID As Integer
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _description As String
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _feeRemittanceCycle As Short
	''' <summary>
	''' Short.MinValue, which is -32768, is the default passed by both loading constructors and the
	''' value held by Empty.
	''' </summary>
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _polledSalesThreshold As Decimal
	''' <summary>
	''' Decimal.MinValue is the loading default and the Empty value, which keeps it apart from a
	''' real threshold of zero.
	''' </summary>
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _canAuthoriseFees As Boolean
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _canAuthoriseInvoices As Boolean
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _canAuthorisePayments As Boolean
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _canAuthorisePeriod As Boolean
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _canInvoiceStores As Boolean
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _includeFeesInPayment As Boolean
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _includeInvoicesInPayment As Boolean
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _showFeeAccountingExportable As Boolean
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _showFeeBankingExportable As Boolean
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _includeInvoiceStepInBA As Boolean
	''' <summary>
	''' Nullable, so the absence of a zone is HasValue False rather than a sentinel number like the
	''' other numeric fields use.
	''' </summary>
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _defaultBASelectedZoneID As Nullable(Of Int32)

	''' <summary>
	''' Shared instance handed out by Empty; it is created on first access.
	''' </summary>
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private Shared _empty As FeeSetting
	''' <summary>
	''' Cache for Items; Nothing means it must be rebuilt from the fields on the next read.
	''' </summary>
	Private _items As Dictionary(Of String, Object)
#End Region

#Region "Properties"
	''' <summary>
	''' Items and the constructors use the backing fields, so an override of this or any other
	''' property here does not change what Items reports.
	''' </summary>
	Public Overridable Property FeeSettingsID() As Integer
		Get
			Return _feeSettingsID
		End Get
		Set(ByVal value As Integer)
			_feeSettingsID = value
			' Each setter in this class clears _items in the same way; a new property must do so
			' too, or Items goes stale.
			_items = Nothing
		End Set
	End Property

	Public Overridable Property Description() As String
		Get
			Return _description
		End Get
		Set(ByVal value As String)
			_description = value
			_items = Nothing
		End Set
	End Property

	Public Overridable Property FeeRemittanceCycle() As Short
		Get
			Return _feeRemittanceCycle
		End Get
		Set(ByVal value As Short)
			_feeRemittanceCycle = value
			_items = Nothing
		End Set
	End Property

	Public Overridable Property PolledSalesThreshold() As Decimal
		Get
			Return _polledSalesThreshold
		End Get
		Set(ByVal value As Decimal)
			_polledSalesThreshold = value
			_items = Nothing
		End Set
	End Property

	Public Overridable Property CanAuthoriseFees() As Boolean
		Get
			Return _canAuthoriseFees
		End Get
		Set(ByVal value As Boolean)
			_canAuthoriseFees = value
			_items = Nothing
		End Set
	End Property

	Public Overridable Property CanAuthoriseInvoices() As Boolean
		Get
			Return _canAuthoriseInvoices
		End Get
		Set(ByVal value As Boolean)
			_canAuthoriseInvoices = value
			_items = Nothing
		End Set
	End Property

	Public Overridable Property CanAuthorisePayments() As Boolean
		Get
			Return _canAuthorisePayments
		End Get
		Set(ByVal value As Boolean)
			_canAuthorisePayments = value
			_items = Nothing
		End Set
	End Property

	Public Overridable Property CanAuthorisePeriod() As Boolean
		Get
			Return _canAuthorisePeriod
		End Get
		Set(ByVal value As Boolean)
			_canAuthorisePeriod = value
			_items = Nothing
		End Set
	End Property

	Public Overridable Property CanInvoiceStores() As Boolean
		Get
			Return _canInvoiceStores
		End Get
		Set(ByVal value As Boolean)
			_canInvoiceStores = value
			_items = Nothing
		End Set
	End Property

	Public Overridable Property IncludeFeesInPayment() As Boolean
		Get
			Return _includeFeesInPayment
		End Get
		Set(ByVal value As Boolean)
			_includeFeesInPayment = value
			_items = Nothing
		End Set
	End Property

	Public Overridable Property IncludeInvoicesInPayment() As Boolean
		Get
			Return _includeInvoicesInPayment
		End Get
		Set(ByVal value As Boolean)
			_includeInvoicesInPayment = value
			_items = Nothing
		End Set
	End Property

	Public Overridable Property ShowFeeAccountingExportable() As Boolean
		Get
			Return _showFeeAccountingExportable
		End Get
		Set(ByVal value As Boolean)
			_showFeeAccountingExportable = value
			_items = Nothing
		End Set
	End Property

	Public Overridable Property ShowFeeBankingExportable() As Boolean
		Get
			Return _showFeeBankingExportable
		End Get
		Set(ByVal value As Boolean)
			_showFeeBankingExportable = value
			_items = Nothing
		End Set
	End Property

	Public Overridable Property IncludeInvoiceStepInBA() As Boolean
		Get
			Return _includeInvoiceStepInBA
		End Get
		Set(ByVal value As Boolean)
			_includeInvoiceStepInBA = value
			_items = Nothing
		End Set
	End Property

	''' <summary>
	''' Items boxes this field, and a Nullable with no value boxes to Nothing, so the Items entry is
	''' then Nothing rather than a number.
	''' </summary>
	Public Overridable Property DefaultBASelectedZoneID() As Nullable(Of Int32)
		Get
			Return _defaultBASelectedZoneID
		End Get
		Set(ByVal value As Nullable(Of Int32))
			_defaultBASelectedZoneID = value
			_items = Nothing
		End Set
	End Property
#End Region

#Region "Constructors"
	Public Sub New()
	End Sub

    ''' <summary>
    ''' Assigns all fifteen fields directly in declaration order. _items is still Nothing, so Items
    ''' builds fresh on its first read.
    ''' </summary>
    Public Sub New( _
            ByVal feeSettingsID As Integer, _
            ByVal description As String, _
            ByVal feeRemittanceCycle As Short, _
            ByVal polledSalesThreshold As Decimal, _
            ByVal canAuthoriseFees As Boolean, _
            ByVal canAuthoriseInvoices As Boolean, _
            ByVal canAuthorisePayments As Boolean, _
            ByVal canAuthorisePeriod As Boolean, _
            ByVal canInvoiceStores As Boolean, _
            ByVal includeFeesInPayment As Boolean, _
            ByVal includeInvoicesInPayment As Boolean, _
            ByVal showFeeAccountingExportable As Boolean, _
            ByVal showFeeBankingExportable As Boolean, _
            ByVal includeInvoiceStepInBA As Boolean, _
            ByVal defaultBASelectedZoneID As Nullable(Of Int32))
        _feeSettingsID = feeSettingsID
        _description = description
        _feeRemittanceCycle = feeRemittanceCycle
        _polledSalesThreshold = polledSalesThreshold
        _canAuthoriseFees = canAuthoriseFees
        _canAuthoriseInvoices = canAuthoriseInvoices
        _canAuthorisePayments = canAuthorisePayments
        _canAuthorisePeriod = canAuthorisePeriod
        _canInvoiceStores = canInvoiceStores
        _includeFeesInPayment = includeFeesInPayment
        _includeInvoicesInPayment = includeInvoicesInPayment
        _showFeeAccountingExportable = showFeeAccountingExportable
        _showFeeBankingExportable = showFeeBankingExportable
        _includeInvoiceStepInBA = includeInvoiceStepInBA
        _defaultBASelectedZoneID = defaultBASelectedZoneID
    End Sub

    ''' <summary>
    ''' Reads only the row the reader is on now, so the caller must have called Read first. The
    ''' defaults passed are False for the flags, the type's MinValue for the numbers, Nothing for
    ''' Description and Nothing for the zone ID.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _feeSettingsID = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "FeeSettingsID", Integer.MinValue)
        _description = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Description", Nothing)
        _feeRemittanceCycle = MxDataUtility.TryGetValueFromReader(Of Short)(reader, "FeeRemittanceCycle", Short.MinValue)
        _polledSalesThreshold = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "PolledSalesThreshold", Decimal.MinValue)
        _canAuthoriseFees = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "CanAuthoriseFees", False)
        _canAuthoriseInvoices = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "CanAuthoriseInvoices", False)
        _canAuthorisePayments = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "CanAuthorisePayments", False)
        _canAuthorisePeriod = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "CanAuthorisePeriod", False)
        _canInvoiceStores = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "CanInvoiceStores", False)
        _includeFeesInPayment = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "IncludeFeesInPayment", False)
        _includeInvoicesInPayment = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "IncludeInvoicesInPayment", False)
        _showFeeAccountingExportable = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "ShowFeeAccountingExportable", False)
        _showFeeBankingExportable = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "ShowFeeBankingExportable", False)
        _includeInvoiceStepInBA = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "IncludeInvoiceStepInBA", False)
        ' The type argument is Nullable(Of Integer), so the Nothing default here means no value
        ' rather than zero.
        _defaultBASelectedZoneID = MxDataUtility.TryGetValueFromReader(Of Nullable(Of Integer))(reader, "DefaultBASelectedZoneID", Nothing)
        ' FeeSettingList passes False so its loop can keep reading the same reader after each row.
        If closeAfterRead Then reader.Close()
    End Sub

    ''' <summary>
    ''' Uses the same key names and defaults as the reader constructor, except that Description
    ''' defaults to String.Empty instead of Nothing.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        _feeSettingsID = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "FeeSettingsID", Integer.MinValue)
        _description = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Description", String.Empty)
        _feeRemittanceCycle = MxDataUtility.TryGetValueFromDictionary(Of Short)(dictionary, "FeeRemittanceCycle", Short.MinValue)
        _polledSalesThreshold = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "PolledSalesThreshold", Decimal.MinValue)
        _canAuthoriseFees = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "CanAuthoriseFees", False)
        _canAuthoriseInvoices = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "CanAuthoriseInvoices", False)
        _canAuthorisePayments = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "CanAuthorisePayments", False)
        _canAuthorisePeriod = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "CanAuthorisePeriod", False)
        _canInvoiceStores = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "CanInvoiceStores", False)
        _includeFeesInPayment = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "IncludeFeesInPayment", False)
        _includeInvoicesInPayment = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "IncludeInvoicesInPayment", False)
        _showFeeAccountingExportable = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowFeeAccountingExportable", False)
        _showFeeBankingExportable = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowFeeBankingExportable", False)
        _includeInvoiceStepInBA = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "IncludeInvoiceStepInBA", False)
        _defaultBASelectedZoneID = MxDataUtility.TryGetValueFromDictionary(Of Nullable(Of Int32))(dictionary, "DefaultBASelectedZoneID", Nothing)
    End Sub

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Built once and reused until a setter resets _items. Entries are copies taken at build time,
    ''' in the same order as PropertyInformation, and XmlIgnore keeps this cache out of XML output.
    ''' For example, setting CanAuthoriseFees = True after a read discards the old dictionary, and
    ''' the next read shows True.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("FeeSettingsID", _feeSettingsID)
                _items.Add("Description", _description)
                _items.Add("FeeRemittanceCycle", _feeRemittanceCycle)
                _items.Add("PolledSalesThreshold", _polledSalesThreshold)
                _items.Add("CanAuthoriseFees", _canAuthoriseFees)
                _items.Add("CanAuthoriseInvoices", _canAuthoriseInvoices)
                _items.Add("CanAuthorisePayments", _canAuthorisePayments)
                _items.Add("CanAuthorisePeriod", _canAuthorisePeriod)
                _items.Add("CanInvoiceStores", _canInvoiceStores)
                _items.Add("IncludeFeesInPayment", _includeFeesInPayment)
                _items.Add("IncludeInvoicesInPayment", _includeInvoicesInPayment)
                _items.Add("ShowFeeAccountingExportable", _showFeeAccountingExportable)
                _items.Add("ShowFeeBankingExportable", _showFeeBankingExportable)
                _items.Add("IncludeInvoiceStepInBA", _includeInvoiceStepInBA)
                _items.Add("DefaultBASelectedZoneID", _defaultBASelectedZoneID)
            End If
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' Created on first use, after which every caller gets the same instance. Its values match the
    ''' dictionary constructor's defaults: MinValue numbers, String.Empty, all flags False and no
    ''' zone.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As FeeSetting
        Get
            If _empty Is Nothing Then
                _empty = New FeeSetting
                With _empty
                    .FeeSettingsID = Integer.MinValue
                    .Description = String.Empty
                    .FeeRemittanceCycle = Short.MinValue
                    .PolledSalesThreshold = Decimal.MinValue
                    .CanAuthoriseFees = False
                    .CanAuthoriseInvoices = False
                    .CanAuthorisePayments = False
                    .CanAuthorisePeriod = False
                    .CanInvoiceStores = False
                    .IncludeFeesInPayment = False
                    .IncludeInvoicesInPayment = False
                    .ShowFeeAccountingExportable = False
                    .ShowFeeBankingExportable = False
                    .IncludeInvoiceStepInBA = False
                    ' Assigning Nothing to a Nullable(Of Int32) leaves it without a value, not
                    ' zero.
                    .DefaultBASelectedZoneID = Nothing
                End With
            End If
            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' Reflects the fifteen public properties in the same order as the Items keys, building a new
    ''' collection on each call. A property added to the class must be added here to be part of the
    ''' set that CreateReader passes to MxBusinessObjectDataReader.
    ''' </summary>
    Public Shared Function PropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        Dim info As New RENVATEC.Utilities.PropertyInfoCollection()
        Dim type As Type = GetType(FeeSetting)
        info.Add(type.GetProperty("FeeSettingsID"))
        info.Add(type.GetProperty("Description"))
        info.Add(type.GetProperty("FeeRemittanceCycle"))
        info.Add(type.GetProperty("PolledSalesThreshold"))
        info.Add(type.GetProperty("CanAuthoriseFees"))
        info.Add(type.GetProperty("CanAuthoriseInvoices"))
        info.Add(type.GetProperty("CanAuthorisePayments"))
        info.Add(type.GetProperty("CanAuthorisePeriod"))
        info.Add(type.GetProperty("CanInvoiceStores"))
        info.Add(type.GetProperty("IncludeFeesInPayment"))
        info.Add(type.GetProperty("IncludeInvoicesInPayment"))
        info.Add(type.GetProperty("ShowFeeAccountingExportable"))
        info.Add(type.GetProperty("ShowFeeBankingExportable"))
        info.Add(type.GetProperty("IncludeInvoiceStepInBA"))
        info.Add(type.GetProperty("DefaultBASelectedZoneID"))
        Return info
    End Function

    ''' <summary>
    ''' Returns exactly the PropertyInformation set; FeeSettingList.CreateReader reaches it through
    ''' this method.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        Return FeeSetting.PropertyInformation()
    End Function
#End Region

End Class

<Serializable()> _
Public Class FeeSettingList
    Inherits List(Of FeeSetting)

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Advances the reader through all rows and builds one FeeSetting each, passing False so the
    ''' per-row constructor never closes the reader mid-loop. Afterwards the reader is closed only
    ''' if closeAfterRead is True and it is still open, so a caller passing False keeps the reader
    ''' open. No rows gives an empty list.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        MyBase.New()
        Do While reader.Read()
            Me.Add(New FeeSetting(reader, False))
        Loop
        If Not reader.IsClosed() Then
            If closeAfterRead Then
                reader.Close()
            End If
        End If
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' Array covariance lets the FeeSetting array fill a list of MxBusinessObject. The new list
    ''' holds the same object references, but changes to the list itself do not affect this one.
    ''' </summary>
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(Me.ToArray())
    End Function

    ''' <summary>
    ''' Pairs this list with FeeSetting.ReaderPropertyInformation so the settings can be consumed as
    ''' a data reader.
    ''' </summary>
    Public Function CreateReader() As MxBusinessObjectDataReader(Of FeeSetting)
        Return (New MxBusinessObjectDataReader(Of FeeSetting)(Me, FeeSetting.ReaderPropertyInformation()))
    End Function
#End Region

End Class
