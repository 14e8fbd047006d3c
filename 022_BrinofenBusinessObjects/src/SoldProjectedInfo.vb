''' <summary>
''' Holds an item id with sold, projected and adjusted quantities as doubles, built from explicit
''' values or an IDictionary; unlike the other records here it has no reader constructor. Setters
''' clear the cached Items map so it is rebuilt from current fields, and the shared Empty instance
''' holds Int32.MinValue and Double.MinValue.
''' </summary>
<System.Serializable()> Public Class SoldProjectedInfo
    Inherits Brinofen.BusinessObjects.MxBusinessObject

#Region " Private Members "
    Private _itemId As Int32
    Private _sold As Double
    Private _projected As Double
    Private _adjusted As Double
    Private _items As Generic.Dictionary(Of String, Object)
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Fields start at 0, so this differs from Empty, whose values are MinValue.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal itemId As Int32, ByVal sold As Double, ByVal projected As Double, ByVal adjusted As Double)
        _itemId = itemId
        _sold = sold
        _projected = projected
        _adjusted = adjusted
    End Sub

    ''' <summary>
    ''' Keys ItemId, Sold, Projected and Adjusted match the Items keys, so a map from Items
    ''' round-trips; Int32.MinValue or Double.MinValue is passed with each key.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        _itemId = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "ItemId", Int32.MinValue)
        _sold = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "Sold", Double.MinValue)
        _projected = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "Projected", Double.MinValue)
        _adjusted = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "Adjusted", Double.MinValue)
    End Sub

#End Region

#Region " Public Properties "
    Public Property ItemId() As Int32
        Get
            Return _itemId
        End Get
        Set(ByVal value As Int32)
            _itemId = value
            _items = Nothing
        End Set
    End Property

    Public Property Sold() As Double
        Get
            Return _sold
        End Get
        Set(ByVal value As Double)
            _sold = value
            _items = Nothing
        End Set
    End Property

    Public Property Projected() As Double
        Get
            Return _projected
        End Get
        Set(ByVal value As Double)
            _projected = value
            _items = Nothing
        End Set
    End Property

    Public Property Adjusted() As Double
        Get
            Return _adjusted
        End Get
        Set(ByVal value As Double)
            _adjusted = value
            _items = Nothing
        End Set
    End Property

#End Region

#Region " Generic Properties "
    <Xml.Serialization.XmlIgnore()> Public Overrides ReadOnly Property Items() As Generic.Dictionary(Of String, Object)
        Get
            ' Rebuilt only after a setter has cleared the cache; otherwise the same dictionary
            ' object is returned.
            If _items Is Nothing Then
                _items = New Generic.Dictionary(Of String, Object)
                _items.Add("ItemId", _itemId)
                _items.Add("Sold", _sold)
                _items.Add("Projected", _projected)
                _items.Add("Adjusted", _adjusted)
            End If

            Return _items
        End Get
    End Property
#End Region

#Region " Empty Instance "
    Private Shared _empty As SoldProjectedInfo
    ''' <summary>
    ''' Created on first access and shared; changing one of its properties changes it for every
    ''' caller.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As SoldProjectedInfo
        Get
            If _empty Is Nothing Then
                _empty = New SoldProjectedInfo
                With _empty
                    _empty.ItemId = Int32.MinValue
                    _empty.Sold = Double.MinValue
                    _empty.Projected = Double.MinValue
                    _empty.Adjusted = Double.MinValue
                End With
            End If

            Return _empty
        End Get
    End Property
#End Region

End Class
