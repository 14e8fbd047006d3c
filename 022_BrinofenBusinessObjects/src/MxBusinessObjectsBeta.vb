' Turns database readers, XML nodes and DataTables into lists of shift, day-rule and period
' objects, and defines the period entity itself. Each list has constructors that read a source row
' by row into one item per row, and methods that give the items back as a base-type list or wrap
' them in an MxBusinessObjectDataReader. MxPeriod keeps five fields and builds an Items dictionary
' of them only when first asked for it; every property setter clears that dictionary so it is
' rebuilt with the new value. PropertyInformation supplies the properties the period reader works
' with, and Empty gives one shared period filled with the same "no value" markers used when a
' source column is missing.
Option Explicit On
Option Strict On

Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml
Imports System.Xml.Serialization
Imports RENVATEC.Utilities

Imports Brinofen.Common.Domain


#Region "Shift"

<Serializable()> _
Public Class MxShiftList
    Inherits List(Of MxShift)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Reads the reader to its end, adding one shift per row, then closes it if it is still open.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        MyBase.New()
        Do While reader.Read()
            ' Each item is built from the current row only, so the loop, not the item, moves the
            ' reader forward.
            Me.Add(New MxShift(reader, False))
        Loop

        If Not reader.IsClosed Then reader.Close()
    End Sub

    Public Sub New(ByVal nodes As XmlNodeList)
        MyBase.New()

        For Each node As XmlNode In nodes
            Me.Add(New MxShift(node))
        Next
    End Sub

    ''' <summary>
    ''' ToArray copies the items into a new array, so adding to or removing from the returned list
    ''' leaves this list unchanged.
    ''' </summary>
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(Me.ToArray())
    End Function
End Class

#End Region

#Region "DayRule"

<Serializable()> _
Public Class MxDayRuleList
    Inherits List(Of MxDayRule)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Calls the two-argument constructor with True, so this form always closes the reader once it
    ''' runs out of rows.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        Me.New(reader, True)
    End Sub

    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
        MyBase.New()
        Do While reader.Read()
            Me.Add(New MxDayRule(reader, False))
        Loop

        ' With closeAfterRead False the reader stays open after the last row, and the caller must
        ' close it.
        If Not reader.IsClosed Then
            If closeAfterRead Then reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Adds one rule per table row, in row order; an empty table gives an empty list.
    ''' </summary>
    Public Sub New(ByVal table As DataTable)
        MyBase.New()
        For Each row As DataRow In table.Rows
            Me.Add(New MxDayRule(row))
        Next
    End Sub

    Public Function ToBaseList() As List(Of EntityBase)
        Return New List(Of EntityBase)(Me.ToArray())
    End Function

    ' ============================================
    ' Buffer Reader
    ' ============================================
    Public Function CreateReader() As MxBusinessObjectDataReader(Of MxDayRule)
        ' The reader takes its columns from MxDayRule.ReaderPropertyInformation and reads over
        ' this list's items.
        Return New MxBusinessObjectDataReader(Of MxDayRule)(Me, MxDayRule.ReaderPropertyInformation())
    End Function
End Class

#End Region

#Region "Period"

<Serializable()> _
Public Class MxPeriodList
    Inherits List(Of MxPeriod)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Passing False to each MxPeriod stops it from closing the reader after the first row, which
    ''' would end the loop early; the list closes the reader itself once Read returns False.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        MyBase.New()
        Do While reader.Read()
            Me.Add(New MxPeriod(reader, False))
        Loop

        If Not reader.IsClosed Then reader.Close()
    End Sub

    Public Sub New(ByVal table As DataTable)
        MyBase.New()
        For Each row As DataRow In table.Rows
            Me.Add(New MxPeriod(row))
        Next
    End Sub

    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(Me.ToArray())
    End Function

    ' ============================================
    ' Buffer Reader
    ' ============================================
    Public Function CreateReader() As MxBusinessObjectDataReader(Of MxPeriod)
        ' The reader's columns are the five MxPeriod properties, in the order PropertyInformation
        ' adds them.
        Return New MxBusinessObjectDataReader(Of MxPeriod)(Me, MxPeriod.PropertyInformation())
    End Function
End Class


''' <summary>
''' Binary serialization also writes the private _items cache, because that field is not marked
''' NonSerialized.
''' </summary>
<Serializable()>
Public Class MxPeriod
    Inherits MxBusinessObject

#Region "  Protected/Private Members  "
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _fiscalYear As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _periodNo As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _startDate As DateTime
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _endDate As DateTime
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _periodName As String

    ''' <summary>
    ''' A cache of the five field values, built only when Items is read; Nothing means it must be
    ''' rebuilt.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

#End Region

#Region "  Public Properties  "    ' ============================================================================ '

    Public Property FiscalYear() As String
        Get
            Return _fiscalYear
        End Get
        Set(ByVal value As String)
            ' Clearing the cache here and in the other four setters keeps Items from returning the
            ' value held before this change.
            _fiscalYear = value
            _items = Nothing
        End Set
    End Property

    Public Property PeriodNo() As Integer
        Get
            Return _periodNo
        End Get
        Set(ByVal value As Integer)
            _periodNo = value
            _items = Nothing
        End Set
    End Property

    Public Property StartDate() As DateTime
        Get
            Return _startDate
        End Get
        Set(ByVal value As DateTime)
            _startDate = value
            _items = Nothing
        End Set
    End Property

    Public Property EndDate() As DateTime
        Get
            Return _endDate
        End Get
        Set(ByVal value As DateTime)
            _endDate = value
            _items = Nothing
        End Set
    End Property

    Public Property PeriodName() As String
        Get
            Return _periodName
        End Get
        Set(ByVal value As String)
            _periodName = value
            _items = Nothing
        End Set
    End Property

#End Region

#Region "  Constructors  " ' =============================================================================

    Public Sub New()
        Return
    End Sub

    ''' <summary>
    ''' Sets the fields directly and leaves _items Nothing, so the first read of Items builds it
    ''' from these values.
    ''' </summary>
    Public Sub New(fiscalYear As String, periodNo As Integer, startDate As DateTime, endDate As DateTime, periodName As String)
        _fiscalYear = fiscalYear
        _periodNo = periodNo
        _startDate = startDate
        _endDate = endDate
        _periodName = periodName
    End Sub

    Public Sub New(ByVal row As DataRow)
        ' A missing column leaves Nothing for the strings, Int32.MinValue for PeriodNo and
        ' MxConstants.DATETIME_NULL for the dates.
        _fiscalYear = MxDataUtility.TryGetValueFromRow(Of String)(row, "FiscalYear", Nothing)
        _periodNo = MxDataUtility.TryGetValueFromRow(Of Integer)(row, "PeriodNo", Int32.MinValue)
        _startDate = MxDataUtility.TryGetValueFromRow(Of DateTime)(row, "StartDate", MxConstants.DATETIME_NULL)
        _endDate = MxDataUtility.TryGetValueFromRow(Of DateTime)(row, "EndDate", MxConstants.DATETIME_NULL)
        _periodName = MxDataUtility.TryGetValueFromRow(Of String)(row, "PeriodName", Nothing)
    End Sub

    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _fiscalYear = MxDataUtility.TryGetValueFromReader(Of String)(reader, "FiscalYear", Nothing)
        _periodNo = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "PeriodNo", Int32.MinValue)
        _startDate = MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "StartDate", MxConstants.DATETIME_NULL)
        _endDate = MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "EndDate", MxConstants.DATETIME_NULL)
        _periodName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "PeriodName", Nothing)
        ' Closing is on by default, which suits a reader that holds a single period; list
        ' constructors pass False.
        If closeAfterRead Then reader.Close()
    End Sub

    ''' <summary>
    ''' Unlike the row and reader constructors, missing string keys fall back to String.Empty here,
    ''' which matches Empty.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        _fiscalYear = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "FiscalYear", String.Empty)
        _periodNo = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "PeriodNo", Int32.MinValue)
        _startDate = MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "StartDate", MxConstants.DATETIME_NULL)
        _endDate = MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "EndDate", MxConstants.DATETIME_NULL)
        _periodName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "PeriodName", String.Empty)
    End Sub

#End Region

#Region "  Public Methods / Overrides  " ' ==================================================================

    ''' <summary>
    ''' Keeps the dictionary out of XML output; the five public properties carry the same data.
    ''' </summary>
    <XmlIgnore()>
    Public Overrides ReadOnly Property Items As Dictionary(Of String, Object)
        Get
            ' The Integer and DateTime values are boxed into the dictionary, so after PeriodNo is
            ' set from 3 to 4 the cache is dropped, and the next read rebuilds it with 4.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("FiscalYear", _fiscalYear)
                _items.Add("PeriodNo", _periodNo)
                _items.Add("StartDate", _startDate)
                _items.Add("EndDate", _endDate)
                _items.Add("PeriodName", _periodName)
            End If
            Return _items
        End Get
    End Property

#End Region

#Region "  Public Shared Methods  "

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private Shared _empty As MxPeriod
    ''' <summary>
    ''' Built the first time it is read, and the same instance is returned every time after that.
    ''' Because it goes through the setters, a change made to it by any caller is seen by every
    ''' later caller.
    ''' </summary>
    Public Shared ReadOnly Property Empty As MxPeriod
        Get
            If _empty Is Nothing Then
                _empty = New MxPeriod
                With _empty
                    .FiscalYear = String.Empty
                    .PeriodNo = Int32.MinValue
                    .StartDate = MxConstants.DATETIME_NULL
                    .EndDate = MxConstants.DATETIME_NULL
                    .PeriodName = String.Empty
                End With
            End If
            Return _empty
        End Get
    End Property


    ''' <summary>
    ''' Returns a new collection on each call. Type.GetProperty gives Nothing for a name that no
    ''' longer matches a public property, so these strings must be kept the same as the property
    ''' names.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim infoList As New PropertyInfoCollection
        Dim type As Type = GetType(MxPeriod)

        infoList.Add(type.GetProperty("FiscalYear"))
        infoList.Add(type.GetProperty("PeriodNo"))
        infoList.Add(type.GetProperty("StartDate"))
        infoList.Add(type.GetProperty("EndDate"))
        infoList.Add(type.GetProperty("PeriodName"))

        Return infoList
    End Function

#End Region

End Class


#End Region
