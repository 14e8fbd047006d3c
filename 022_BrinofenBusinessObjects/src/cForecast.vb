' Holds one forecast row for a sales item on a date and a list type that loads many such rows from
' a data reader. Each row carries actual, projected, fixed and adjusted values, each as a Decimal
' amount and an Integer count, plus three further Long ids. Objects come from a field-wise
' constructor, a data-reader constructor, a dictionary constructor or a copy constructor, and the
' loaders and Items all use the same column names. Each setter empties the cached Items
' dictionary, which is rebuilt on demand. Empty returns one shared instance holding the same
' MinValue and DATETIME_NULL fallbacks the loaders use.
Option Explicit On
Option Strict On

Imports System
Imports System.Xml.Serialization
Imports Brinofen.Common.Exceptions
Imports Brinofen.Common.Utilities
Imports Brinofen.CommonIO.Utilities
Imports RENVATEC.Utilities

''' <summary>
''' Amount fields are Decimal and count fields are Integer, so their fallbacks differ:
''' Decimal.MinValue for amounts and Integer.MinValue for counts, in the loaders and in Empty alike.
''' </summary>
<Serializable()> Public Class Forecast
	Inherits MxBusinessObject

#Region " Constructors "
	''' <summary>
	''' Leaves every field at its type default, not at the MinValue sentinels that Empty carries.
	''' </summary>
	Public Sub New()
	End Sub

	''' <summary>
	''' The date parameter and the Date property are written in brackets because Date is a Visual
	''' Basic keyword. Each argument goes straight into its field, and _items stays unset until
	''' Items is first read.
	''' </summary>
	Public Sub New(ByVal forecastAdjustedId As Long, ByVal forecastEntryId As Long, ByVal salesItemId As Long, ByVal [date] As Date, ByVal forecastFixedId As Long, ByVal amountActual As Decimal, ByVal amountProjected As Decimal, ByVal amountFixed As Decimal, ByVal amountAdjusted As Decimal, ByVal countActual As Integer, ByVal countProjected As Integer, ByVal countFixed As Integer, ByVal countAdjusted As Integer)
		_forecastAdjustedId = forecastAdjustedId
		_forecastEntryId = forecastEntryId
		_salesItemId = salesItemId
		_date = [date]
		_forecastFixedId = forecastFixedId
		_amountActual = amountActual
		_amountProjected = amountProjected
		_amountFixed = amountFixed
		_amountAdjusted = amountAdjusted
		_countActual = countActual
		_countProjected = countProjected
		_countFixed = countFixed
		_countAdjusted = countAdjusted
	End Sub

	''' <summary>
	''' Reads only the row the reader is currently on. Ids fall back to Long.MinValue, amounts to
	''' Decimal.MinValue, counts to Integer.MinValue and the date to MxConstants.DATETIME_NULL,
	''' matching Empty field for field.
	''' </summary>
	Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
		_forecastAdjustedId = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "ForecastAdjustedId", Long.MinValue)
		_forecastEntryId = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "ForecastEntryId", Long.MinValue)
		_salesItemId = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "SalesItemId", Long.MinValue)
		' The column is named Date, like the property. The helper is given
		' MxConstants.DATETIME_NULL as its fallback, the same value Empty uses.
		_date = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "Date", MxConstants.DATETIME_NULL)
		_forecastFixedId = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "ForecastFixedId", Long.MinValue)
		_amountActual = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "AmountActual", Decimal.MinValue)
		_amountProjected = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "AmountProjected", Decimal.MinValue)
		_amountFixed = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "AmountFixed", Decimal.MinValue)
		_amountAdjusted = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "AmountAdjusted", Decimal.MinValue)
		_countActual = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "CountActual", Integer.MinValue)
		_countProjected = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "CountProjected", Integer.MinValue)
		_countFixed = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "CountFixed", Integer.MinValue)
		_countAdjusted = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "CountAdjusted", Integer.MinValue)
		' ForecastList passes False here so that one reader can serve every row of its loop.
		If closeAfterRead Then reader.Close()
	End Sub

	''' <summary>
	''' Key names and fallbacks match the reader constructor, so the Items dictionary of another
	''' Forecast can be passed in.
	''' </summary>
	Public Sub New(ByVal dictionary As IDictionary)
		_forecastAdjustedId = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "ForecastAdjustedId", Long.MinValue)
		_forecastEntryId = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "ForecastEntryId", Long.MinValue)
		_salesItemId = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "SalesItemId", Long.MinValue)
		_date = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "Date", MxConstants.DATETIME_NULL)
		_forecastFixedId = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "ForecastFixedId", Long.MinValue)
		_amountActual = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "AmountActual", Decimal.MinValue)
		_amountProjected = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "AmountProjected", Decimal.MinValue)
		_amountFixed = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "AmountFixed", Decimal.MinValue)
		_amountAdjusted = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "AmountAdjusted", Decimal.MinValue)
		_countActual = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "CountActual", Integer.MinValue)
		_countProjected = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "CountProjected", Integer.MinValue)
		_countFixed = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "CountFixed", Integer.MinValue)
		_countAdjusted = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "CountAdjusted", Integer.MinValue)
	End Sub

	''' <summary>
	''' Copies through the public properties rather than the fields, so each assignment also clears
	''' _items. Every field is a value type, so the copy shares no state with source, and later
	''' changes to either object do not affect the other. Passing Nothing for source fails on the
	''' first property read.
	''' </summary>
	Public Sub New(ByVal source As Forecast)
		ForecastAdjustedId = source.ForecastAdjustedId
		ForecastEntryId = source.ForecastEntryId
		SalesItemId = source.SalesItemId
		[Date] = source.Date
		ForecastFixedId = source.ForecastFixedId
		AmountActual = source.AmountActual
		AmountProjected = source.AmountProjected
		AmountFixed = source.AmountFixed
		AmountAdjusted = source.AmountAdjusted
		CountActual = source.CountActual
		CountProjected = source.CountProjected
		CountFixed = source.CountFixed
		CountAdjusted = source.CountAdjusted
	End Sub
#End Region

#Region " Public Properties "
	Private _forecastAdjustedId As Long
	Public Property ForecastAdjustedId() As Long
		Get
			Return _forecastAdjustedId
		End Get
		Set(ByVal value As Long)
			_forecastAdjustedId = value
			' Every setter in this class ends the same way, so Items never returns a dictionary
			' built before the latest change.
			_items = Nothing
		End Set
	End Property

	Private _forecastEntryId As Long
	Public Property ForecastEntryId() As Long
		Get
			Return _forecastEntryId
		End Get
		Set(ByVal value As Long)
			_forecastEntryId = value
			_items = Nothing
		End Set
	End Property

	Private _salesItemId As Long
	Public Property SalesItemId() As Long
		Get
			Return _salesItemId
		End Get
		Set(ByVal value As Long)
			_salesItemId = value
			_items = Nothing
		End Set
	End Property

	Private _date As Date
	Public Property [Date]() As Date
		Get
			Return _date
		End Get
		Set(ByVal value As Date)
			_date = value
			_items = Nothing
		End Set
	End Property

	Private _forecastFixedId As Long
	Public Property ForecastFixedId() As Long
		Get
			Return _forecastFixedId
		End Get
		Set(ByVal value As Long)
			_forecastFixedId = value
			_items = Nothing
		End Set
	End Property

	Private _amountActual As Decimal
	Public Property AmountActual() As Decimal
		Get
			Return _amountActual
		End Get
		Set(ByVal value As Decimal)
			_amountActual = value
			_items = Nothing
		End Set
	End Property

	Private _amountProjected As Decimal
	Public Property AmountProjected() As Decimal
		Get
			Return _amountProjected
		End Get
		Set(ByVal value As Decimal)
			_amountProjected = value
			_items = Nothing
		End Set
	End Property

	Private _amountFixed As Decimal
	Public Property AmountFixed() As Decimal
		Get
			Return _amountFixed
		End Get
		Set(ByVal value As Decimal)
			_amountFixed = value
			_items = Nothing
		End Set
	End Property

	Private _amountAdjusted As Decimal
	Public Property AmountAdjusted() As Decimal
		Get
			Return _amountAdjusted
		End Get
		Set(ByVal value As Decimal)
			_amountAdjusted = value
			_items = Nothing
		End Set
	End Property

	Private _countActual As Integer
	Public Property CountActual() As Integer
		Get
			Return _countActual
		End Get
		Set(ByVal value As Integer)
			_countActual = value
			_items = Nothing
		End Set
	End Property

	Private _countProjected As Integer
	Public Property CountProjected() As Integer
		Get
			Return _countProjected
		End Get
		Set(ByVal value As Integer)
			_countProjected = value
			_items = Nothing
		End Set
	End Property

	Private _countFixed As Integer
	Public Property CountFixed() As Integer
		Get
			Return _countFixed
		End Get
		Set(ByVal value As Integer)
			_countFixed = value
			_items = Nothing
		End Set
	End Property

	Private _countAdjusted As Integer
	Public Property CountAdjusted() As Integer
		Get
			Return _countAdjusted
		End Get
		Set(ByVal value As Integer)
			_countAdjusted = value
			_items = Nothing
		End Set
	End Property

#End Region

#Region " Items "
	''' <summary>
	''' Cached dictionary for Items; Nothing until first read and again after any setter runs.
	''' </summary>
	Private _items As Dictionary(Of String, Object)
	''' <summary>
	''' Marked XmlIgnore so XML serialization writes only the properties, not this derived view.
	''' Keys are added in a fixed order and match the loader column names exactly.
	''' </summary>
	<XmlIgnore()> Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
		Get
			If (_items Is Nothing) Then
				_items = New Dictionary(Of String, Object)
				_items.Add("ForecastAdjustedId", _forecastAdjustedId)
				_items.Add("ForecastEntryId", _forecastEntryId)
				_items.Add("SalesItemId", _salesItemId)
				' Stored under "Date" to match the column name the reader and dictionary
				' constructors read.
				_items.Add("Date", _date)
				_items.Add("ForecastFixedId", _forecastFixedId)
				_items.Add("AmountActual", _amountActual)
				_items.Add("AmountProjected", _amountProjected)
				_items.Add("AmountFixed", _amountFixed)
				_items.Add("AmountAdjusted", _amountAdjusted)
				_items.Add("CountActual", _countActual)
				_items.Add("CountProjected", _countProjected)
				_items.Add("CountFixed", _countFixed)
				_items.Add("CountAdjusted", _countAdjusted)
			End If
			Return _items
		End Get
	End Property

#End Region

#Region " Shared Properties "
	Private Shared _empty As Forecast
	Public Shared ReadOnly Property Empty() As Forecast
		Get
			' Created once, then every caller of Empty receives the same object. Setting one of
			' its properties therefore changes the sentinel values for all later callers.
			If (_empty Is Nothing) Then
				_empty = New Forecast()
				With _empty
					.ForecastAdjustedId = Long.MinValue
					.ForecastEntryId = Long.MinValue
					.SalesItemId = Long.MinValue
					.Date = MxConstants.DATETIME_NULL
					.ForecastFixedId = Long.MinValue
					.AmountActual = Decimal.MinValue
					.AmountProjected = Decimal.MinValue
					.AmountFixed = Decimal.MinValue
					.AmountAdjusted = Decimal.MinValue
					.CountActual = Integer.MinValue
					.CountProjected = Integer.MinValue
					.CountFixed = Integer.MinValue
					.CountAdjusted = Integer.MinValue
				End With
			End If
			Return _empty
		End Get
	End Property
#End Region

End Class

<Serializable()> Public Class ForecastList
	Inherits List(Of Forecast)

#Region " Constructors "
	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Builds one Forecast per row until Read returns False. An empty result set leaves the list
	''' empty.
	''' </summary>
	Public Sub New(ByVal reader As IDataReader)
		While reader.Read
			' False keeps the reader open so the next Read can move on to the following row.
			MyBase.Add(New Forecast(reader, False))
		End While
		If Not reader.IsClosed Then reader.Close()
	End Sub
#End Region

	''' <summary>
	''' Returns a new list of the same Forecast objects typed as MxBusinessObject. The array from
	''' ToArray is converted through array covariance.
	''' </summary>
	Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
		Return New List(Of MxBusinessObject)(Me.ToArray)
	End Function

End Class
