' Holds one pay-scale type record (ID, name, state, country and a loading factor) and builds it
' from explicit values, from a data reader row or from a dictionary. Every property setter clears
' the cached Items dictionary, so the next read of Items rebuilds it from the current fields. The
' constructors write fields directly and never touch the cache, which is still Nothing at that
' point. Missing values become sentinels: Int64.MinValue for the ID, Double.MinValue for Loading,
' and Nothing or String.Empty for the strings, depending on the source. Empty returns one shared
' instance that holds those sentinels.
Imports System.Collections.Generic
Imports RENVATEC.Utilities
Imports System.Xml.Serialization
Imports System.Data
Imports System.Data.SqlClient
Imports Brinofen.Configuration
Imports Brinofen.BusinessObjects.Interface

<Serializable()> _
Partial Public Class SchedulePayScaleType
Inherits MxBusinessObject

#Region " Member Variables & Public Properties "
Private _schedulePayScaleTypeID As Int64
Private _name As String
Private _state As String
Private _country As String
Private _loading As Double

Public Property SchedulePayScaleTypeID() As Int64
    Get
        Return _schedulePayScaleTypeID
    End Get
    Set(ByVal value As Int64)
        _schedulePayScaleTypeID = value
        ' Dropping the cache here is what keeps Items in step with the fields. A setter that
        ' skipped this line would leave Items reporting the old value.
        _items = Nothing
    End Set
End Property
Public Property Name() As String
    Get
        Return _name
    End Get
    Set(ByVal value As String)
        _name = value
        _items = Nothing
    End Set
End Property
Public Property State() As String
    Get
        Return _state
    End Get
    Set(ByVal value As String)
        _state = value
        _items = Nothing
    End Set
End Property
Public Property Country() As String
    Get
        Return _country
    End Get
    Set(ByVal value As String)
        _country = value
        _items = Nothing
    End Set
End Property
Public Property Loading() As Double
    Get
        Return _loading
    End Get
    Set(ByVal value As Double)
        _loading = value
        _items = Nothing
    End Set
End Property
#End Region

#Region " Constructors "
Public Sub New()
    MyBase.New()
End Sub

Public Sub New(ByVal schedulePayScaleTypeID As Int64, ByVal name As String, ByVal state As String, ByVal country As String, ByVal loading As Double)
    MyBase.New()
    With Me
        ._schedulePayScaleTypeID = schedulePayScaleTypeID
        ._name = name
        ._state = state
        ._country = country
        ._loading = loading
    End With
End Sub

''' <summary>
''' Reads the reader's current row only, so the caller must already have advanced it. With
''' closeAfterRead left at True the reader is closed afterwards, which is why the list builder
''' passes False so it can keep reading further rows.
''' </summary>
Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
    MyBase.New()
    With Me
        ._schedulePayScaleTypeID = MxDataUtility.TryGetValueFromReader(of Int64)(reader, "SchedulePayScaleTypeID", Int64.MinValue)
        ._name = MxDataUtility.TryGetValueFromReader(of String)(reader, "Name", Nothing)
        ._state = MxDataUtility.TryGetValueFromReader(of String)(reader, "State", Nothing)
        ._country = MxDataUtility.TryGetValueFromReader(of String)(reader, "Country", Nothing)
        ._loading = MxDataUtility.TryGetValueFromReader(of Double)(reader, "Loading", Double.MinValue)
    End With
    If closeAfterRead Then
        reader.Close()
    End If
End Sub

Public Sub New(ByVal dictionary As IDictionary)
    MyBase.New()
    With Me
        ._schedulePayScaleTypeID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "SchedulePayScaleTypeID", Int64.MinValue)
        ' Unlike the reader constructor, absent strings here become String.Empty rather than
        ' Nothing.
        ._name = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Name", String.Empty)
        ._state = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "State", String.Empty)
        ._country = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Country", String.Empty)
        ._loading = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "Loading", Double.MinValue)
    End With
End Sub
#End Region

#Region " Shared Methods "
<XmlIgnore()> _
Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
    Get
        ' Built lazily once and reused until a setter clears it. Its keys match the column names
        ' the constructors read.
        If _items Is Nothing Then
            _items = New Dictionary(Of String, Object)

            _items.Add("SchedulePayScaleTypeID", _schedulePayScaleTypeID)
            _items.Add("Name", _name)
            _items.Add("State", _state)
            _items.Add("Country", _country)
            _items.Add("Loading", _loading)
        End If
        Return _items
    End Get
End Property


#End Region

#Region " Shared Members "
Private Shared _empty As SchedulePayScaleType
Public Shared ReadOnly Property Empty() As SchedulePayScaleType
    Get
        ' Created on first use and then returned to every caller as the same object, so assigning
        ' its properties changes what Empty gives everywhere.
        If (_empty Is Nothing) Then
            _empty = New SchedulePayScaleType()
            With _empty
                .SchedulePayScaleTypeID = Int64.MinValue
                .Name = String.Empty
                .State = String.Empty
                .Country = String.Empty
                .Loading = Double.MinValue
            End With
        End If
        Return _empty
    End Get
End Property

#End Region

#Region " Private Members "
Private _items As Dictionary(Of String, Object)
#End Region



End Class
