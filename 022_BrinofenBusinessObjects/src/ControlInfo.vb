' Represents one row of control information as a business object whose eleven fields can be loaded
' from the current data-reader row, from a dictionary of named values, or from explicit arguments.
' Missing numbers fall back to MinValue sentinels and byte flags fall back to 0. Missing strings
' become Nothing from a reader but String.Empty from a dictionary. Every property setter clears
' the cached Items map, so the next Items read rebuilds it from the current fields. A shared Empty
' instance carries the sentinel values, and PropertyInformation lists the properties in Items
' order for ControlInfoList.CreateReader.
Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities
Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.Reflection
Imports System.Xml.Serialization

<Serializable()> _
Public Class ControlInfo
    Inherits MxBusinessObject
#Region "Member Variables"
    ''' <summary>
    ''' Hidden from debugger variable windows, as is every field below, so the debugger shows these
    ''' values only through the public properties.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _controlInfoID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _controlInfo As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _controlInfoSystemCode As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _sortOrder As Integer
    ''' <summary>
    ''' InCashup, InKPISnapshot and IncludeUnpaidItem are stored as Integer and the two flags as
    ''' Byte, with no conversion to Boolean anywhere in the class.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _inCashup As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _inKPISnapshot As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _gLAccountNo As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _includeUnpaidItem As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _reportGroup As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _manualControl As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _useOtherInfo As Byte
#End Region
#Region "Constructors"
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Assigns each field straight from its argument without checks. Items is not built yet, so its
    ''' first read will reflect these values.
    ''' </summary>
    Public Sub New( _
     ByVal controlInfoID As Long, _
     ByVal controlInfo As String, _
     ByVal controlInfoSystemCode As String, _
     ByVal sortOrder As Integer, _
     ByVal inCashup As Integer, _
     ByVal inKPISnapshot As Integer, _
     ByVal gLAccountNo As String, _
     ByVal includeUnpaidItem As Integer, _
     ByVal reportGroup As String, _
     ByVal manualControl As Byte, _
     ByVal useOtherInfo As Byte)
        _controlInfoID = controlInfoID
        _controlInfo = controlInfo
        _controlInfoSystemCode = controlInfoSystemCode
        _sortOrder = sortOrder
        _inCashup = inCashup
        _inKPISnapshot = inKPISnapshot
        _gLAccountNo = gLAccountNo
        _includeUnpaidItem = includeUnpaidItem
        _reportGroup = reportGroup
        _manualControl = manualControl
        _useOtherInfo = useOtherInfo
    End Sub

    ''' <summary>
    ''' Reads the row the reader is already on and never calls Read, so the caller must advance the
    ''' reader first. With the default closeAfterRead True the reader is closed after this one row.
    ''' ControlInfoList passes False so that its loop can keep reading.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, ByVal Optional closeAfterRead As Boolean = True)
        ' The third argument is the fallback for each column: Long.MinValue or Integer.MinValue
        ' for numbers, Nothing for strings, and 0 for the byte flags.
        _controlInfoID = MxDataUtility.TryGetValueFromReader(reader, "ControlInfoID", Long.MinValue)
        _controlInfo = MxDataUtility.TryGetValueFromReader(reader, "ControlInfo", CType(Nothing, String))
        _controlInfoSystemCode = MxDataUtility.TryGetValueFromReader(reader, "ControlInfoSystemCode", CType(Nothing, String))
        _sortOrder = MxDataUtility.TryGetValueFromReader(reader, "SortOrder", Integer.MinValue)
        _inCashup = MxDataUtility.TryGetValueFromReader(reader, "InCashup", Integer.MinValue)
        _inKPISnapshot = MxDataUtility.TryGetValueFromReader(reader, "InKPISnapshot", Integer.MinValue)
        _gLAccountNo = MxDataUtility.TryGetValueFromReader(reader, "GLAccountNo", CType(Nothing, String))
        _includeUnpaidItem = MxDataUtility.TryGetValueFromReader(reader, "IncludeUnpaidItem", Integer.MinValue)
        _reportGroup = MxDataUtility.TryGetValueFromReader(reader, "ReportGroup", CType(Nothing, String))
        _manualControl = MxDataUtility.TryGetValueFromReader(reader, "ManualControl", CType(0, Byte))
        _useOtherInfo = MxDataUtility.TryGetValueFromReader(reader, "UseOtherInfo", CType(0, Byte))
        ' Closing ends the result set, so a caller that still needs later rows must pass False.
        If closeAfterRead = True Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reads the same eleven keys as the reader constructor and closes nothing. A missing string
    ''' becomes String.Empty here, matching Empty, where the reader constructor gives Nothing.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        _controlInfoID = MxDataUtility.TryGetValueFromDictionary(dictionary, "ControlInfoID", Long.MinValue)
        _controlInfo = MxDataUtility.TryGetValueFromDictionary(dictionary, "ControlInfo", [String].Empty)
        _controlInfoSystemCode = MxDataUtility.TryGetValueFromDictionary(dictionary, "ControlInfoSystemCode", [String].Empty)
        _sortOrder = MxDataUtility.TryGetValueFromDictionary(dictionary, "SortOrder", Integer.MinValue)
        _inCashup = MxDataUtility.TryGetValueFromDictionary(dictionary, "InCashup", Integer.MinValue)
        _inKPISnapshot = MxDataUtility.TryGetValueFromDictionary(dictionary, "InKPISnapshot", Integer.MinValue)
        _gLAccountNo = MxDataUtility.TryGetValueFromDictionary(dictionary, "GLAccountNo", [String].Empty)
        _includeUnpaidItem = MxDataUtility.TryGetValueFromDictionary(dictionary, "IncludeUnpaidItem", Integer.MinValue)
        _reportGroup = MxDataUtility.TryGetValueFromDictionary(dictionary, "ReportGroup", [String].Empty)
        _manualControl = MxDataUtility.TryGetValueFromDictionary(dictionary, "ManualControl", CType(0, Byte))
        _useOtherInfo = MxDataUtility.TryGetValueFromDictionary(dictionary, "UseOtherInfo", CType(0, Byte))
    End Sub
#End Region
#Region "Public Properties"
    Public Property ControlInfoID() As Long
        Get
            Return _controlInfoID
        End Get
        Set(ByVal value As Long)
            _controlInfoID = value
            ' Clearing the cache on every set keeps Items in step with the fields. A new property
            ' needs the same line, or Items will show stale values.
            _items = Nothing
        End Set
    End Property

    Public Property ControlInfo() As String
        Get
            Return _controlInfo
        End Get
        Set(ByVal value As String)
            _controlInfo = value
            _items = Nothing
        End Set
    End Property

    Public Property ControlInfoSystemCode() As String
        Get
            Return _controlInfoSystemCode
        End Get
        Set(ByVal value As String)
            _controlInfoSystemCode = value
            _items = Nothing
        End Set
    End Property

    Public Property SortOrder() As Integer
        Get
            Return _sortOrder
        End Get
        Set(ByVal value As Integer)
            _sortOrder = value
            _items = Nothing
        End Set
    End Property

    Public Property InCashup() As Integer
        Get
            Return _inCashup
        End Get
        Set(ByVal value As Integer)
            _inCashup = value
            _items = Nothing
        End Set
    End Property

    Public Property InKPISnapshot() As Integer
        Get
            Return _inKPISnapshot
        End Get
        Set(ByVal value As Integer)
            _inKPISnapshot = value
            _items = Nothing
        End Set
    End Property

    Public Property GLAccountNo() As String
        Get
            Return _gLAccountNo
        End Get
        Set(ByVal value As String)
            _gLAccountNo = value
            _items = Nothing
        End Set
    End Property

    Public Property IncludeUnpaidItem() As Integer
        Get
            Return _includeUnpaidItem
        End Get
        Set(ByVal value As Integer)
            _includeUnpaidItem = value
            _items = Nothing
        End Set
    End Property

    Public Property ReportGroup() As String
        Get
            Return _reportGroup
        End Get
        Set(ByVal value As String)
            _reportGroup = value
            _items = Nothing
        End Set
    End Property

    Public Property ManualControl() As Byte
        Get
            Return _manualControl
        End Get
        Set(ByVal value As Byte)
            _manualControl = value
            _items = Nothing
        End Set
    End Property

    Public Property UseOtherInfo() As Byte
        Get
            Return _useOtherInfo
        End Get
        Set(ByVal value As Byte)
            _useOtherInfo = value
            _items = Nothing
        End Set
    End Property
#End Region

#Region "Item indexing"
    ''' <summary>
    ''' Lazily built map from property name to value; Nothing means the map must be rebuilt on the
    ''' next access.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)
    ''' <summary>
    ''' XmlIgnore keeps this derived map out of XML serialization, because the same values are
    ''' already serialized through the properties.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            If (_items Is Nothing) Then
                ' Numbers and byte flags are boxed at this moment, so the map is a snapshot that
                ' only a setter's reset refreshes. The keys are distinct, so Add cannot throw for
                ' a duplicate key.
                _items = New Dictionary(Of String, Object)
                _items.Add("ControlInfoID", _controlInfoID)
                _items.Add("ControlInfo", _controlInfo)
                _items.Add("ControlInfoSystemCode", _controlInfoSystemCode)
                _items.Add("SortOrder", _sortOrder)
                _items.Add("InCashup", _inCashup)
                _items.Add("InKPISnapshot", _inKPISnapshot)
                _items.Add("GLAccountNo", _gLAccountNo)
                _items.Add("IncludeUnpaidItem", _includeUnpaidItem)
                _items.Add("ReportGroup", _reportGroup)
                _items.Add("ManualControl", _manualControl)
                _items.Add("UseOtherInfo", _useOtherInfo)
            End If
            Return _items
        End Get
    End Property
#End Region

#Region "Empty"
    ''' <summary>
    ''' Backing field for a single instance that is shared by every caller and created on first
    ''' access.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private Shared _empty As ControlInfo
    Public Shared ReadOnly Property Empty() As ControlInfo
        Get
            ' Because the instance is shared and its setters are public, a change made through any
            ' reference to Empty is seen by every later caller.
            If _empty Is Nothing Then
                _empty = New ControlInfo
                With _empty
                    ' These go through the properties, so each assignment also clears _items. The
                    ' values match the dictionary constructor's fallbacks.
                    .ControlInfoID = Long.MinValue
                    .ControlInfo = [String].Empty
                    .ControlInfoSystemCode = [String].Empty
                    .SortOrder = Integer.MinValue
                    .InCashup = Integer.MinValue
                    .InKPISnapshot = Integer.MinValue
                    .GLAccountNo = [String].Empty
                    .IncludeUnpaidItem = Integer.MinValue
                    .ReportGroup = [String].Empty
                    .ManualControl = 0
                    .UseOtherInfo = 0
                End With
            End If
            Return _empty
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Builds a new collection on each call, with one PropertyInfo per property in the same order
    ''' as the Items keys.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim result As New PropertyInfoCollection
        Dim t As Type = GetType(ControlInfo)
        ' GetProperty matches by name and returns Nothing for a name that does not exist, so
        ' renaming a property means updating its string here.
        result.Add(t.GetProperty("ControlInfoID"))
        result.Add(t.GetProperty("ControlInfo"))
        result.Add(t.GetProperty("ControlInfoSystemCode"))
        result.Add(t.GetProperty("SortOrder"))
        result.Add(t.GetProperty("InCashup"))
        result.Add(t.GetProperty("InKPISnapshot"))
        result.Add(t.GetProperty("GLAccountNo"))
        result.Add(t.GetProperty("IncludeUnpaidItem"))
        result.Add(t.GetProperty("ReportGroup"))
        result.Add(t.GetProperty("ManualControl"))
        result.Add(t.GetProperty("UseOtherInfo"))
        Return result
    End Function

End Class
