' Represents one zone type record with an id, a type, a category, a display name and an integer
' auto-zone flag, loadable from the current row of a data reader or from a dictionary. Each
' property setter compares the new value with the old one. Only on a real change does it store the
' value, raise OnPropertyChanged and discard the cached Items dictionary, which is rebuilt on its
' next read. Empty supplies one shared placeholder instance, and PropertyInformation lists the
' five properties in a fixed order that ZoneTypeList.CreateReader passes on.
Imports Brinofen.Common.Domain
Imports Brinofen.Common.Data
Imports RENVATEC.Utilities
Imports System.Xml.Serialization

<Serializable()> _
Public Class ZoneTypeInfo
    Inherits EntityBase

#Region "Fields"
    ''' <summary>
    ''' Hides the backing fields from the debugger's variable views so only the properties appear.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _zoneTypeId As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _zoneType As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _zoneCategory As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _displayName As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _isAutoZone As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private Shared _empty As ZoneTypeInfo
    ''' <summary>
    ''' Nothing means stale; Items rebuilds it on demand.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)
#End Region 'Fields

#Region "Properties"
    Public Overridable Property ZoneTypeId() As Integer
        Get
            Return Me._zoneTypeId
        End Get
        Set(ByVal value As Integer)
            ' CObj boxes the integer, so it is never Nothing and the test reduces to a value
            ' comparison. With the id at 3, setting 3 does nothing, while setting 4 stores it,
            ' raises the event and clears the cache.
            If (CObj(Me._zoneTypeId) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not Me._zoneTypeId.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(Me._zoneTypeId) IsNot Nothing) Then
                Me._zoneTypeId = value
                OnPropertyChanged("ZoneTypeId")
                Me._items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ZoneType() As String
        Get
            Return Me._zoneType
        End Get
        Set(ByVal value As String)
            ' AndAlso binds tighter than OrElse, giving three cases: Nothing to a value, a value
            ' to a different value, and a value to Nothing. When the old value is Nothing, the
            ' first case succeeds before Equals is reached. String.Equals is ordinal and
            ' case-sensitive, so changing "a" to "A" counts as a change.
            If (Me._zoneType Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not Me._zoneType.Equals(value) OrElse value Is Nothing AndAlso Me._zoneType IsNot Nothing) Then
                Me._zoneType = value
                OnPropertyChanged("ZoneType")
                Me._items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ZoneCategory() As String
        Get
            Return Me._zoneCategory
        End Get
        Set(ByVal value As String)
            If (Me._zoneCategory Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not Me._zoneCategory.Equals(value) OrElse value Is Nothing AndAlso Me._zoneCategory IsNot Nothing) Then
                Me._zoneCategory = value
                OnPropertyChanged("ZoneCategory")
                Me._items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property DisplayName() As String
        Get
            Return Me._displayName
        End Get
        Set(ByVal value As String)
            If (Me._displayName Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not Me._displayName.Equals(value) OrElse value Is Nothing AndAlso Me._displayName IsNot Nothing) Then
                Me._displayName = value
                OnPropertyChanged("DisplayName")
                Me._items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property IsAutoZone() As Integer
        Get
            Return Me._isAutoZone
        End Get
        Set(ByVal value As Integer)
            If (CObj(Me._isAutoZone) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not Me._isAutoZone.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(Me._isAutoZone) IsNot Nothing) Then
                Me._isAutoZone = value
                OnPropertyChanged("IsAutoZone")
                Me._items = Nothing
            End If
        End Set
    End Property
#End Region 'Properties

#Region "Constructors"
    ''' <summary>
    ''' Leaves the integers at 0 and the strings at Nothing, unlike Empty, which uses
    ''' Integer.MinValue and String.Empty.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Assigns the fields directly, so no change events are raised.
    ''' </summary>
    Public Sub New(ByVal zoneTypeId As Integer, ByVal zoneType As String, ByVal zoneCategory As String, ByVal displayName As String, ByVal isAutoZone As Integer)
        MyBase.New()
        Me._zoneTypeId = zoneTypeId
        Me._zoneType = zoneType
        Me._zoneCategory = zoneCategory
        Me._displayName = displayName
        Me._isAutoZone = isAutoZone
    End Sub
    Public Sub New(ByVal reader As IDataReader)
        Me.New(reader, True)
    End Sub
    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
        MyBase.New()
        ' Reads only the current row and never calls Read, so the caller must position the reader.
        ' The string fallbacks here are Nothing, whereas the dictionary constructor passes
        ' String.Empty.
        Me._zoneTypeId = DataHelper.TryGetValueFromReader(Of Integer)(reader, "ZoneTypeId", Integer.MinValue)
        Me._zoneType = DataHelper.TryGetValueFromReader(Of String)(reader, "ZoneType", Nothing)
        Me._zoneCategory = DataHelper.TryGetValueFromReader(Of String)(reader, "ZoneCategory", Nothing)
        Me._displayName = DataHelper.TryGetValueFromReader(Of String)(reader, "DisplayName", Nothing)
        Me._isAutoZone = DataHelper.TryGetValueFromReader(Of Integer)(reader, "IsAutoZone", Integer.MinValue)
        ' ZoneTypeList passes False so the reader stays open for the following rows.
        If closeAfterRead Then reader.Close()
    End Sub
    Public Sub New(ByVal dictionary As IDictionary)
        MyBase.New()
        Me._zoneTypeId = DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "ZoneTypeId", Integer.MinValue)
        Me._zoneType = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "ZoneType", String.Empty)
        Me._zoneCategory = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "ZoneCategory", String.Empty)
        Me._displayName = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "DisplayName", String.Empty)
        Me._isAutoZone = DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "IsAutoZone", Integer.MinValue)
    End Sub
#End Region 'Constructors

#Region "Accessors"
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' A snapshot of the fields: editing the returned dictionary does not change the
            ' object, and the next real property change discards it.
            If Me._items Is Nothing Then
                Me._items = New Dictionary(Of String, Object)
                Me._items.Add("ZoneTypeId", Me._zoneTypeId)
                Me._items.Add("ZoneType", Me._zoneType)
                Me._items.Add("ZoneCategory", Me._zoneCategory)
                Me._items.Add("DisplayName", Me._displayName)
                Me._items.Add("IsAutoZone", Me._isAutoZone)
            End If
            Return Me._items
        End Get
    End Property

    Public Shared ReadOnly Property Empty() As ZoneTypeInfo
        Get
            ' Built once on first access and shared by every caller. Because it is filled through
            ' the setters and each value differs from the constructor defaults, each assignment
            ' raises OnPropertyChanged.
            If _empty Is Nothing Then
                _empty = New ZoneTypeInfo
                With _empty
                    .ZoneTypeId = Integer.MinValue
                    .ZoneType = String.Empty
                    .ZoneCategory = String.Empty
                    .DisplayName = String.Empty
                    .IsAutoZone = Integer.MinValue
                End With
            End If
            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' Returns a new collection on each call. Properties are looked up by string name, so renaming
    ''' one without updating these strings makes GetProperty add Nothing.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim result As New PropertyInfoCollection
        Dim entityType As Type = GetType(ZoneTypeInfo)
        result.Add(entityType.GetProperty("ZoneTypeId"))
        result.Add(entityType.GetProperty("ZoneType"))
        result.Add(entityType.GetProperty("ZoneCategory"))
        result.Add(entityType.GetProperty("DisplayName"))
        result.Add(entityType.GetProperty("IsAutoZone"))
        Return result
    End Function

    ''' <summary>
    ''' Same list as PropertyInformation, used when wrapping a ZoneTypeList as a data reader.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        Return PropertyInformation()
    End Function
#End Region 'Accessors

End Class
