' Holds ImportMapSourceID, ImportEntityID and ItemSalesCategoryID as Int64, and SourceCategoryID
' as a String, in an MxBusinessObject. Instances come from explicit values, the current
' IDataReader row, an IDictionary, or another instance. Items builds a name-to-value dictionary on
' demand and every setter discards it. PropertyInformation reflects the same four properties for
' building data readers. A missing SourceCategoryID becomes Nothing from a reader but String.Empty
' from a dictionary, and Empty also uses String.Empty.
Imports RENVATEC.Utilities
Imports System.Xml.Serialization

<Serializable()> _
Public Class CustomIDMappedImportMapSourceSalesItemCategory

    Inherits MxBusinessObject


#Region "PROPERTIES"

#Region "P:ImportMapSourceID"
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _importMapSourceID As Int64

    Public Overridable Property ImportMapSourceID() As Int64
        Get
            Return _importMapSourceID
        End Get
        Set(ByVal value As Int64)
            _importMapSourceID = value
            _items = Nothing
        End Set
    End Property
#End Region

#Region "P:ImportEntityID"
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _importEntityID As Int64

    Public Overridable Property ImportEntityID() As Int64
        Get
            Return _importEntityID
        End Get
        Set(ByVal value As Int64)
            _importEntityID = value
            _items = Nothing
        End Set
    End Property
#End Region

#Region "P:SourceCategoryID"
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _sourceCategoryID As String

    Public Overridable Property SourceCategoryID() As String
        Get
            Return _sourceCategoryID
        End Get
        Set(ByVal value As String)
            _sourceCategoryID = value
            ' Like the other setters, this clears _items so Items never returns the replaced
            ' value. The new string may be Nothing, which the dictionary stores as is.
            _items = Nothing
        End Set
    End Property
#End Region

#Region "P:ItemSalesCategoryID"
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _itemSalesCategoryID As Int64

    Public Overridable Property ItemSalesCategoryID() As Int64
        Get
            Return _itemSalesCategoryID
        End Get
        Set(ByVal value As Int64)
            _itemSalesCategoryID = value
            _items = Nothing
        End Set
    End Property
#End Region

#End Region

#Region "CONSTRUCTORS"

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Writes the fields directly; no cache needs clearing because _items starts as Nothing.
    ''' </summary>
    Public Sub New(ByVal importMapSourceID As Int64,
ByVal importEntityID As Int64,
ByVal sourceCategoryID As String,
ByVal itemSalesCategoryID As Int64)
        MyBase.New()
        _importMapSourceID = importMapSourceID
        _importEntityID = importEntityID
        _sourceCategoryID = sourceCategoryID
        _itemSalesCategoryID = itemSalesCategoryID
    End Sub

#Region "CONSTRUCTORS - READER"

    ''' <summary>
    ''' Only the current row is read and Read is never called, so the reader must already be
    ''' positioned. The default closeAfterRead of True closes it after this single row; the list
    ''' constructor passes False.
    ''' </summary>
    Public Sub New(ByVal reader As System.Data.IDataReader, Optional ByVal closeAfterRead As Boolean = True)

        ' Each numeric column uses Int64.MinValue as its fallback, matching the unset marker in
        ' Empty.
        _importMapSourceID = MxDataUtility.TryGetValueFromReader(reader, "ImportMapSourceID", Int64.MinValue)

        _importEntityID = MxDataUtility.TryGetValueFromReader(reader, "ImportEntityID", Int64.MinValue)

        ' The fallback is Nothing here but String.Empty in the dictionary constructor, so an
        ' object built from a row may hold Nothing where a dictionary-built one holds an empty
        ' string.
        _sourceCategoryID = MxDataUtility.TryGetValueFromReader(reader, "SourceCategoryID", CType(Nothing, String))

        _itemSalesCategoryID = MxDataUtility.TryGetValueFromReader(reader, "ItemSalesCategoryID", Int64.MinValue)

        ' Same parameter as closeAfterRead; Visual Basic does not distinguish case in names.
        If CloseAfterRead Then
            reader.Close()
        End If
    End Sub

#End Region


#Region "CONSTRUCTORS - DICTIONARY"

    ''' <summary>
    ''' Reads the key names that Items writes, so the Items dictionary of another instance is a
    ''' valid argument.
    ''' </summary>
    Public Sub New(ByVal dictionary As System.Collections.IDictionary)

        _importMapSourceID = MxDataUtility.TryGetValueFromDictionary(dictionary, "ImportMapSourceID", Int64.MinValue)

        _importEntityID = MxDataUtility.TryGetValueFromDictionary(dictionary, "ImportEntityID", Int64.MinValue)

        _sourceCategoryID = MxDataUtility.TryGetValueFromDictionary(dictionary, "SourceCategoryID", String.Empty)

        _itemSalesCategoryID = MxDataUtility.TryGetValueFromDictionary(dictionary, "ItemSalesCategoryID", Int64.MinValue)

    End Sub

#End Region

#Region "CONSTRUCTORS - OBJECT"

    ''' <summary>
    ''' These names resolve, ignoring case, to this object's properties, so every value passes
    ''' through a setter. The copy is a separate object with equal values. A Nothing source causes
    ''' NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal source As CustomIDMappedImportMapSourceSalesItemCategory)
        importMapSourceID = source.ImportMapSourceID
        importEntityID = source.ImportEntityID
        sourceCategoryID = source.SourceCategoryID
        itemSalesCategoryID = source.ItemSalesCategoryID
    End Sub
#End Region

#End Region

#Region "PUBLIC METHODS"

#Region "P:Items"

    ''' <summary>
    ''' Cache for Items, reset to Nothing by any setter.
    ''' </summary>
    Dim _items As Dictionary(Of String, Object)

    ''' <summary>
    ''' Kept out of XML serialization since it only mirrors the properties.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)

        Get
            ' Built on the first read after a reset and then reused. The caller gets the cache
            ' itself, so changing its entries does not write back to the fields.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("ImportMapSourceID", _importMapSourceID)
                _items.Add("ImportEntityID", _importEntityID)
                _items.Add("SourceCategoryID", _sourceCategoryID)
                _items.Add("ItemSalesCategoryID", _itemSalesCategoryID)
            End If
            Return _items
        End Get
    End Property
#End Region

#End Region

#Region "OTHER PROPERTIES"

#Region "Empty"
    ''' <summary>
    ''' Lazily creates one shared instance with numeric IDs at Int64.MinValue and SourceCategoryID
    ''' at String.Empty. Every caller shares it, so modifying it changes Empty for all.
    ''' </summary>
    Public Overloads Shared ReadOnly Property Empty() As CustomIDMappedImportMapSourceSalesItemCategory
        <System.Diagnostics.DebuggerStepThrough()> Get
            If _empty Is Nothing Then
                _empty = New CustomIDMappedImportMapSourceSalesItemCategory()
                ' Explicit assignments are needed because a fresh instance holds 0 and Nothing
                ' rather than these markers.
                With _empty
                    .ImportMapSourceID = Int64.MinValue
                    .ImportEntityID = Int64.MinValue
                    .SourceCategoryID = String.Empty
                    .ItemSalesCategoryID = Int64.MinValue
                End With
            End If
            Return _empty
        End Get
    End Property

    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private Shared _empty As CustomIDMappedImportMapSourceSalesItemCategory
#End Region


#End Region

#Region "PropertyInformation"

    ''' <summary>
    ''' Finds the four properties by reflection in Items key order. GetProperty yields Nothing for a
    ''' stale name, so these strings must match the property names exactly.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim thisType As Type = GetType(CustomIDMappedImportMapSourceSalesItemCategory)
        Dim result As New PropertyInfoCollection
        result.Add(thisType.GetProperty("ImportMapSourceID"))
        result.Add(thisType.GetProperty("ImportEntityID"))
        result.Add(thisType.GetProperty("SourceCategoryID"))
        result.Add(thisType.GetProperty("ItemSalesCategoryID"))
        Return result
    End Function

#End Region
#Region "ReaderPropertyInformation"

    ''' <summary>
    ''' Used by the list classes' CreateReader for MxBusinessObjectDataReader; returns the same set
    ''' as PropertyInformation.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        Return PropertyInformation()
    End Function

#End Region

End Class
