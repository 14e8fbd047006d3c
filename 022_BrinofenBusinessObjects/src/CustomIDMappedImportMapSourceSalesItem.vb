' Holds the IDs ImportMapSourceID, ImportEntityID and SalesItemID as Int64, and SourceSalesItemID
' as a String, in an MxBusinessObject. It is built from explicit values, the current IDataReader
' row, an IDictionary, or another instance. The lazily built Items dictionary is cleared by every
' setter, and PropertyInformation reflects the same four properties for the list class's data
' reader. An unset SourceSalesItemID is Nothing when read from a reader but String.Empty from a
' dictionary or in Empty, so code testing for an unset value may meet either.
Imports RENVATEC.Utilities
Imports System.Xml.Serialization

<Serializable()> _
Public Class CustomIDMappedImportMapSourceSalesItem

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

#Region "P:SourceSalesItemID"
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _sourceSalesItemID As String

    Public Overridable Property SourceSalesItemID() As String
        Get
            Return _sourceSalesItemID
        End Get
        Set(ByVal value As String)
            _sourceSalesItemID = value
            ' Every setter clears _items so the next Items read rebuilds from current values. Here
            ' the stored value may be Nothing, which the Dictionary accepts as a value.
            _items = Nothing
        End Set
    End Property
#End Region

#Region "P:SalesItemID"
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _salesItemID As Int64

    Public Overridable Property SalesItemID() As Int64
        Get
            Return _salesItemID
        End Get
        Set(ByVal value As Int64)
            _salesItemID = value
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
    ''' Sets the fields without the setters; _items is Nothing on a new object anyway.
    ''' </summary>
    Public Sub New(ByVal importMapSourceID As Int64,
ByVal importEntityID As Int64,
ByVal sourceSalesItemID As String,
ByVal salesItemID As Int64)
        MyBase.New()
        _importMapSourceID = importMapSourceID
        _importEntityID = importEntityID
        _sourceSalesItemID = sourceSalesItemID
        _salesItemID = salesItemID
    End Sub

#Region "CONSTRUCTORS - READER"

    ''' <summary>
    ''' Reads the row the reader currently sits on, so the caller must have called Read. With the
    ''' default closeAfterRead of True the reader is closed after this one row.
    ''' </summary>
    Public Sub New(ByVal reader As System.Data.IDataReader, Optional ByVal closeAfterRead As Boolean = True)

        _importMapSourceID = MxDataUtility.TryGetValueFromReader(reader, "ImportMapSourceID", Int64.MinValue)

        _importEntityID = MxDataUtility.TryGetValueFromReader(reader, "ImportEntityID", Int64.MinValue)

        ' The fallback here is Nothing, unlike String.Empty in the dictionary constructor and in
        ' Empty.
        _sourceSalesItemID = MxDataUtility.TryGetValueFromReader(reader, "SourceSalesItemID", CType(Nothing, String))

        _salesItemID = MxDataUtility.TryGetValueFromReader(reader, "SalesItemID", Int64.MinValue)

        ' The same parameter as closeAfterRead, since Visual Basic names are case-insensitive.
        If CloseAfterRead Then
            reader.Close()
        End If
    End Sub

#End Region


#Region "CONSTRUCTORS - DICTIONARY"

    ''' <summary>
    ''' Looks up the key names that Items produces, with Int64.MinValue as the fallback for the
    ''' numeric IDs and String.Empty for SourceSalesItemID.
    ''' </summary>
    Public Sub New(ByVal dictionary As System.Collections.IDictionary)

        _importMapSourceID = MxDataUtility.TryGetValueFromDictionary(dictionary, "ImportMapSourceID", Int64.MinValue)

        _importEntityID = MxDataUtility.TryGetValueFromDictionary(dictionary, "ImportEntityID", Int64.MinValue)

        _sourceSalesItemID = MxDataUtility.TryGetValueFromDictionary(dictionary, "SourceSalesItemID", String.Empty)

        _salesItemID = MxDataUtility.TryGetValueFromDictionary(dictionary, "SalesItemID", Int64.MinValue)

    End Sub

#End Region

#Region "CONSTRUCTORS - OBJECT"

    ''' <summary>
    ''' The lowercase names bind to this object's properties, so each assignment goes through a
    ''' setter. The string reference is shared, which is harmless because strings are immutable. A
    ''' Nothing source raises NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal source As CustomIDMappedImportMapSourceSalesItem)
        importMapSourceID = source.ImportMapSourceID
        importEntityID = source.ImportEntityID
        sourceSalesItemID = source.SourceSalesItemID
        salesItemID = source.SalesItemID
    End Sub
#End Region

#End Region

#Region "PUBLIC METHODS"

#Region "P:Items"

    ''' <summary>
    ''' Cache behind Items; Nothing means it has to be rebuilt.
    ''' </summary>
    Dim _items As Dictionary(Of String, Object)

    ''' <summary>
    ''' Excluded from XML serialization because it duplicates the four properties.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)

        Get
            ' Rebuilt only after a setter clears it. The returned dictionary is the cache itself,
            ' so edits to it do not change the fields.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("ImportMapSourceID", _importMapSourceID)
                _items.Add("ImportEntityID", _importEntityID)
                _items.Add("SourceSalesItemID", _sourceSalesItemID)
                _items.Add("SalesItemID", _salesItemID)
            End If
            Return _items
        End Get
    End Property
#End Region

#End Region

#Region "OTHER PROPERTIES"

#Region "Empty"
    ''' <summary>
    ''' One shared instance, created on first use, with the numeric IDs at Int64.MinValue and
    ''' SourceSalesItemID at String.Empty. Because all callers share it, any property change on it
    ''' is seen everywhere.
    ''' </summary>
    Public Overloads Shared ReadOnly Property Empty() As CustomIDMappedImportMapSourceSalesItem
        <System.Diagnostics.DebuggerStepThrough()> Get
            If _empty Is Nothing Then
                _empty = New CustomIDMappedImportMapSourceSalesItem()
                ' A new instance starts with 0 and Nothing, so the unset markers are assigned
                ' explicitly.
                With _empty
                    .ImportMapSourceID = Int64.MinValue
                    .ImportEntityID = Int64.MinValue
                    .SourceSalesItemID = String.Empty
                    .SalesItemID = Int64.MinValue
                End With
            End If
            Return _empty
        End Get
    End Property

    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private Shared _empty As CustomIDMappedImportMapSourceSalesItem
#End Region


#End Region

#Region "PropertyInformation"

    ''' <summary>
    ''' Reflects the four properties by name in Items key order. GetProperty returns Nothing if a
    ''' name stops matching, so renames must be mirrored here.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim thisType As Type = GetType(CustomIDMappedImportMapSourceSalesItem)
        Dim result As New PropertyInfoCollection
        result.Add(thisType.GetProperty("ImportMapSourceID"))
        result.Add(thisType.GetProperty("ImportEntityID"))
        result.Add(thisType.GetProperty("SourceSalesItemID"))
        result.Add(thisType.GetProperty("SalesItemID"))
        Return result
    End Function

#End Region
#Region "ReaderPropertyInformation"

    ''' <summary>
    ''' The set handed to MxBusinessObjectDataReader by the list class's CreateReader; identical to
    ''' PropertyInformation.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        Return PropertyInformation()
    End Function

#End Region

End Class
