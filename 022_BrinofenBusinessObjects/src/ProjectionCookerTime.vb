''' <summary>
''' Holds one cooker-time record: ids for the record, cooker and item, a quantity-from and
''' quantity-to pair, capacity, cook time and preference. It is built from explicit values, the
''' current row of an IDataReader or an IDictionary; both loaders pass Int32.MinValue for integer
''' fields and Double.MinValue for doubles, the same values the shared Empty instance holds. Setters
''' clear the cached Items map so the next read rebuilds it, and IDmpcManager exposes these records
''' through CookerTimes and GetCookerTime.
''' </summary>
<System.Serializable()> Public Class ProjectionCookerTime
    Inherits Brinofen.BusinessObjects.MxBusinessObject

#Region " Private Members "
    Private _cookerTimeID As Int32
    Private _cookerID As Int32
    Private _itemID As Int32
    Private _quantityFrom As Double
    Private _quantityTo As Double
    Private _capacity As Double
    Private _cookTime As Double
    Private _preference As Int32
    ''' <summary>
    ''' Lazily built snapshot for Items; every setter resets it to Nothing so it is rebuilt from
    ''' current fields.
    ''' </summary>
    Private _items As Generic.Dictionary(Of String, Object)
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Leaves every field at 0, so a default-constructed instance differs from Empty, whose fields
    ''' are all MinValue.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Assigns fields directly; QuantityFrom and QuantityTo are stored exactly as given, with no
    ''' ordering check between them.
    ''' </summary>
    Public Sub New(ByVal cookerTimeID As Int32, ByVal cookerID As Int32, ByVal itemID As Int32, ByVal quantityFrom As Double, ByVal quantityTo As Double, ByVal capacity As Double, ByVal cookTime As Double, ByVal preference As Int32)
        _cookerTimeID = cookerTimeID
        _cookerID = cookerID
        _itemID = itemID
        _quantityFrom = quantityFrom
        _quantityTo = quantityTo
        _capacity = capacity
        _cookTime = cookTime
        _preference = preference
    End Sub

    ''' <summary>
    ''' Reads only the current record, so the caller must have called Read first. Column names use
    ''' ID (CookerTimeID, ItemID), the same keys Items emits, so a map from Items suits the
    ''' IDictionary constructor. Pass False for closeAfterRead when more rows follow, as
    ''' ProjectionCookerTimeList does.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _cookerTimeID = Renvatec.Utilities.MxDataUtility.TryGetValueFromReader(reader, "CookerTimeID", Int32.MinValue)
        _cookerID = Renvatec.Utilities.MxDataUtility.TryGetValueFromReader(reader, "CookerID", Int32.MinValue)
        _itemID = Renvatec.Utilities.MxDataUtility.TryGetValueFromReader(reader, "ItemID", Int32.MinValue)
        ' Double.MinValue is about -1.8E308, a large negative number rather than zero, so code
        ' comparing against Empty must test for it rather than 0.
        _quantityFrom = Renvatec.Utilities.MxDataUtility.TryGetValueFromReader(reader, "QuantityFrom", Double.MinValue)
        _quantityTo = Renvatec.Utilities.MxDataUtility.TryGetValueFromReader(reader, "QuantityTo", Double.MinValue)
        _capacity = Renvatec.Utilities.MxDataUtility.TryGetValueFromReader(reader, "Capacity", Double.MinValue)
        _cookTime = Renvatec.Utilities.MxDataUtility.TryGetValueFromReader(reader, "CookTime", Double.MinValue)
        _preference = Renvatec.Utilities.MxDataUtility.TryGetValueFromReader(reader, "Preference", Int32.MinValue)

        If closeAfterRead = True Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same names and values as the reader constructor; no reader is involved, so nothing
    ''' is closed.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        _cookerTimeID = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "CookerTimeID", Int32.MinValue)
        _cookerID = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "CookerID", Int32.MinValue)
        _itemID = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "ItemID", Int32.MinValue)
        _quantityFrom = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "QuantityFrom", Double.MinValue)
        _quantityTo = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "QuantityTo", Double.MinValue)
        _capacity = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "Capacity", Double.MinValue)
        _cookTime = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "CookTime", Double.MinValue)
        _preference = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "Preference", Int32.MinValue)
    End Sub

#End Region

#Region " Public Properties "
    ''' <summary>
    ''' Each setter assigns its field and nulls _items; for example, after Items shows Capacity 4,
    ''' setting Capacity = 6 drops the map and the next Items read shows 6.
    ''' </summary>
    Public Property CookerTimeID() As Int32
        Get
            Return _cookerTimeID
        End Get
        Set(ByVal value As Int32)
            _cookerTimeID = value
            _items = Nothing
        End Set
    End Property

    Public Property CookerID() As Int32
        Get
            Return _cookerID
        End Get
        Set(ByVal value As Int32)
            _cookerID = value
            _items = Nothing
        End Set
    End Property

    Public Property ItemID() As Int32
        Get
            Return _itemID
        End Get
        Set(ByVal value As Int32)
            _itemID = value
            _items = Nothing
        End Set
    End Property

    Public Property QuantityFrom() As Double
        Get
            Return _quantityFrom
        End Get
        Set(ByVal value As Double)
            _quantityFrom = value
            _items = Nothing
        End Set
    End Property

    Public Property QuantityTo() As Double
        Get
            Return _quantityTo
        End Get
        Set(ByVal value As Double)
            _quantityTo = value
            _items = Nothing
        End Set
    End Property

    Public Property Capacity() As Double
        Get
            Return _capacity
        End Get
        Set(ByVal value As Double)
            _capacity = value
            _items = Nothing
        End Set
    End Property

    Public Property CookTime() As Double
        Get
            Return _cookTime
        End Get
        Set(ByVal value As Double)
            _cookTime = value
            _items = Nothing
        End Set
    End Property

    Public Property Preference() As Int32
        Get
            Return _preference
        End Get
        Set(ByVal value As Int32)
            _preference = value
            _items = Nothing
        End Set
    End Property
#End Region

#Region " Generic Properties "
    ''' <summary>
    ''' Built lazily, excluded from XML output, and returned as the same dictionary object until a
    ''' setter clears it.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public Overrides ReadOnly Property Items() As Generic.Dictionary(Of String, Object)
        Get
            If _items Is Nothing Then
                _items = New Generic.Dictionary(Of String, Object)
                _items.Add("CookerTimeID", _cookerTimeID)
                _items.Add("CookerID", _cookerID)
                _items.Add("ItemID", _itemID)
                _items.Add("QuantityFrom", _quantityFrom)
                _items.Add("QuantityTo", _quantityTo)
                _items.Add("Capacity", _capacity)
                _items.Add("CookTime", _cookTime)
                _items.Add("Preference", _preference)
            End If

            Return _items
        End Get
    End Property
#End Region

#Region " Empty Instance "
    Private Shared _empty As ProjectionCookerTime
    ''' <summary>
    ''' Created once on first read and shared; being mutable, any property set on it is visible to
    ''' every later caller.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As ProjectionCookerTime
        Get
            If _empty Is Nothing Then
                _empty = New ProjectionCookerTime
                With _empty
                    _empty.CookerTimeID = Int32.MinValue
                    _empty.CookerID = Int32.MinValue
                    _empty.ItemID = Int32.MinValue
                    _empty.QuantityFrom = Double.MinValue
                    _empty.QuantityTo = Double.MinValue
                    _empty.Capacity = Double.MinValue
                    _empty.CookTime = Double.MinValue
                    _empty.Preference = Int32.MinValue
                End With
            End If

            Return _empty
        End Get
    End Property
#End Region

End Class
