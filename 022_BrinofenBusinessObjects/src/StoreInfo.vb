''' <summary>
''' Holds a store and register pair as Int16, a unique-id counter and last transaction number as
''' Int64, a last date kept as a string, a last-awake time and a byte status. Instances come from
''' explicit values, the current row of an IDataReader, an IDictionary, or a copy of another
''' instance. Setters clear the cached Items map so it is rebuilt from current fields, and the
''' shared Empty instance holds the MinValue values, DATETIME_NULL and an empty LastDate.
''' </summary>
<System.Serializable()> Public Class StoreInfo
    Inherits Brinofen.BusinessObjects.MxBusinessObject

#Region " Private Members "
    Private _storeID As Int16
    Private _registerID As Int16
    Private _uniqueIDCount As Int64
    ''' <summary>
    ''' A String, not a DateTime, so no date parsing or validation happens when it is loaded.
    ''' </summary>
    Private _lastDate As String
    Private _lastTransaction As Int64
    Private _lastAwake As DateTime
    ''' <summary>
    ''' Byte.MinValue is 0, so the value the loaders pass and Empty holds for Status cannot be told
    ''' apart from a stored status of 0.
    ''' </summary>
    Private _status As Byte
    Private _items As Generic.Dictionary(Of String, Object)
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Fields start at 0 or Nothing, unlike Empty.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal storeID As Int16, ByVal registerID As Int16, ByVal uniqueIDCount As Int64, ByVal lastDate As String, ByVal lastTransaction As Int64, ByVal lastAwake As DateTime, ByVal status As Byte)
        _storeID = storeID
        _registerID = registerID
        _uniqueIDCount = uniqueIDCount
        _lastDate = lastDate
        _lastTransaction = lastTransaction
        _lastAwake = lastAwake
        _status = status
    End Sub

    ''' <summary>
    ''' Reads only the current record; the caller must have called Read. Int16.MinValue (-32768) and
    ''' Int64.MinValue are passed for numeric columns, and LastDate is passed Nothing here but
    ''' String.Empty elsewhere. The reader is closed afterwards unless closeAfterRead is False, as
    ''' StoreInfoList passes.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _storeID = Renvatec.Utilities.MxDataUtility.TryGetValueFromReader(reader, "StoreID", Int16.MinValue)
        _registerID = Renvatec.Utilities.MxDataUtility.TryGetValueFromReader(reader, "RegisterID", Int16.MinValue)
        _uniqueIDCount = Renvatec.Utilities.MxDataUtility.TryGetValueFromReader(reader, "UniqueIDCount", Int64.MinValue)
        _lastDate = Renvatec.Utilities.MxDataUtility.TryGetValueFromReader(reader, "LastDate", DirectCast(Nothing, String))
        _lastTransaction = Renvatec.Utilities.MxDataUtility.TryGetValueFromReader(reader, "LastTransaction", Int64.MinValue)
        _lastAwake = Renvatec.Utilities.MxDataUtility.TryGetValueFromReader(reader, "LastAwake", Renvatec.Utilities.MxConstants.DATETIME_NULL)
        _status = Renvatec.Utilities.MxDataUtility.TryGetValueFromReader(reader, "Status", Byte.MinValue)

        If closeAfterRead = True Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Same names and values as the reader constructor except LastDate's String.Empty; the keys
    ''' match those of Items.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        _storeID = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "StoreID", Int16.MinValue)
        _registerID = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "RegisterID", Int16.MinValue)
        _uniqueIDCount = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "UniqueIDCount", Int64.MinValue)
        _lastDate = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "LastDate", String.Empty)
        _lastTransaction = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "LastTransaction", Int64.MinValue)
        _lastAwake = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "LastAwake", Renvatec.Utilities.MxConstants.DATETIME_NULL)
        _status = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "Status", Byte.MinValue)
    End Sub

    ''' <summary>
    ''' Copies each value through the setters into separate fields, so later changes to either
    ''' instance leave the other alone; a Nothing source throws on the first read.
    ''' </summary>
    Public Sub New(ByVal source As StoreInfo)
        StoreID = source.StoreID
        RegisterID = source.RegisterID
        UniqueIDCount = source.UniqueIDCount
        LastDate = source.LastDate
        LastTransaction = source.LastTransaction
        LastAwake = source.LastAwake
        Status = source.Status
    End Sub

#End Region

#Region " Public Properties "
    ''' <summary>
    ''' Each setter nulls _items; for example, after Items reports RegisterID 2, setting RegisterID
    ''' = 3 drops the map and the next read reports 3.
    ''' </summary>
    Public Property StoreID() As Int16
        Get
            Return _storeID
        End Get
        Set(ByVal value As Int16)
            _storeID = value
            _items = Nothing
        End Set
    End Property

    Public Property RegisterID() As Int16
        Get
            Return _registerID
        End Get
        Set(ByVal value As Int16)
            _registerID = value
            _items = Nothing
        End Set
    End Property

    Public Property UniqueIDCount() As Int64
        Get
            Return _uniqueIDCount
        End Get
        Set(ByVal value As Int64)
            _uniqueIDCount = value
            _items = Nothing
        End Set
    End Property

    Public Property LastDate() As String
        Get
            Return _lastDate
        End Get
        Set(ByVal value As String)
            _lastDate = value
            _items = Nothing
        End Set
    End Property

    Public Property LastTransaction() As Int64
        Get
            Return _lastTransaction
        End Get
        Set(ByVal value As Int64)
            _lastTransaction = value
            _items = Nothing
        End Set
    End Property

    Public Property LastAwake() As DateTime
        Get
            Return _lastAwake
        End Get
        Set(ByVal value As DateTime)
            _lastAwake = value
            _items = Nothing
        End Set
    End Property

    Public Property Status() As Byte
        Get
            Return _status
        End Get
        Set(ByVal value As Byte)
            _status = value
            _items = Nothing
        End Set
    End Property

#End Region

#Region " Generic Properties "
    ''' <summary>
    ''' Built lazily from the fields, excluded from XML serialization, and returned as the same
    ''' object until a setter clears it.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public Overrides ReadOnly Property Items() As Generic.Dictionary(Of String, Object)
        Get
            If _items Is Nothing Then
                _items = New Generic.Dictionary(Of String, Object)
                _items.Add("StoreID", _storeID)
                _items.Add("RegisterID", _registerID)
                _items.Add("UniqueIDCount", _uniqueIDCount)
                _items.Add("LastDate", _lastDate)
                _items.Add("LastTransaction", _lastTransaction)
                _items.Add("LastAwake", _lastAwake)
                _items.Add("Status", _status)
            End If

            Return _items
        End Get
    End Property
#End Region

#Region " Empty Instance "
    Private Shared _empty As StoreInfo
    ''' <summary>
    ''' Created on first access and shared by all callers; setting a property on it changes it for
    ''' everyone.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As StoreInfo
        Get
            If _empty Is Nothing Then
                _empty = New StoreInfo
                With _empty
                    _empty.StoreID = Int16.MinValue
                    _empty.RegisterID = Int16.MinValue
                    _empty.UniqueIDCount = Int64.MinValue
                    _empty.LastDate = String.Empty
                    _empty.LastTransaction = Int64.MinValue
                    _empty.LastAwake = Renvatec.Utilities.MxConstants.DATETIME_NULL
                    _empty.Status = Byte.MinValue
                End With
            End If

            Return _empty
        End Get
    End Property
#End Region

End Class
