' Maps one audit row to a typed object and collects such rows into a list. The row holds two IDs,
' a details text, a field name, and an old and a new value. Values come in through the field-wise,
' data-reader or dictionary constructors. Each property setter clears the cached Items dictionary,
' and the Items getter rebuilds it on the next read. The list's reader constructor walks the
' reader row by row, asks each item not to close it, and closes it once at the end.
Imports RENVATEC.Utilities

<Serializable()> _
Public Class AuditItemAttendance
    Inherits MxBusinessObject

#Region " Private Member Declarations "
    Private _auditAttendanceID As Long
    Private _auditID As Long
    Private _auditDetails As String
    Private _auditField As String
    Private _oldValue As String
    Private _newValue As String
    ''' <summary>
    ''' Cache built lazily by Items, where Nothing means stale or not yet built. Every setter resets
    ''' it. The constructors assign fields directly and leave it Nothing, so the first Items read
    ''' after construction builds it.
    ''' </summary>
    Private _items As System.Collections.Generic.Dictionary(Of String, Object)
#End Region

#Region " Properties "
    Public Property AuditAttendanceID() As Long
        Get
            Return _auditAttendanceID
        End Get
        Set(ByVal Value As Long)
            _auditAttendanceID = Value
            ' Clearing the cache keeps Items in step with the fields. Without it, Items would keep
            ' returning the values from before this set.
            _items = Nothing
        End Set
    End Property

    Public Property AuditID() As Long
        Get
            Return _auditID
        End Get
        Set(ByVal Value As Long)
            _auditID = Value
            _items = Nothing
        End Set
    End Property

    Public Property AuditDetails() As String
        Get
            Return _auditDetails
        End Get
        Set(ByVal Value As String)
            _auditDetails = Value
            _items = Nothing
        End Set
    End Property

    Public Property AuditField() As String
        Get
            Return _auditField
        End Get
        Set(ByVal Value As String)
            _auditField = Value
            _items = Nothing
        End Set
    End Property

    Public Property OldValue() As String
        Get
            Return _oldValue
        End Get
        Set(ByVal Value As String)
            _oldValue = Value
            _items = Nothing
        End Set
    End Property

    Public Property NewValue() As String
        Get
            Return _newValue
        End Get
        Set(ByVal Value As String)
            _newValue = Value
            _items = Nothing
        End Set
    End Property
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Leaves both IDs at 0 and the strings at Nothing, unlike Empty, which uses Long.MinValue and
    ''' String.Empty.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal auditAttendanceID As Long, ByVal auditID As Long, ByVal auditDetails As String, ByVal auditField As String, ByVal oldValue As String, ByVal newValue As String)
        _auditAttendanceID = auditAttendanceID
        _auditID = auditID
        _auditDetails = auditDetails
        _auditField = auditField
        _oldValue = oldValue
        _newValue = newValue
    End Sub

    ''' <summary>
    ''' Reads only the current row and never calls Read, so the caller must have positioned the
    ''' reader first. With closeAfterRead left at True the reader is closed afterwards, which would
    ''' end a multi-row loop; the list passes False for that reason.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _auditAttendanceID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "AuditAttendanceID", Long.MinValue)
        _auditID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "AuditID", Long.MinValue)
        ' Missing string columns default to Nothing here but to String.Empty in the dictionary
        ' constructor. The same absent column therefore yields different values depending on the
        ' source.
        _auditDetails = MxDataUtility.TryGetValueFromReader(Of String)(reader, "AuditDetails", Nothing)
        _auditField = MxDataUtility.TryGetValueFromReader(Of String)(reader, "AuditField", Nothing)
        _oldValue = MxDataUtility.TryGetValueFromReader(Of String)(reader, "OldValue", Nothing)
        _newValue = MxDataUtility.TryGetValueFromReader(Of String)(reader, "NewValue", Nothing)
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

    Public Sub New(ByVal dictionary As IDictionary)
        _auditAttendanceID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "AuditAttendanceID", Long.MinValue)
        _auditID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "AuditID", Long.MinValue)
        _auditDetails = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "AuditDetails", String.Empty)
        _auditField = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "AuditField", String.Empty)
        _oldValue = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "OldValue", String.Empty)
        _newValue = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "NewValue", String.Empty)
    End Sub

#End Region

#Region " Business Object Member Overrides "
    <Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            ' The dictionary holds the field values as they were at build time. Writing into the
            ' returned dictionary does not change the fields or properties, and the next setter
            ' call discards it.
            If _items Is Nothing Then
                _items = New System.Collections.Generic.Dictionary(Of String, Object)
                _items.Add("AuditAttendanceID", _auditAttendanceID)
                _items.Add("AuditID", _auditID)
                _items.Add("AuditDetails", _auditDetails)
                _items.Add("AuditField", _auditField)
                _items.Add("OldValue", _oldValue)
                _items.Add("NewValue", _newValue)
            End If
            Return _items
        End Get
    End Property

#End Region

#Region " Shared Members "
    Private Shared _empty As AuditItemAttendance
    Public Shared ReadOnly Property Empty() As AuditItemAttendance
        Get
            ' Built once on first access and then shared. Its properties stay settable, so a
            ' change made through any caller is seen by all later callers of Empty.
            If _empty Is Nothing Then
                _empty = New AuditItemAttendance
                With _empty
                    .AuditAttendanceID = Long.MinValue
                    .AuditID = Long.MinValue
                    .AuditDetails = String.Empty
                    .AuditField = String.Empty
                    .OldValue = String.Empty
                    .NewValue = String.Empty
                End With
            End If
            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' Lists the six fields in the same order as Items and the field-wise constructor. Each entry
    ''' pairs a name with the same column name and its type. The array itself is returned, not a
    ''' copy.
    ''' </summary>
    Private Shared _fieldInfo() As FieldInformation = {New FieldInformation("AuditAttendanceID", "AuditAttendanceID", GetType(Long)), New FieldInformation("AuditID", "AuditID", GetType(Long)), New FieldInformation("AuditDetails", "AuditDetails", GetType(String)), New FieldInformation("AuditField", "AuditField", GetType(String)), New FieldInformation("OldValue", "OldValue", GetType(String)), New FieldInformation("NewValue", "NewValue", GetType(String))}
    Public Shared ReadOnly Property FieldInfo() As FieldInformation()
        Get
            Return _fieldInfo
        End Get
    End Property

#End Region
End Class

<Serializable()> _
Public Class AuditItemAttendanceList
    Inherits System.Collections.Generic.List(Of AuditItemAttendance)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Calls Read before each item, so an empty result set gives an empty list. Each item is built
    ''' with closeAfterRead False so the reader stays open for the next row. The reader is closed at
    ''' the end only if it is still open.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        Do While reader.Read
            Me.Add(New AuditItemAttendance(reader, False))
        Loop
        If Not reader.IsClosed Then reader.Close()
    End Sub

    Public Function ToBusinessObjectList() As System.Collections.Generic.List(Of MxBusinessObject)
        ' Builds a new list from a snapshot array, so adding or removing items on either list
        ' later does not affect the other. Both lists still refer to the same item objects.
        Return New System.Collections.Generic.List(Of MxBusinessObject)(Me.ToArray)
    End Function
End Class
