''' <summary>
''' Holds one item's cooking and holding settings. The settings can be loaded from constructor
''' arguments, from the current row of a data reader, or from a dictionary whose keys match the
''' column names. Each setter of a persisted field clears the cached Items dictionary, so the next
''' read of Items rebuilds it from current values. Alongside the configured minimum hold quantity,
''' the class keeps an adjusted minimum that is seeded lazily, moved through
''' AdjustMinimumHoldQuantity and scaled by Divisor on read, and is never written to Items.
''' DmpcItemCollection keys items by ItemId, fills itself from every row of a reader, and can drop
''' disabled items or list their ids.
''' </summary>
<Serializable()> _
Public Class DmpcItem
    Inherits MxBusinessObject

#Region " Declarations "

    ''' <summary>
    ''' Adjusted minimum hold, stored in the same per-divisor units as MinimumHoldQuantity. Zero
    ''' means it has not been seeded yet. No constructor sets it, and Items leaves it out.
    ''' </summary>
    Private _adjustedMinimumHold As Double
    ''' <summary>
    ''' This flag is not loaded by any constructor and is not copied into Items. Unlike the other
    ''' setters, its setter leaves the Items cache alone.
    ''' </summary>
    Private _hasSold As Boolean

    Private _itemId As Integer
    Private _itemName As String
    ''' <summary>
    ''' Scales the two Adjusted properties on read and divides the amounts passed to
    ''' AdjustMinimumHoldQuantity.
    ''' </summary>
    Private _divisor As Integer 'Could be a byte, but would take a lot of changes.
    Private _minimumHoldQuantity As Double
    Private _minimumCookQuantity As Double
    Private _holdTime As Double
    Private _cookTime As Double
    Private _flavour As String
    Private _enabled As Boolean
    Private _wasteLeeway As Short
    Private _prepTime As Short
    Private _cookInMultiples As Byte
    Private _cookUnitName As String
    Private _defaultCookUnitName As String
    Private _projectionTolerance As Decimal
    Private _projectionAdjustWindow As Byte
    Private _dynamicProjectionAdjusterLag As Short
    Private _dynamicProjectionAdjusterCapped As Boolean
    Private _dynamicProjectionAdjusterGrowthRate As Decimal
    Private _dynamicProjectionAdjusterResetMin As Short
    Private _dynamicProjectionAdjusterResetMax As Short

#End Region

    '*************************************************************************************************************
#Region " Properties "
    '*************************************************************************************************************

    Public ReadOnly Property AdjustedMinimumHoldQuantity() As Double
        Get
            ' The first read seeds the adjusted value, so calling this getter can change state.
            ' With a MinimumHoldQuantity of zero, the seed is zero again and is repeated on each
            ' read, which has no effect.
            If _adjustedMinimumHold = 0 Then
                _adjustedMinimumHold = MinimumHoldQuantity
            End If
            ' Math.Max keeps the result at or above the current MinimumHoldQuantity even if that
            ' value rose after the last adjustment; the result is then scaled by Divisor. Example:
            ' MinimumHoldQuantity 2 and Divisor 4 give 2 * 4 = 8 on the first read.
            Return Math.Max(_adjustedMinimumHold, MinimumHoldQuantity) * Divisor
        End Get
    End Property

    ''' <summary>
    ''' Discards every earlier adjustment by returning the stored value to the configured minimum.
    ''' Call this after lowering MinimumHoldQuantity if old adjustments should not carry over.
    ''' </summary>
    Public Sub ResetMinimumHoldQuantity()
        _adjustedMinimumHold = MinimumHoldQuantity
    End Sub

    ''' <summary>
    ''' amount is in scaled units, the same units AdjustedMinimumHoldQuantity returns, and is
    ''' divided by Divisor before being stored, so Divisor must be nonzero. Continuing the example
    ''' with Divisor 4 and a stored value of 2: an amount of 6 adds 1.5, giving 3.5, which reads
    ''' back as 14.
    ''' </summary>
    Public Sub AdjustMinimumHoldQuantity(ByVal amount As Double)
        ' Decreases are floored at MinimumHoldQuantity. From 3.5, an amount of -10 gives 3.5 - 2.5
        ' = 1.0, which is clamped to 2 and reads back as 8. An amount of zero takes the Else
        ' branch.
        If Math.Sign(amount) = -1 Then
            _adjustedMinimumHold = Math.Max(_adjustedMinimumHold + (amount / Divisor), MinimumHoldQuantity)
        Else
            ' Increases have no upper bound. If the value is still unseeded (zero), this branch
            ' does not seed it, so an increase made before the first read counts from zero. For
            ' example, +6 with Divisor 4 stores 1.5, and the getter's Math.Max then lifts the
            ' result back to the minimum of 2.
            _adjustedMinimumHold += (amount / Divisor)
        End If
    End Sub

    Public ReadOnly Property AdjustedMinimumCookQuantity() As Double
        Get
            ' There is no adjustable cook minimum; this is the configured minimum scaled by
            ' Divisor, for example 3 * 4 = 12.
            Return MinimumCookQuantity * Divisor
        End Get
    End Property

    Public Property HasSold() As Boolean
        Get
            Return _hasSold
        End Get

        Set(ByVal value As Boolean)
            _hasSold = value
        End Set
    End Property

    Public Property ItemId() As Integer
        Get
            Return _itemId
        End Get

        Set(ByVal value As Integer)
            _itemId = value
            ' Each persisted property's setter clears _items so the next Items read reflects the
            ' new value. A new persisted field needs this same line in its setter and an entry in
            ' Items.
            _items = Nothing
        End Set
    End Property

    Public Property ItemName() As String
        Get
            Return _itemName
        End Get

        Set(ByVal value As String)
            _itemName = value
            _items = Nothing
        End Set
    End Property

    Public Property Divisor() As Integer
        Get
            Return _divisor
        End Get

        Set(ByVal value As Integer)
            _divisor = value
            _items = Nothing
        End Set
    End Property

    Public Property MinimumHoldQuantity() As Double
        Get
            Return _minimumHoldQuantity
        End Get

        Set(ByVal value As Double)
            _minimumHoldQuantity = value
            ' Changing the minimum does not touch _adjustedMinimumHold. A raised minimum still
            ' takes effect through the Math.Max in AdjustedMinimumHoldQuantity. A lowered one
            ' leaves the earlier seeded or adjusted value in place until ResetMinimumHoldQuantity
            ' is called.
            _items = Nothing
        End Set
    End Property

    Public Property MinimumCookQuantity() As Double
        Get
            Return _minimumCookQuantity
        End Get

        Set(ByVal value As Double)
            _minimumCookQuantity = value
            _items = Nothing
        End Set
    End Property

    Public Property HoldTime() As Double
        Get
            Return _holdTime
        End Get

        Set(ByVal value As Double)
            _holdTime = value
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

    Public Property Flavour() As String
        Get
            Return _flavour
        End Get

        Set(ByVal value As String)
            _flavour = value
            _items = Nothing
        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Return _enabled
        End Get

        Set(ByVal value As Boolean)
            _enabled = value
            _items = Nothing
        End Set
    End Property

    Public Property WasteLeeway() As Short
        Get
            Return _wasteLeeway
        End Get

        Set(ByVal value As Short)
            _wasteLeeway = value
            _items = Nothing
        End Set
    End Property

    Public Property PrepTime() As Short
        Get
            Return _prepTime
        End Get

        Set(ByVal value As Short)
            _prepTime = value
            _items = Nothing
        End Set
    End Property

    Public Property CookInMultiples() As Byte
        Get
            Return _cookInMultiples
        End Get

        Set(ByVal value As Byte)
            _cookInMultiples = value
            _items = Nothing
        End Set
    End Property

    Public Property CookUnitName() As String
        Get
            Return _cookUnitName
        End Get

        Set(ByVal value As String)
            _cookUnitName = value
            _items = Nothing
        End Set
    End Property

    Public Property DefaultCookUnitName() As String
        Get
            Return _defaultCookUnitName
        End Get

        Set(ByVal value As String)
            _defaultCookUnitName = value
            _items = Nothing
        End Set
    End Property

    Public Property ProjectionTolerance() As Decimal
        Get
            Return _projectionTolerance
        End Get
        Set(ByVal value As Decimal)
            _projectionTolerance = value
            _items = Nothing
        End Set
    End Property

    Public Property ProjectionAdjustWindow() As Byte
        Get
            Return _projectionAdjustWindow
        End Get
        Set(ByVal value As Byte)
            _projectionAdjustWindow = value
            _items = Nothing
        End Set
    End Property

    Public Property DynamicProjectionAdjusterLag() As Short
        Get
            Return _dynamicProjectionAdjusterLag
        End Get
        Set(ByVal value As Short)
            _dynamicProjectionAdjusterLag = value
            _items = Nothing
        End Set
    End Property

    Public Property DynamicProjectionAdjusterCapped() As Boolean
        Get
            Return _dynamicProjectionAdjusterCapped
        End Get
        Set(ByVal value As Boolean)
            _dynamicProjectionAdjusterCapped = value
            _items = Nothing
        End Set
    End Property

    Public Property DynamicProjectionAdjusterGrowthRate() As Decimal
        Get
            Return _dynamicProjectionAdjusterGrowthRate
        End Get
        Set(ByVal value As Decimal)
            _dynamicProjectionAdjusterGrowthRate = value
            _items = Nothing
        End Set
    End Property

    Public Property DynamicProjectionAdjusterResetMin() As Short
        Get
            Return _dynamicProjectionAdjusterResetMin
        End Get
        Set(ByVal value As Short)
            _dynamicProjectionAdjusterResetMin = value
            _items = Nothing
        End Set
    End Property

    Public Property DynamicProjectionAdjusterResetMax() As Short
        Get
            Return _dynamicProjectionAdjusterResetMax
        End Get
        Set(ByVal value As Short)
            _dynamicProjectionAdjusterResetMax = value
            _items = Nothing
        End Set
    End Property

#End Region


    '*************************************************************************************************************
#Region " Constructors "
    '*************************************************************************************************************

    Public Sub New()

    End Sub

    Public Sub New(ByVal itemId As Integer, _
                   ByVal itemName As String, _
                   ByVal divisor As Integer, _
                   ByVal minimumHoldQuantity As Double, _
                   ByVal minimumCookQuantity As Double, _
                   ByVal holdTime As Double, _
                   ByVal cookTime As Double, _
                   ByVal flavour As String, _
                   ByVal enabled As Boolean, _
                   ByVal wasteLeeway As Short, _
                   ByVal prepTime As Short, _
                   ByVal cookInMultiples As Byte, _
                   ByVal cookUnitName As String, _
                   ByVal defaultCookUnitName As String, _
                   ByVal projectionTolerance As Decimal, _
                   ByVal projectionAdjustWindow As Byte, _
                   ByVal dynamicProjectionAdjusterLag As Short, _
                   ByVal dynamicProjectionAdjusterCapped As Boolean, _
                   ByVal dynamicProjectionAdjusterGrowthRate As Decimal, _
                   ByVal dynamicProjectionAdjusterResetMin As Short, _
                   ByVal dynamicProjectionAdjusterResetMax As Short _
                  )

        ' Assigns fields directly rather than through the setters. _items is already Nothing on a
        ' new object, and _adjustedMinimumHold stays zero so that the first read of
        ' AdjustedMinimumHoldQuantity seeds it.
        _itemId = itemId
        _itemName = itemName
        _divisor = divisor
        _minimumHoldQuantity = minimumHoldQuantity
        _minimumCookQuantity = minimumCookQuantity
        _holdTime = holdTime
        _cookTime = cookTime
        _flavour = flavour
        _enabled = enabled
        _wasteLeeway = wasteLeeway
        _prepTime = prepTime
        _cookInMultiples = cookInMultiples
        _cookUnitName = cookUnitName
        _defaultCookUnitName = defaultCookUnitName
        _projectionTolerance = projectionTolerance
        _projectionAdjustWindow = projectionAdjustWindow
        _dynamicProjectionAdjusterLag = dynamicProjectionAdjusterLag
        _dynamicProjectionAdjusterCapped = dynamicProjectionAdjusterCapped
        _dynamicProjectionAdjusterGrowthRate = dynamicProjectionAdjusterGrowthRate
        _dynamicProjectionAdjusterResetMin = dynamicProjectionAdjusterResetMin
        _dynamicProjectionAdjusterResetMax = dynamicProjectionAdjusterResetMax

    End Sub

    ''' <summary>
    ''' Loads one row. DmpcItemCollection calls Read before each construction, so the reader must
    ''' already be positioned on a row. Each column gets its own fallback: MinValue for numeric
    ''' types, Nothing for strings, False for flags.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _itemId = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(reader, "ItemId", Integer.MinValue)
        _itemName = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(reader, "ItemName", CType(Nothing, String))
        _divisor = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(reader, "Divisor", Integer.MinValue)
        _minimumHoldQuantity = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(reader, "MinimumHoldQuantity", Double.MinValue)
        _minimumCookQuantity = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(reader, "MinimumCookQuantity", Double.MinValue)
        _holdTime = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(reader, "HoldTime", Double.MinValue)
        _cookTime = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(reader, "CookTime", Double.MinValue)
        _flavour = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(reader, "Flavour", CType(Nothing, String))
        _enabled = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(reader, "Enabled", False)
        _wasteLeeway = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(reader, "WasteLeeway", Short.MinValue)
        _prepTime = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(reader, "PrepTime", Short.MinValue)
        ' CookInMultiples and ProjectionAdjustWindow are Byte fields, so their fallback is
        ' CByte(0) instead of a MinValue.
        _cookInMultiples = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(reader, "CookInMultiples", CByte(0))
        _cookUnitName = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(reader, "CookUnitName", CType(Nothing, String))
        _defaultCookUnitName = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(reader, "DefaultCookUnitName", CType(Nothing, String))
        _projectionTolerance = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(reader, "ProjectionTolerance", Decimal.MinValue)
        _projectionAdjustWindow = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(reader, "ProjectionAdjustWindow", CByte(0))
        _dynamicProjectionAdjusterLag = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(reader, "DynamicProjectionAdjusterLag", Short.MinValue)
        _dynamicProjectionAdjusterCapped = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(reader, "DynamicProjectionAdjusterCapped", False)
        _dynamicProjectionAdjusterGrowthRate = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(reader, "DynamicProjectionAdjusterGrowthRate", Decimal.MinValue)
        _dynamicProjectionAdjusterResetMin = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(reader, "DynamicProjectionAdjusterResetMin", Short.MinValue)
        _dynamicProjectionAdjusterResetMax = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(reader, "DynamicProjectionAdjusterResetMax", Short.MinValue)

        ' With the default True the reader is closed after a single item, so reading several rows
        ' requires passing False, as DmpcItemCollection does.
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same keys and numeric fallbacks as the reader constructor, but a missing string
    ''' entry falls back to String.Empty instead of Nothing. These fallbacks equal the values Empty
    ''' assigns, and the keys are exactly the ones Items writes, so a dictionary produced by Items
    ''' carries every key looked up here.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        _itemId = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "ItemId", Integer.MinValue)
        _itemName = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "ItemName", String.Empty)
        _divisor = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "Divisor", Integer.MinValue)
        _minimumHoldQuantity = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "MinimumHoldQuantity", Double.MinValue)
        _minimumCookQuantity = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "MinimumCookQuantity", Double.MinValue)
        _holdTime = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "HoldTime", Double.MinValue)
        _cookTime = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "CookTime", Double.MinValue)
        _flavour = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "Flavour", String.Empty)
        _enabled = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "Enabled", False)
        _wasteLeeway = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "WasteLeeway", Short.MinValue)
        _prepTime = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "PrepTime", Short.MinValue)
        _cookInMultiples = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "CookInMultiples", CByte(0))
        _cookUnitName = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "CookUnitName", String.Empty)
        _defaultCookUnitName = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "DefaultCookUnitName", String.Empty)
        _projectionTolerance = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "ProjectionTolerance", Decimal.MinValue)
        _projectionAdjustWindow = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "ProjectionAdjustWindow", CByte(0))
        _dynamicProjectionAdjusterLag = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "DynamicProjectionAdjusterLag", Short.MinValue)
        _dynamicProjectionAdjusterCapped = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "DynamicProjectionAdjusterCapped", False)
        _dynamicProjectionAdjusterGrowthRate = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "DynamicProjectionAdjusterGrowthRate", Decimal.MinValue)
        _dynamicProjectionAdjusterResetMin = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "DynamicProjectionAdjusterResetMin", Short.MinValue)
        _dynamicProjectionAdjusterResetMax = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "DynamicProjectionAdjusterResetMax", Short.MinValue)
    End Sub

#End Region


    '*************************************************************************************************************
#Region " Methods "
    '*************************************************************************************************************

    Private _items As Dictionary(Of String, Object)

    ''' <summary>
    ''' Excluded from XML serialization by XmlIgnore. The dictionary is built lazily and cached
    ''' until a setter clears it.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' Callers receive the cached instance itself, so changes they make to the returned
            ' dictionary remain until the next rebuild.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("ItemId", _itemId)
                _items.Add("ItemName", _itemName)
                _items.Add("Divisor", _divisor)
                _items.Add("MinimumHoldQuantity", _minimumHoldQuantity)
                _items.Add("MinimumCookQuantity", _minimumCookQuantity)
                _items.Add("HoldTime", _holdTime)
                _items.Add("CookTime", _cookTime)
                _items.Add("Flavour", _flavour)
                _items.Add("Enabled", _enabled)
                _items.Add("WasteLeeway", _wasteLeeway)
                _items.Add("PrepTime", _prepTime)
                _items.Add("CookInMultiples", _cookInMultiples)
                _items.Add("CookUnitName", _cookUnitName)
                _items.Add("DefaultCookUnitName", _defaultCookUnitName)
                _items.Add("ProjectionTolerance", _projectionTolerance)
                _items.Add("ProjectionAdjustWindow", _projectionAdjustWindow)
                _items.Add("DynamicProjectionAdjusterLag", _dynamicProjectionAdjusterLag)
                _items.Add("DynamicProjectionAdjusterCapped", _dynamicProjectionAdjusterCapped)
                _items.Add("DynamicProjectionAdjusterGrowthRate", _dynamicProjectionAdjusterGrowthRate)
                _items.Add("DynamicProjectionAdjusterResetMin", _dynamicProjectionAdjusterResetMin)
                _items.Add("DynamicProjectionAdjusterResetMax", _dynamicProjectionAdjusterResetMax)
            End If
            Return _items
        End Get
    End Property

    Private Shared _empty As DmpcItem

    Public Shared ReadOnly Property Empty() As DmpcItem
        Get
            ' Created once, on first access, and then shared by every caller, so a change made to
            ' Empty through its setters is seen everywhere.
            If _empty Is Nothing Then
                _empty = New DmpcItem
                ' Values are assigned through the setters, each of which clears _items, and they
                ' match the fallbacks passed by the dictionary constructor.
                With _empty
                    .ItemId = Integer.MinValue
                    .ItemName = String.Empty
                    .Divisor = Integer.MinValue
                    .MinimumHoldQuantity = Double.MinValue
                    .MinimumCookQuantity = Double.MinValue
                    .HoldTime = Double.MinValue
                    .CookTime = Double.MinValue
                    .Flavour = String.Empty
                    .Enabled = False
                    .WasteLeeway = Short.MinValue
                    .PrepTime = Short.MinValue
                    .CookInMultiples = 0
                    .CookUnitName = String.Empty
                    .DefaultCookUnitName = String.Empty
                    .ProjectionTolerance = Decimal.MinValue
                    .ProjectionAdjustWindow = 0
                    .DynamicProjectionAdjusterLag = Short.MinValue
                    .DynamicProjectionAdjusterCapped = False
                    .DynamicProjectionAdjusterGrowthRate = Decimal.MinValue
                    .DynamicProjectionAdjusterResetMin = Short.MinValue
                    .DynamicProjectionAdjusterResetMax = Short.MinValue
                End With
            End If
            Return _empty
        End Get
    End Property

#End Region


End Class

Public Class DmpcItemCollection
    Inherits System.Collections.ObjectModel.KeyedCollection(Of Integer, DmpcItem)

    ''' <summary>
    ''' KeyedCollection calls this when an item is inserted, so changing an item's ItemId after
    ''' adding it leaves its lookup key stale. Adding a second item with the same ItemId throws.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(ByVal item As DmpcItem) As Integer
        Return item.ItemId
    End Function

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Each row becomes a DmpcItem built with closeAfterRead False, so the reader stays open for
    ''' the next Read. The reader is closed afterwards, with no option to keep it open. A row
    ''' repeating an ItemId makes Add throw.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        While reader.Read
            Me.Add(New DmpcItem(reader, False))
        End While
        If Not reader.IsClosed() Then
            reader.Close()
        End If
    End Sub

    Public Sub RemoveDisabledItems()
        ' Keys are collected first because removing items while For Each walks Me.Items would
        ' invalidate the enumerator and throw.
        Dim itemsToRemove As New ArrayList
        'Build the list of keys to remove.
        For Each item As DmpcItem In Me.Items
            If Not item.Enabled Then itemsToRemove.Add(item.ItemId)
        Next
        'Remove the disabled items from the collection.
        For Each key As Integer In itemsToRemove
            ' Removal is by key. Example: items 5 (enabled), 7 and 9 (both disabled) leave only
            ' item 5.
            Me.Remove(key)
        Next
    End Sub

    ''' <summary>
    ''' Ids come back in the collection's current order; for example, adding 9 and then 3 yields {9,
    ''' 3}. An empty collection yields an empty array.
    ''' </summary>
    Public Function ToItemIdArray() As Integer()
        Dim kidList As New List(Of Integer)
        For Each item As DmpcItem In Me.Items
            kidList.Add(item.ItemId)
        Next
        Return kidList.ToArray()
    End Function

End Class
