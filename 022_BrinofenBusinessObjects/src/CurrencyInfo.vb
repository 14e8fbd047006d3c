' Holds one currency record, filled from explicit values, a data reader row or a dictionary, and
' exposes each field as a property whose setter clears a cached name-to-value Items dictionary.
' GetDenominationSet turns the comma-separated DenominationSet string into a DenominationSet
' object. It adds one Denomination for each numeric entry and raises a flag for each recognised
' face value. A shared Empty instance gives a placeholder with MinValue numbers and empty strings.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports Brinofen.Common
Imports RENVATEC.Utilities.MxDataUtility
Imports System.Collections.ObjectModel

<Serializable()>
Public Class CurrencyInfo
  Inherits MxBusinessObject

#Region " Constructors "

  ''' <summary>
  ''' Leaves CurrencyID and both rates at 0 and every string at Nothing. Empty differs: its numbers
  ''' are MinValue and its strings are String.Empty.
  ''' </summary>
  Public Sub New()
  End Sub

  ''' <summary>
  ''' Writes the backing fields directly rather than through the setters. _items is still Nothing,
  ''' so the first Items read builds the dictionary from these values.
  ''' </summary>
  Public Sub New(ByVal currencyID As Int64, ByVal currencyCode As String, ByVal title As String, ByVal conversionRate As Double, ByVal reportingRate As Double, ByVal symbol As String, ByVal denominatonCode As String, ByVal format As String, ByVal decimalSep As String, ByVal thousandsSep As String, ByVal denominationSet As String, ByVal minorSymbol As String)

    _currencyID = currencyID
    _currencyCode = currencyCode
    _title = title
    _conversionRate = conversionRate
    _reportingRate = reportingRate
    _symbol = symbol
    _denominatonCode = denominatonCode
    _format = format
    _decimalSep = decimalSep
    _thousandsSep = thousandsSep
    _denominationSet = denominationSet
    _minorSymbol = minorSymbol
  End Sub

  ''' <summary>
  ''' Reads only the row the reader is already on and never calls Read itself. Each column is looked
  ''' up by name, with the third argument as its fallback: Int64.MinValue or Double.MinValue for
  ''' numbers and Nothing for strings.
  ''' </summary>
  Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)

    _currencyID = TryGetValueFromReader(Of Int64)(reader, "CurrencyID", Int64.MinValue)
    _currencyCode = TryGetValueFromReader(Of String)(reader, "CurrencyCode", Nothing)
    _title = TryGetValueFromReader(Of String)(reader, "Title", Nothing)
    _conversionRate = TryGetValueFromReader(Of Double)(reader, "ConversionRate", Double.MinValue)
    _reportingRate = TryGetValueFromReader(Of Double)(reader, "ReportingRate", Double.MinValue)
    _symbol = TryGetValueFromReader(Of String)(reader, "Symbol", Nothing)
    _denominatonCode = TryGetValueFromReader(Of String)(reader, "DenominatonCode", Nothing)
    _format = TryGetValueFromReader(Of String)(reader, "Format", Nothing)
    _decimalSep = TryGetValueFromReader(Of String)(reader, "DecimalSep", Nothing)
    _thousandsSep = TryGetValueFromReader(Of String)(reader, "ThousandsSep", Nothing)
    _denominationSet = TryGetValueFromReader(Of String)(reader, "DenominationSet", Nothing)
    _minorSymbol = TryGetValueFromReader(Of String)(reader, "MinorSymbol", Nothing)

    ' The reader is closed by default, so a caller building objects from several rows must pass
    ' False or its next Read will fail.
    If closeAfterRead = True Then reader.Close()
  End Sub

  ''' <summary>
  ''' Strings fall back to String.Empty here but to Nothing in the reader constructor, so the two
  ''' sources differ for absent text fields. GetDenominationSet treats both as no denominations.
  ''' </summary>
  Public Sub New(ByVal dictionary As IDictionary)

    _currencyID = TryGetValueFromDictionary(Of Int64)(dictionary, "CurrencyID", Int64.MinValue)
    _currencyCode = TryGetValueFromDictionary(Of String)(dictionary, "CurrencyCode", String.Empty)
    _title = TryGetValueFromDictionary(Of String)(dictionary, "Title", String.Empty)
    _conversionRate = TryGetValueFromDictionary(Of Double)(dictionary, "ConversionRate", Double.MinValue)
    _reportingRate = TryGetValueFromDictionary(Of Double)(dictionary, "ReportingRate", Double.MinValue)
    _symbol = TryGetValueFromDictionary(Of String)(dictionary, "Symbol", String.Empty)
    _denominatonCode = TryGetValueFromDictionary(Of String)(dictionary, "DenominatonCode", String.Empty)
    _format = TryGetValueFromDictionary(Of String)(dictionary, "Format", String.Empty)
    _decimalSep = TryGetValueFromDictionary(Of String)(dictionary, "DecimalSep", String.Empty)
    _thousandsSep = TryGetValueFromDictionary(Of String)(dictionary, "ThousandsSep", String.Empty)
    _denominationSet = TryGetValueFromDictionary(Of String)(dictionary, "DenominationSet", String.Empty)
    _minorSymbol = TryGetValueFromDictionary(Of String)(dictionary, "MinorSymbol", String.Empty)
  End Sub

#End Region

#Region " Methods "

  ''' <summary>
  ''' Parses on every call, with no caching. An empty or Nothing DenominationSet string returns a
  ''' fresh DenominationSet with nothing added.
  ''' </summary>
  Public Function GetDenominationSet() As DenominationSet

    Dim denomSet As New DenominationSet

    If Not String.IsNullOrEmpty(DenominationSet) Then
      denomSet = ParseDenominationSet(DenominationSet)
    End If
    Return denomSet
  End Function

  ''' <summary>
  ''' Traced example: for "D20R5,d50", the first entry has its R suffix split off, giving
  ''' replacement 5 and "D20", then value 20, name "Maj20", display factor 1, Symbol, and the Maj20
  ''' flag. The second entry gives value 50, name "Min50", display factor 100, MinorSymbol, and the
  ''' Min50 flag.
  ''' </summary>
  Private Function ParseDenominationSet(ByVal denomString As String) As DenominationSet

    Dim resultDenominationSet As New DenominationSet()
    ' Entries are split on bare commas with no trimming. So " d50" keeps its leading space, takes
    ' "d50" as its value string, fails IsNumeric and is dropped.
    Dim denomArray() As String = Split(denomString, ",")
    For Each denomination As String In denomArray
      Dim replacement As Integer = 0
      ' Only the first R counts: the text after it becomes the replacement. A non-numeric suffix
      ' leaves replacement at 0, because TryParse writes 0 on failure.
      If denomination.Contains("R") Then
        Integer.TryParse(denomination.Substring(denomination.IndexOf("R") + 1), replacement)
        denomination = denomination.Substring(0, denomination.IndexOf("R"))
      End If
      ' Skips an empty slot, such as between two adjacent commas, or an entry that was only an R
      ' suffix. A lone "D" passes this check but then fails IsNumeric on its empty value string.
      If denomination.Length = 0 Then Continue For
      Dim valueString As String = denomination.Substring(1)
      If IsNumeric(valueString) Then
        Dim value As Double = CType(valueString, Double)
        Dim name As String
        Dim displayFactor As Integer
        Dim denominationSymbol As String
        ' Any first character other than "D" takes the minor branch. An unknown prefix therefore
        ' still yields a Denomination with factor 100 and MinorSymbol, but none of the flags below
        ' is set for it.
        If (denomination.Substring(0, 1) = "D") Then
          name = denomination.Replace("D", "Maj")
          displayFactor = 1
          denominationSymbol = Me.Symbol
        Else
          name = denomination.Replace("d", "Min")
          displayFactor = 100
          denominationSymbol = Me.MinorSymbol
        End If
        ' Every numeric entry is added to Denominations in string order, including values that
        ' match no flag case below. A value listed twice is added twice.
        Dim resultDenomination As New Denomination(name, value, displayFactor, replacement, denominationSymbol)
        resultDenominationSet.Denominations.Add(resultDenomination)
        Dim majMin As String = denomination.Substring(0, 1)
        ' Flags are set only for exact face values. 0.5 and 0.25 compare exactly as Doubles, while
        ' a value such as 3 or 0.3 stays in Denominations with no flag.
        Select Case majMin
          Case "D"
            Select Case value
              Case 500000
                resultDenominationSet.Maj500000 = True
              Case 200000
                resultDenominationSet.Maj200000 = True
              Case 100000
                resultDenominationSet.Maj100000 = True
              Case 50000
                resultDenominationSet.Maj50000 = True
              Case 20000
                resultDenominationSet.Maj20000 = True
              Case 10000
                resultDenominationSet.Maj10000 = True
              Case 5000
                resultDenominationSet.Maj5000 = True
              Case 2000
                resultDenominationSet.Maj2000 = True
              Case 0.5
                resultDenominationSet.MajHalf = True
              Case 0.25
                resultDenominationSet.MajQuarter = True
              Case 1000
                resultDenominationSet.Maj1000 = True
              Case 500
                resultDenominationSet.Maj500 = True
              Case 200
                resultDenominationSet.Maj200 = True
              Case 100
                resultDenominationSet.Maj100 = True
              Case 50
                resultDenominationSet.Maj50 = True
              Case 20
                resultDenominationSet.Maj20 = True
              Case 10
                resultDenominationSet.Maj10 = True
              Case 5
                resultDenominationSet.Maj5 = True
              Case 2
                resultDenominationSet.Maj2 = True
              Case 1
                resultDenominationSet.Maj1 = True
            End Select
          ' Minor flags exist only for 50, 25, 20, 10, 5, 2 and 1.
          Case "d"
            Select Case value
              Case 50
                resultDenominationSet.Min50 = True
              Case 25
                resultDenominationSet.Min25 = True
              Case 20
                resultDenominationSet.Min20 = True
              Case 10
                resultDenominationSet.Min10 = True
              Case 5
                resultDenominationSet.Min5 = True
              Case 2
                resultDenominationSet.Min2 = True
              Case 1
                resultDenominationSet.Min1 = True
            End Select
        End Select
      End If
    Next
    Return resultDenominationSet
  End Function

#End Region

#Region " Properties "

  ''' <summary>
  ''' Every setter in this region also clears _items, so the next Items read rebuilds the dictionary
  ''' from the current fields instead of returning stale values.
  ''' </summary>
  Public Property CurrencyID() As Int64
    Get
      Return _currencyID
    End Get
    Set(ByVal value As Int64)
      _currencyID = value

      _items = Nothing
    End Set
  End Property
  Private _currencyID As Int64

  Public Property CurrencyCode() As String
    Get
      Return _currencyCode
    End Get
    Set(ByVal value As String)
      _currencyCode = value

      _items = Nothing
    End Set
  End Property
  Private _currencyCode As String

  Public Property Title() As String
    Get
      Return _title
    End Get
    Set(ByVal value As String)
      _title = value

      _items = Nothing
    End Set
  End Property
  Private _title As String

  Public Property ConversionRate() As Double
    Get
      Return _conversionRate
    End Get
    Set(ByVal value As Double)
      _conversionRate = value

      _items = Nothing
    End Set
  End Property
  Private _conversionRate As Double

  Public Property ReportingRate() As Double
    Get
      Return _reportingRate
    End Get
    Set(ByVal value As Double)
      _reportingRate = value

      _items = Nothing
    End Set
  End Property
  Private _reportingRate As Double

  Public Property Symbol() As String
    Get
      Return _symbol
    End Get
    Set(ByVal value As String)
      _symbol = value

      _items = Nothing
    End Set
  End Property
  Private _symbol As String

  Public Property DenominatonCode() As String
    Get
      Return _denominatonCode
    End Get
    Set(ByVal value As String)
      _denominatonCode = value

      _items = Nothing
    End Set
  End Property
  Private _denominatonCode As String

  Public Property Format() As String
    Get
      Return _format
    End Get
    Set(ByVal value As String)
      _format = value

      _items = Nothing
    End Set
  End Property
  Private _format As String

  Public Property DecimalSep() As String
    Get
      Return _decimalSep
    End Get
    Set(ByVal value As String)
      _decimalSep = value

      _items = Nothing
    End Set
  End Property
  Private _decimalSep As String

  Public Property ThousandsSep() As String
    Get
      Return _thousandsSep
    End Get
    Set(ByVal value As String)
      _thousandsSep = value

      _items = Nothing
    End Set
  End Property
  Private _thousandsSep As String

  ''' <summary>
  ''' Raw comma-separated denomination text. GetDenominationSet parses it again on each call, so a
  ''' change here shows on the next call.
  ''' </summary>
  Public Property DenominationSet() As String
    Get
      Return _denominationSet
    End Get
    Set(ByVal value As String)
      _denominationSet = value

      _items = Nothing
    End Set
  End Property
  Private _denominationSet As String

  Public Property MinorSymbol() As String
    Get
      Return _minorSymbol
    End Get
    Set(ByVal value As String)
      _minorSymbol = value

      _items = Nothing
    End Set
  End Property
  Private _minorSymbol As String

#End Region

#Region " Methods "


#Region "Items Collection"

  ''' <summary>
  ''' Built on first read and cached until a setter clears it. For example, after ConversionRate is
  ''' set to 1.25, Items("ConversionRate") holds 1.25. The keys are the same names that the reader
  ''' and dictionary constructors look up.
  ''' </summary>
  <XmlIgnore()>
  Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
    Get
      If _items Is Nothing Then
        _items = New System.Collections.Generic.Dictionary(Of String, Object)

        _items.Add("CurrencyID", _currencyID)
        _items.Add("CurrencyCode", _currencyCode)
        _items.Add("Title", _title)
        _items.Add("ConversionRate", _conversionRate)
        _items.Add("ReportingRate", _reportingRate)
        _items.Add("Symbol", _symbol)
        _items.Add("DenominatonCode", _denominatonCode)
        _items.Add("Format", _format)
        _items.Add("DecimalSep", _decimalSep)
        _items.Add("ThousandsSep", _thousandsSep)
        _items.Add("DenominationSet", _denominationSet)
        _items.Add("MinorSymbol", _minorSymbol)

      End If

      Return _items
    End Get
  End Property
  Private _items As System.Collections.Generic.Dictionary(Of String, Object)

#End Region

#End Region

#Region "Shared Empty Property"

  ''' <summary>
  ''' Created on first access, after which every caller gets the same instance, so a property set on
  ''' it changes it for all of them. Its values go through the setters, which clear an _items that
  ''' was never built.
  ''' </summary>
  Public Shared ReadOnly Property [Empty]() As CurrencyInfo
    Get
      If _empty Is Nothing Then

        _empty = New CurrencyInfo()

        With _empty
          .CurrencyID = Int64.MinValue
          .CurrencyCode = String.Empty
          .Title = String.Empty
          .ConversionRate = Double.MinValue
          .ReportingRate = Double.MinValue
          .Symbol = String.Empty
          .DenominatonCode = String.Empty
          .Format = String.Empty
          .DecimalSep = String.Empty
          .ThousandsSep = String.Empty
          .DenominationSet = String.Empty
          .MinorSymbol = String.Empty

        End With

      End If

      Return _empty
    End Get
  End Property
  Private Shared _empty As CurrencyInfo

#End Region

End Class
