' Holds a value/text pair as a business object and a list of register float movement summaries. A
' ReferenceData can be built from direct arguments, the current row of a data reader, a dictionary
' or another instance. Its fields feed a cached name/value property bag that the property setters
' discard. A shared Empty instance uses Long.MinValue as its value. The list is filled from every
' row of a reader and searched linearly.
Imports System.Collections.Generic
Imports System.Data
Imports RENVATEC.Utilities
Imports System.ComponentModel
Imports System.Xml.Serialization

#Region "ReferenceData"

<Serializable()> _
Public Class ReferenceData
    Inherits MxBusinessObject

#Region "Variables"

    Private _value As Long
    Private _text As String
    Private Shared _empty As ReferenceData
    ''' <summary>
    ''' Cached property bag: built on the first Items read and reset to Nothing by each setter, so
    ''' the next read rebuilds it from the current fields.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

#End Region

#Region "Properties"

    Public Property Value() As Long
        Get
            Return _value
        End Get
        Set(ByVal value As Long)
            _value = value
            _items = Nothing
        End Set
    End Property

    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
            _items = Nothing
        End Set
    End Property

#End Region


#Region "Report Time Range"
    Public Enum ReportTiming
        Today = 1
        Yesterday = 2
        ThisWeek = 3
        PreviousWeek = 4
        ThisMonth = 5
        PreviousMonth = 6
        ThisWeekFiscal = 7
        PreviousWeekFiscal = 8
        ThisMonthFiscal = 9
        PreviousMonthFiscal = 10
    End Enum
#End Region

#Region "Constructors"

    Public Sub New()
    End Sub

    Public Sub New(ByVal value As Long, ByVal text As String)
        _value = value
        _text = text
    End Sub

    ''' <summary>
    ''' Reads only the row the reader is already on and never calls Read. A missing Value becomes
    ''' Long.MinValue and a missing Text becomes Nothing. Pass False for closeAfterRead when the
    ''' caller still needs the reader for more rows.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _value = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "Value", Long.MinValue)
        _text = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Text", Nothing)

        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

    Public Sub New(ByVal dictionary As IDictionary)
        _value = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "Value", Long.MinValue)
        ' Unlike the reader path, a missing Text here becomes String.Empty rather than Nothing.
        _text = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Text", String.Empty)
    End Sub

    ''' <summary>
    ''' Goes through the property setters, so the new instance starts with no cached bag; a Nothing
    ''' source throws NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal source As ReferenceData)
        Value = source.Value

        Text = source.Text
    End Sub

#End Region

#Region "Parent and Children Objects"


#End Region

#Region "Property Bag"

    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' The bag is a snapshot keyed "Value" and "Text". Writing to the fields directly
            ' instead of through the setters would leave it stale.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("Value", _value)
                _items.Add("Text", _text)
            End If

            Return _items
        End Get
    End Property

#End Region

#Region "Methods"


#End Region

#Region "Events"


#End Region

#Region "Shared Interface"

    ''' <summary>
    ''' Created once and then shared by every caller, so assigning Value or Text on it changes what
    ''' all later callers see.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As ReferenceData
        Get
            If _empty Is Nothing Then
                _empty = New ReferenceData()

                With _empty
                    .Value = Long.MinValue
                    .Text = String.Empty
                End With
            End If

            Return _empty
        End Get
    End Property

#End Region

End Class

#End Region

#Region "ReferenceDataList"

<Serializable()> _
Public Class RegisterFloatMovementSummaryList
    Inherits List(Of RegisterFloatMovementSummary)
    ''' <summary>
    ''' Scans in list order and returns the first match, or Nothing if none matches.
    ''' </summary>
    Public Function FindByFloatNumber(ByVal floatNumber As Integer) As RegisterFloatMovementSummary
        For Each item As RegisterFloatMovementSummary In Me
            If (item.FloatNumber = floatNumber) Then
                Return item
            End If
        Next
        Return Nothing
    End Function
    Public Function FindById(ByVal registerFloatMovementSummaryId As Int64) As RegisterFloatMovementSummary
        Dim toFind As RegisterFloatMovementSummary = Nothing
        For Each item As RegisterFloatMovementSummary In Me
            If (item.RegisterFloatMovementSummaryID = registerFloatMovementSummaryId) Then
                Return item
            End If
        Next
        Return toFind
    End Function
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Builds one item per remaining row, passing False so the reader stays open between rows, then
    ''' closes it if it is still open.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        While reader.Read()
            Add(New RegisterFloatMovementSummary(reader, False))
        End While

        If (reader.IsClosed = False) Then
            reader.Close()
        End If
    End Sub

    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        ' ToArray copies the references, so the new list shares items with this one but adding or
        ' removing entries in either list does not affect the other.
        Return New List(Of MxBusinessObject)(ToArray())
    End Function
#Region "Public Methods"


#End Region
End Class

#End Region
