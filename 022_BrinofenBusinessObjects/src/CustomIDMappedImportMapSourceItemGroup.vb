' Holds four Int64 IDs (ImportMapSourceID, ImportEntityID, SourceItemGroupID, ItemGroupID) as an
' MxBusinessObject. An instance can be built from explicit values, from the current row of an
' IDataReader, from an IDictionary, or by copying another instance. The reader and dictionary
' paths pass Int64.MinValue as the fallback, which is the value Empty uses for unset IDs. Items
' lazily builds a name-to-value dictionary from the fields, and every setter throws it away, so a
' read after any property change sees the new values. PropertyInformation names the same four
' properties for the list class's data reader.
Imports RENVATEC.Utilities
Imports System.Xml.Serialization

<Serializable()> _
Public Class CustomIDMappedImportMapSourceItemGroup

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
            ' Each of the four setters clears the _items cache so the next Items read rebuilds it
            ' from the current fields. A setter that skipped this would leave Items returning the
            ' old ID.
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

#Region "P:SourceItemGroupID"
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _sourceItemGroupID As Int64

    Public Overridable Property SourceItemGroupID() As Int64
        Get
            Return _sourceItemGroupID
        End Get
        Set(ByVal value As Int64)
            _sourceItemGroupID = value
            _items = Nothing
        End Set
    End Property
#End Region

#Region "P:ItemGroupID"
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _itemGroupID As Int64

    Public Overridable Property ItemGroupID() As Int64
        Get
            Return _itemGroupID
        End Get
        Set(ByVal value As Int64)
            _itemGroupID = value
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
    ''' Writes the fields directly rather than through the setters. This is enough because _items is
    ''' still Nothing on a new instance.
    ''' </summary>
    Public Sub New(ByVal importMapSourceID As Int64,
ByVal importEntityID As Int64,
ByVal sourceItemGroupID As Int64,
ByVal itemGroupID As Int64)
        MyBase.New()
        _importMapSourceID = importMapSourceID
        _importEntityID = importEntityID
        _sourceItemGroupID = sourceItemGroupID
        _itemGroupID = itemGroupID
    End Sub

#Region "CONSTRUCTORS - READER"

    ''' <summary>
    ''' Reads only the row the reader is already on and never calls Read, so the caller must advance
    ''' it first. With the default closeAfterRead of True the reader is closed after this one row,
    ''' so a caller looping over rows passes False.
    ''' </summary>
    Public Sub New(ByVal reader As System.Data.IDataReader, Optional ByVal closeAfterRead As Boolean = True)

        ' Every column lookup passes Int64.MinValue as its fallback, the same marker Empty uses
        ' for an unset ID.
        _importMapSourceID = MxDataUtility.TryGetValueFromReader(reader, "ImportMapSourceID", Int64.MinValue)

        _importEntityID = MxDataUtility.TryGetValueFromReader(reader, "ImportEntityID", Int64.MinValue)

        _sourceItemGroupID = MxDataUtility.TryGetValueFromReader(reader, "SourceItemGroupID", Int64.MinValue)

        _itemGroupID = MxDataUtility.TryGetValueFromReader(reader, "ItemGroupID", Int64.MinValue)

        ' CloseAfterRead is the closeAfterRead parameter, because Visual Basic names are
        ' case-insensitive.
        If CloseAfterRead Then
            reader.Close()
        End If
    End Sub

#End Region


#Region "CONSTRUCTORS - DICTIONARY"

    ''' <summary>
    ''' Looks up the same key names that Items produces. Because Items returns a Dictionary, which
    ''' implements IDictionary, another instance's Items can be passed in here.
    ''' </summary>
    Public Sub New(ByVal dictionary As System.Collections.IDictionary)

        _importMapSourceID = MxDataUtility.TryGetValueFromDictionary(dictionary, "ImportMapSourceID", Int64.MinValue)

        _importEntityID = MxDataUtility.TryGetValueFromDictionary(dictionary, "ImportEntityID", Int64.MinValue)

        _sourceItemGroupID = MxDataUtility.TryGetValueFromDictionary(dictionary, "SourceItemGroupID", Int64.MinValue)

        _itemGroupID = MxDataUtility.TryGetValueFromDictionary(dictionary, "ItemGroupID", Int64.MinValue)

    End Sub

#End Region

#Region "CONSTRUCTORS - OBJECT"

    ''' <summary>
    ''' The lowercase names resolve to this instance's properties, since Visual Basic ignores case
    ''' and no local shares them. Each value therefore goes through a setter, and the result is a
    ''' separate object with equal IDs. A Nothing source raises NullReferenceException on the first
    ''' read.
    ''' </summary>
    Public Sub New(ByVal source As CustomIDMappedImportMapSourceItemGroup)
        importMapSourceID = source.ImportMapSourceID
        importEntityID = source.ImportEntityID
        sourceItemGroupID = source.SourceItemGroupID
        itemGroupID = source.ItemGroupID
    End Sub
#End Region

#End Region

#Region "PUBLIC METHODS"

#Region "P:Items"

    ''' <summary>
    ''' Cache behind Items; Nothing means it must be rebuilt on the next read.
    ''' </summary>
    Dim _items As Dictionary(Of String, Object)

    ''' <summary>
    ''' XmlIgnore keeps this derived dictionary out of XML serialization, since the four ID
    ''' properties already carry the data.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)

        Get
            ' Built once and reused until a setter clears it. The caller receives the cached
            ' object itself, so edits to it do not reach the fields and persist until the next
            ' setter call.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("ImportMapSourceID", _importMapSourceID)
                _items.Add("ImportEntityID", _importEntityID)
                _items.Add("SourceItemGroupID", _sourceItemGroupID)
                _items.Add("ItemGroupID", _itemGroupID)
            End If
            Return _items
        End Get
    End Property
#End Region

#End Region

#Region "OTHER PROPERTIES"

#Region "Empty"
    ''' <summary>
    ''' Returns one shared instance, created on first use, whose four IDs are Int64.MinValue. Every
    ''' caller gets the same object, so setting a property on it changes Empty for all of them.
    ''' </summary>
    Public Overloads Shared ReadOnly Property Empty() As CustomIDMappedImportMapSourceItemGroup
        <System.Diagnostics.DebuggerStepThrough()> Get
            If _empty Is Nothing Then
                _empty = New CustomIDMappedImportMapSourceItemGroup()
                ' The default constructor leaves the IDs at 0, so they are set explicitly to
                ' Int64.MinValue here.
                With _empty
                    .ImportMapSourceID = Int64.MinValue
                    .ImportEntityID = Int64.MinValue
                    .SourceItemGroupID = Int64.MinValue
                    .ItemGroupID = Int64.MinValue
                End With
            End If
            Return _empty
        End Get
    End Property

    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private Shared _empty As CustomIDMappedImportMapSourceItemGroup
#End Region


#End Region

#Region "PropertyInformation"

    ''' <summary>
    ''' Finds the four properties by name through reflection, in the same order as the Items keys.
    ''' GetProperty returns Nothing for a name that no longer matches, so these strings must follow
    ''' any property rename.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim thisType As Type = GetType(CustomIDMappedImportMapSourceItemGroup)
        Dim result As New PropertyInfoCollection
        result.Add(thisType.GetProperty("ImportMapSourceID"))
        result.Add(thisType.GetProperty("ImportEntityID"))
        result.Add(thisType.GetProperty("SourceItemGroupID"))
        result.Add(thisType.GetProperty("ItemGroupID"))
        Return result
    End Function

#End Region
#Region "ReaderPropertyInformation"

    ''' <summary>
    ''' Supplies the property set that the list class's CreateReader hands to
    ''' MxBusinessObjectDataReader. Here it is exactly the PropertyInformation set.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        Return PropertyInformation()
    End Function

#End Region

End Class
