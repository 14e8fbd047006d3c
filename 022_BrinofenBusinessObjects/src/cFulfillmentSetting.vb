' Holds one fulfillment setting (an integer id, a description, two legend strings, two list
' strings and two pick and pack flags) and a list type that loads many from a data reader. It
' follows the same pattern as the other business objects: loading constructors with fallbacks,
' setters that clear a lazily rebuilt Items dictionary, and a shared Empty instance. Unlike the
' numeric types, the string fallbacks differ between loaders: the reader constructor passes
' Nothing, while the dictionary constructor and Empty use String.Empty.
Option Explicit On
Option Strict On

Imports System
Imports System.Xml.Serialization
Imports Brinofen.Common.Exceptions
Imports Brinofen.Common.Utilities
Imports Brinofen.CommonIO.Utilities
Imports RENVATEC.Utilities

''' <summary>
''' Code that checks whether a string property still holds its fallback must allow for both Nothing
''' and String.Empty, depending on which constructor built the object.
''' </summary>
<Serializable()> Public Class FulfillmentSetting
	Inherits MxBusinessObject

#Region " Constructors "
	Public Sub New()
	End Sub

	''' <summary>
	''' Stores the arguments as given, including Nothing strings, and leaves _items unset.
	''' </summary>
	Public Sub New(ByVal fulfillmentSettingsID As Integer, ByVal description As String, ByVal orderLegend As String, ByVal orderDetailLegend As String, ByVal orderQuickFilterList As String, ByVal stockAllocationMethodList As String, ByVal includePick As Boolean, ByVal includePack As Boolean)
		_fulfillmentSettingsID = fulfillmentSettingsID
		_description = description
		_orderLegend = orderLegend
		_orderDetailLegend = orderDetailLegend
		_orderQuickFilterList = orderQuickFilterList
		_stockAllocationMethodList = stockAllocationMethodList
		_includePick = includePick
		_includePack = includePack
	End Sub

	''' <summary>
	''' Reads the current row only, and closes the reader afterwards unless closeAfterRead is False.
	''' </summary>
	Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
		_fulfillmentSettingsID = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "FulfillmentSettingsID", Integer.MinValue)
		' Strings fall back to Nothing here, not String.Empty, so a loaded Description can differ
		' from Empty.Description even when both stand for "no value".
		_description = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Description", Nothing)
		_orderLegend = MxDataUtility.TryGetValueFromReader(Of String)(reader, "OrderLegend", Nothing)
		_orderDetailLegend = MxDataUtility.TryGetValueFromReader(Of String)(reader, "OrderDetailLegend", Nothing)
		_orderQuickFilterList = MxDataUtility.TryGetValueFromReader(Of String)(reader, "OrderQuickFilterList", Nothing)
		_stockAllocationMethodList = MxDataUtility.TryGetValueFromReader(Of String)(reader, "StockAllocationMethodList", Nothing)
		' The Boolean fallback is False, so a False from the helper cannot be told apart from the
		' fallback.
		_includePick = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "IncludePick", False)
		_includePack = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "IncludePack", False)
		If closeAfterRead Then reader.Close()
	End Sub

	Public Sub New(ByVal dictionary As IDictionary)
		_fulfillmentSettingsID = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "FulfillmentSettingsID", Integer.MinValue)
		' String.Empty is used here where the reader constructor passes Nothing; the two loaders
		' can therefore give different results for the same missing value.
		_description = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Description", String.Empty)
		_orderLegend = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "OrderLegend", String.Empty)
		_orderDetailLegend = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "OrderDetailLegend", String.Empty)
		_orderQuickFilterList = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "OrderQuickFilterList", String.Empty)
		_stockAllocationMethodList = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "StockAllocationMethodList", String.Empty)
		_includePick = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "IncludePick", False)
		_includePack = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "IncludePack", False)
	End Sub

	''' <summary>
	''' Copies through the property setters, so _items is cleared for each assignment. The String
	''' values are shared by reference, which cannot affect the source because .NET strings are
	''' immutable. A Nothing source fails on the first property read.
	''' </summary>
	Public Sub New(ByVal source As FulfillmentSetting)
		FulfillmentSettingsID = source.FulfillmentSettingsID
		Description = source.Description
		OrderLegend = source.OrderLegend
		OrderDetailLegend = source.OrderDetailLegend
		OrderQuickFilterList = source.OrderQuickFilterList
		StockAllocationMethodList = source.StockAllocationMethodList
		IncludePick = source.IncludePick
		IncludePack = source.IncludePack
	End Sub
#End Region

#Region " Public Properties "
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _fulfillmentSettingsID As Integer
	Public Property FulfillmentSettingsID() As Integer
		Get
			Return _fulfillmentSettingsID
		End Get
		Set(ByVal value As Integer)
			_fulfillmentSettingsID = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _description As String
	Public Property Description() As String
		Get
			Return _description
		End Get
		Set(ByVal value As String)
			_description = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _orderLegend As String
	Public Property OrderLegend() As String
		Get
			Return _orderLegend
		End Get
		Set(ByVal value As String)
			_orderLegend = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _orderDetailLegend As String
	Public Property OrderDetailLegend() As String
		Get
			Return _orderDetailLegend
		End Get
		Set(ByVal value As String)
			_orderDetailLegend = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _orderQuickFilterList As String
	Public Property OrderQuickFilterList() As String
		Get
			Return _orderQuickFilterList
		End Get
		Set(ByVal value As String)
			_orderQuickFilterList = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _stockAllocationMethodList As String
	Public Property StockAllocationMethodList() As String
		Get
			Return _stockAllocationMethodList
		End Get
		Set(ByVal value As String)
			_stockAllocationMethodList = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _includePick As Boolean
	Public Property IncludePick() As Boolean
		Get
			Return _includePick
		End Get
		Set(ByVal value As Boolean)
			_includePick = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _includePack As Boolean
	Public Property IncludePack() As Boolean
		Get
			Return _includePack
		End Get
		Set(ByVal value As Boolean)
			_includePack = value
			_items = Nothing
		End Set
	End Property

#End Region

#Region " Items "
	Private _items As Dictionary(Of String, Object)
	''' <summary>
	''' String entries may be Nothing when the object came from the reader constructor. Callers
	''' reading values out of this dictionary must handle that case.
	''' </summary>
	<XmlIgnore()> Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
		Get
			If (_items Is Nothing) Then
				_items = New Dictionary(Of String, Object)
				_items.Add("FulfillmentSettingsID", _fulfillmentSettingsID)
				_items.Add("Description", _description)
				_items.Add("OrderLegend", _orderLegend)
				_items.Add("OrderDetailLegend", _orderDetailLegend)
				_items.Add("OrderQuickFilterList", _orderQuickFilterList)
				_items.Add("StockAllocationMethodList", _stockAllocationMethodList)
				_items.Add("IncludePick", _includePick)
				_items.Add("IncludePack", _includePack)
			End If
			Return _items
		End Get
	End Property

#End Region

#Region " Shared Properties "
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private Shared _empty As FulfillmentSetting
	Public Shared ReadOnly Property Empty() As FulfillmentSetting
		Get
			' Created once and shared by every caller, so setting a property on Empty changes it
			' for all later callers. Its strings are String.Empty, not Nothing.
			If (_empty Is Nothing) Then
				_empty = New FulfillmentSetting()
				With _empty
					.FulfillmentSettingsID = Integer.MinValue
					.Description = String.Empty
					.OrderLegend = String.Empty
					.OrderDetailLegend = String.Empty
					.OrderQuickFilterList = String.Empty
					.StockAllocationMethodList = String.Empty
					.IncludePick = False
					.IncludePack = False
				End With
			End If
			Return _empty
		End Get
	End Property
#End Region

End Class

<Serializable()> Public Class FulfillmentSettingList
	Inherits List(Of FulfillmentSetting)

#Region " Constructors "
	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Reads every remaining row and passes False so the shared reader stays open between rows,
	''' then closes it if it is still open.
	''' </summary>
	Public Sub New(ByVal reader As IDataReader)
		While reader.Read
			MyBase.Add(New FulfillmentSetting(reader, False))
		End While
		If Not reader.IsClosed Then reader.Close()
	End Sub
#End Region

	''' <summary>
	''' Produces a separate list of the same FulfillmentSetting objects typed as MxBusinessObject,
	''' through ToArray and array covariance.
	''' </summary>
	Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
		Return New List(Of MxBusinessObject)(Me.ToArray)
	End Function

End Class
