''' <summary>
''' Holds one projection record (id, date, status, link id, update, start and end times, last sold
''' id and a new flag), filled from explicit values, a DataRow or an IDictionary. Every property
''' setter stores its value and discards the cached Items dictionary, so the next read of Items
''' rebuilds a name-to-value map from the current fields. The map's keys are the same names the
''' DataRow and dictionary constructors look up. The shared Empty instance holds the same MinValue
''' and DATETIME_NULL values those loaders pass for the numeric and date columns.
''' </summary>
<System.Serializable()> _
Public Class DmpcProjection
    Inherits Brinofen.BusinessObjects.MxBusinessObject

#Region " Private Members "
    Private _projectionId As Integer
    Private _projectionDate As DateTime
    Private _status As String
    Private _linkId As Integer
    Private _lastUpdate As DateTime
    Private _startTime As DateTime
    Private _endTime As DateTime
    Private _lastSoldId As Long
    Private _isNew As Boolean
    ''' <summary>
    ''' Lazily built snapshot returned by Items; Nothing means it must be rebuilt, and every setter
    ''' puts it back to Nothing.
    ''' </summary>
    Private _items As Generic.Dictionary(Of String, Object)
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Leaves fields at language defaults (0, False, Nothing, DateTime's minimum), not the values
    ''' Empty assigns.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Assigns fields directly, bypassing the setters; _items starts as Nothing, so the first Items
    ''' read still reflects these values.
    ''' </summary>
    Public Sub New(ByVal projectionId As Integer,
                ByVal projectionDate As DateTime,
                ByVal status As String,
                ByVal linkId As Integer,
                ByVal lastUpdate As DateTime,
                ByVal startTime As DateTime,
                ByVal endTime As DateTime,
                ByVal lastSoldId As Long,
                ByVal isNew As Boolean)
        _projectionId = projectionId
        _projectionDate = projectionDate
        _status = status
        _linkId = linkId
        _lastUpdate = lastUpdate
        _startTime = startTime
        _endTime = endTime
        _lastSoldId = lastSoldId
        _isNew = isNew
    End Sub

    ''' <summary>
    ''' Looks up each field by column name, passing Integer.MinValue (-2147483648), Long.MinValue,
    ''' DATETIME_NULL or False with the name. Status is passed Nothing here, whereas the dictionary
    ''' constructor and Empty use String.Empty, so Status values from the two sources need not
    ''' compare equal.
    ''' </summary>
    Public Sub New(ByVal row As DataRow)
        _projectionId = Renvatec.Utilities.MxDataUtility.TryGetValueFromRow(row, "ProjectionId", Integer.MinValue)
        _projectionDate = Renvatec.Utilities.MxDataUtility.TryGetValueFromRow(row, "ProjectionDate", Renvatec.Utilities.MxConstants.DATETIME_NULL)
        _status = Renvatec.Utilities.MxDataUtility.TryGetValueFromRow(row, "Status", DirectCast(Nothing, String))
        _linkId = Renvatec.Utilities.MxDataUtility.TryGetValueFromRow(row, "LinkId", Integer.MinValue)
        _lastUpdate = Renvatec.Utilities.MxDataUtility.TryGetValueFromRow(row, "LastUpdate", Renvatec.Utilities.MxConstants.DATETIME_NULL)
        _startTime = Renvatec.Utilities.MxDataUtility.TryGetValueFromRow(row, "StartTime", Renvatec.Utilities.MxConstants.DATETIME_NULL)
        _endTime = Renvatec.Utilities.MxDataUtility.TryGetValueFromRow(row, "EndTime", Renvatec.Utilities.MxConstants.DATETIME_NULL)
        _lastSoldId = Renvatec.Utilities.MxDataUtility.TryGetValueFromRow(row, "LastSoldId", Long.MinValue)
        _isNew = Renvatec.Utilities.MxDataUtility.TryGetValueFromRow(row, "IsNew", False)
    End Sub

    ''' <summary>
    ''' Same mapping as the DataRow constructor but over an IDictionary; its keys are exactly those
    ''' Items produces, so a map taken from another instance's Items can be fed back in.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        _projectionId = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "ProjectionId", Integer.MinValue)
        _projectionDate = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "ProjectionDate", Renvatec.Utilities.MxConstants.DATETIME_NULL)
        _status = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "Status", String.Empty)
        _linkId = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "LinkId", Integer.MinValue)
        _lastUpdate = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "LastUpdate", Renvatec.Utilities.MxConstants.DATETIME_NULL)
        _startTime = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "StartTime", Renvatec.Utilities.MxConstants.DATETIME_NULL)
        _endTime = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "EndTime", Renvatec.Utilities.MxConstants.DATETIME_NULL)
        _lastSoldId = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "LastSoldId", Long.MinValue)
        _isNew = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "IsNew", False)
    End Sub

#End Region

#Region " Public Properties "
    ''' <summary>
    ''' Each setter assigns its field and sets _items to Nothing on the same line; a new property
    ''' must do the same or Items keeps old values. Example: Items shows ProjectionId 7, then
    ''' ProjectionId = 9 drops the map and the next read shows 9.
    ''' </summary>
    Public Property ProjectionId() As Integer
        Get
            Return _projectionId
        End Get
        Set(ByVal value As Integer)
            _projectionId = Value : _items = Nothing
        End Set
    End Property

    Public Property ProjectionDate() As DateTime
        Get
            Return _projectionDate
        End Get
        Set(ByVal value As DateTime)
            _projectionDate = Value : _items = Nothing
        End Set
    End Property

    Public Property Status() As String
        Get
            Return _status
        End Get
        Set(ByVal value As String)
            _status = Value : _items = Nothing
        End Set
    End Property

    Public Property LinkId() As Integer
        Get
            Return _linkId
        End Get
        Set(ByVal value As Integer)
            _linkId = Value : _items = Nothing
        End Set
    End Property

    Public Property LastUpdate() As DateTime
        Get
            Return _lastUpdate
        End Get
        Set(ByVal value As DateTime)
            _lastUpdate = Value : _items = Nothing
        End Set
    End Property

    Public Property StartTime() As DateTime
        Get
            Return _startTime
        End Get
        Set(ByVal value As DateTime)
            _startTime = Value : _items = Nothing
        End Set
    End Property

    Public Property EndTime() As DateTime
        Get
            Return _endTime
        End Get
        Set(ByVal value As DateTime)
            _endTime = Value : _items = Nothing
        End Set
    End Property

    Public Property LastSoldId() As Long
        Get
            Return _lastSoldId
        End Get
        Set(ByVal value As Long)
            _lastSoldId = Value : _items = Nothing
        End Set
    End Property

    Public Property IsNew() As Boolean
        Get
            Return _isNew
        End Get
        Set(ByVal value As Boolean)
            _isNew = Value : _items = Nothing
        End Set
    End Property

#End Region

#Region " Generic Properties "
    ''' <summary>
    ''' XmlIgnore keeps this derived map out of XML serialization; it is rebuilt from the fields on
    ''' demand.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Generic.Dictionary(Of String, Object)
        Get
            ' Built only when absent; the same Dictionary object is then returned until a setter
            ' clears it, so edits a caller makes to it reach later callers but never the fields.
            If _items Is Nothing Then
                _items = New Generic.Dictionary(Of String, Object)
                _items.Add("ProjectionId", _projectionId)
                _items.Add("ProjectionDate", _projectionDate)
                _items.Add("Status", _status)
                _items.Add("LinkId", _linkId)
                _items.Add("LastUpdate", _lastUpdate)
                _items.Add("StartTime", _startTime)
                _items.Add("EndTime", _endTime)
                _items.Add("LastSoldId", _lastSoldId)
                _items.Add("IsNew", _isNew)
            End If

            Return _items
        End Get
    End Property
#End Region

#Region " Empty Instance "
    Private Shared _empty As DmpcProjection
    ''' <summary>
    ''' Created on first access and shared by every caller; it is an ordinary mutable instance, so
    ''' setting one of its properties changes what later Empty reads return.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As DmpcProjection
        Get
            If _empty Is Nothing Then
                _empty = New DmpcProjection
                With _empty
                    ' Going through the setters also clears _items, which is harmless because
                    ' nothing has built it yet.
                    _empty.ProjectionId = Integer.MinValue
                    _empty.ProjectionDate = Renvatec.Utilities.MxConstants.DATETIME_NULL
                    _empty.Status = String.Empty
                    _empty.LinkId = Integer.MinValue
                    _empty.LastUpdate = Renvatec.Utilities.MxConstants.DATETIME_NULL
                    _empty.StartTime = Renvatec.Utilities.MxConstants.DATETIME_NULL
                    _empty.EndTime = Renvatec.Utilities.MxConstants.DATETIME_NULL
                    _empty.LastSoldId = Long.MinValue
                    _empty.IsNew = False
                End With
            End If

            Return _empty
        End Get
    End Property
#End Region

End Class
