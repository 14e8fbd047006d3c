' Holds four Int64 IDs (ImportMapSourceID, ImportEntityID, SourceItemSubGroupID, ItemSubGroupID)
' as an MxBusinessObject. Values arrive from explicit arguments, from the current IDataReader row,
' from an IDictionary, or from another instance. Reader and dictionary lookups fall back to
' Int64.MinValue, matching the Empty instance. The Items dictionary is built lazily from the
' fields and discarded by every setter, and PropertyInformation reflects the same four properties
' for the data reader built by the list class.
Imports RENVATEC.Utilities
Imports System.Xml.Serialization

<Serializable()> _
Public Class CustomIDMappedImportMapSourceItemSubGroup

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
            ' Like every setter here, this drops the _items cache so Items cannot return the value
            ' that was just replaced.
            _items = Nothing
        End Set
    End Property
#End Region

#Region "P:SourceItemSubGroupID"
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _sourceItemSubGroupID As Int64

    Public Overridable Property SourceItemSubGroupID() As Int64
        Get
            Return _sourceItemSubGroupID
        End Get
        Set(ByVal value As Int64)
            _sourceItemSubGroupID = value
            _items = Nothing
        End Set
    End Property
#End Region

#Region "P:ItemSubGroupID"
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _itemSubGroupID As Int64

    Public Overridable Property ItemSubGroupID() As Int64
        Get
            Return _itemSubGroupID
        End Get
        Set(ByVal value As Int64)
            _itemSubGroupID = value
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
    ''' Assigns the fields directly without touching _items, which is still Nothing on a fresh
    ''' object.
    ''' </summary>
    Public Sub New(ByVal importMapSourceID As Int64,
ByVal importEntityID As Int64,
ByVal sourceItemSubGroupID As Int64,
ByVal itemSubGroupID As Int64)
        MyBase.New()
        _importMapSourceID = importMapSourceID
        _importEntityID = importEntityID
        _sourceItemSubGroupID = sourceItemSubGroupID
        _itemSubGroupID = itemSubGroupID
    End Sub

#Region "CONSTRUCTORS - READER"

    ''' <summary>
    ''' Uses the reader's current row only, so Read must already have returned True. The default
    ''' closeAfterRead of True closes the reader after this row; the list constructor passes False
    ''' to keep reading.
    ''' </summary>
    Public Sub New(ByVal reader As System.Data.IDataReader, Optional ByVal closeAfterRead As Boolean = True)

        ' Int64.MinValue is passed as the fallback for each column, the same value Empty holds for
        ' every ID.
        _importMapSourceID = MxDataUtility.TryGetValueFromReader(reader, "ImportMapSourceID", Int64.MinValue)

        _importEntityID = MxDataUtility.TryGetValueFromReader(reader, "ImportEntityID", Int64.MinValue)

        _sourceItemSubGroupID = MxDataUtility.TryGetValueFromReader(reader, "SourceItemSubGroupID", Int64.MinValue)

        _itemSubGroupID = MxDataUtility.TryGetValueFromReader(reader, "ItemSubGroupID", Int64.MinValue)

        ' Refers to the closeAfterRead parameter; case does not matter in Visual Basic names.
        If CloseAfterRead Then
            reader.Close()
        End If
    End Sub

#End Region


#Region "CONSTRUCTORS - DICTIONARY"

    ''' <summary>
    ''' Expects the key names that Items produces, so another instance's Items dictionary can be
    ''' passed straight in.
    ''' </summary>
    Public Sub New(ByVal dictionary As System.Collections.IDictionary)

        _importMapSourceID = MxDataUtility.TryGetValueFromDictionary(dictionary, "ImportMapSourceID", Int64.MinValue)

        _importEntityID = MxDataUtility.TryGetValueFromDictionary(dictionary, "ImportEntityID", Int64.MinValue)

        _sourceItemSubGroupID = MxDataUtility.TryGetValueFromDictionary(dictionary, "SourceItemSubGroupID", Int64.MinValue)

        _itemSubGroupID = MxDataUtility.TryGetValueFromDictionary(dictionary, "ItemSubGroupID", Int64.MinValue)

    End Sub

#End Region

#Region "CONSTRUCTORS - OBJECT"

    ''' <summary>
    ''' Visual Basic ignores case, so these names are this object's properties and each assignment
    ''' runs a setter. The copy is a distinct object with equal IDs, and passing Nothing raises
    ''' NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal source As CustomIDMappedImportMapSourceItemSubGroup)
        importMapSourceID = source.ImportMapSourceID
        importEntityID = source.ImportEntityID
        sourceItemSubGroupID = source.SourceItemSubGroupID
        itemSubGroupID = source.ItemSubGroupID
    End Sub
#End Region

#End Region

#Region "PUBLIC METHODS"

#Region "P:Items"

    ''' <summary>
    ''' Lazily filled cache for Items, reset to Nothing by every setter.
    ''' </summary>
    Dim _items As Dictionary(Of String, Object)

    ''' <summary>
    ''' Excluded from XML serialization because it only mirrors the four ID properties.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)

        Get
            ' Rebuilt only after a setter has cleared it. The dictionary handed out is the cache
            ' itself, so writing to it changes neither the fields nor, until the next setter call,
            ' later Items reads.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("ImportMapSourceID", _importMapSourceID)
                _items.Add("ImportEntityID", _importEntityID)
                _items.Add("SourceItemSubGroupID", _sourceItemSubGroupID)
                _items.Add("ItemSubGroupID", _itemSubGroupID)
            End If
            Return _items
        End Get
    End Property
#End Region

#End Region

#Region "OTHER PROPERTIES"

#Region "Empty"
    ''' <summary>
    ''' Lazily creates a single shared instance with all IDs set to Int64.MinValue. All callers
    ''' share it, so changing one of its properties alters Empty everywhere.
    ''' </summary>
    Public Overloads Shared ReadOnly Property Empty() As CustomIDMappedImportMapSourceItemSubGroup
        <System.Diagnostics.DebuggerStepThrough()> Get
            If _empty Is Nothing Then
                _empty = New CustomIDMappedImportMapSourceItemSubGroup()
                ' Needed because a new instance starts with every ID at 0, not Int64.MinValue.
                With _empty
                    .ImportMapSourceID = Int64.MinValue
                    .ImportEntityID = Int64.MinValue
                    .SourceItemSubGroupID = Int64.MinValue
                    .ItemSubGroupID = Int64.MinValue
                End With
            End If
            Return _empty
        End Get
    End Property

    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private Shared _empty As CustomIDMappedImportMapSourceItemSubGroup
#End Region


#End Region

#Region "PropertyInformation"

    ''' <summary>
    ''' Reflects the four properties by name in the same order as the Items keys. A renamed property
    ''' makes GetProperty return Nothing for its old string, so these names must be kept in step.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim thisType As Type = GetType(CustomIDMappedImportMapSourceItemSubGroup)
        Dim result As New PropertyInfoCollection
        result.Add(thisType.GetProperty("ImportMapSourceID"))
        result.Add(thisType.GetProperty("ImportEntityID"))
        result.Add(thisType.GetProperty("SourceItemSubGroupID"))
        result.Add(thisType.GetProperty("ItemSubGroupID"))
        Return result
    End Function

#End Region
#Region "ReaderPropertyInformation"

    ''' <summary>
    ''' The list class's CreateReader passes this set to MxBusinessObjectDataReader; it is the full
    ''' PropertyInformation set.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        Return PropertyInformation()
    End Function

#End Region

End Class
