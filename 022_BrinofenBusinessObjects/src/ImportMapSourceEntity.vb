' Holds four values, three Long IDs and a source store number string, built from explicit values,
' from the current row of an IDataReader, from an IDictionary, or by copying another instance.
' Every setter clears the cached Items dictionary, so the next read of Items rebuilds it from the
' current fields. Empty hands out one shared instance whose IDs are Long.MinValue and whose store
' number is String.Empty. PropertyInformation and ReaderPropertyInformation both return the four
' properties by name.
Imports System
Imports System.Collections.Generic
Imports RENVATEC.Utilities

''' <summary>
''' Represents a ImportMapSourceEntity custom business object.
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class ImportMapSourceEntity : Inherits MxBusinessObject
#Region "Field Declarations"
    Private _importMapSourceID As Long
    Private _importEntityID As Long
    Private _sourceStoreNumber As String
    Private _entityID As Long
    ''' <summary>
    ''' Cache behind Items; Nothing means rebuild it on the next read, and each setter sets it back
    ''' to Nothing.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)
#End Region

#Region " Property definitions "

    Public Overridable Property ImportMapSourceID() As Long
        Get
            Return Me._importMapSourceID
        End Get
        Set(ByVal value As Long)
            Me._importMapSourceID = value
            ' Without this reset, a dictionary already built by Items would keep the previous ID.
            Me._items = Nothing
        End Set
    End Property

    Public Overridable Property ImportEntityID() As Long
        Get
            Return Me._importEntityID
        End Get
        Set(ByVal value As Long)
            Me._importEntityID = value
            Me._items = Nothing
        End Set
    End Property

    Public Overridable Property SourceStoreNumber() As String
        Get
            Return Me._sourceStoreNumber
        End Get
        Set(ByVal value As String)
            Me._sourceStoreNumber = value
            Me._items = Nothing
        End Set
    End Property

    Public Overridable Property EntityID() As Long
        Get
            Return Me._entityID
        End Get
        Set(ByVal value As Long)
            Me._entityID = value
            Me._items = Nothing
        End Set
    End Property

#End Region

#Region " Constructor overloads "

    Public Sub New()
        'Default constructor
    End Sub

    ''' <summary>
    ''' Stores the arguments unchanged, so a Nothing store number stays Nothing.
    ''' </summary>
    Public Sub New(ByVal importMapSourceID As Long, ByVal importEntityID As Long, ByVal sourceStoreNumber As String, ByVal entityID As Long)
        'Basic details constructor
        Me._importMapSourceID = importMapSourceID
        Me._importEntityID = importEntityID
        Me._sourceStoreNumber = sourceStoreNumber
        Me._entityID = entityID
    End Sub

    ''' <summary>
    ''' Reads only the current row, so Read must already have returned True. closeAfterRead defaults
    ''' to True, which closes the reader after this single row; pass False to keep reading further
    ''' rows.
    ''' </summary>
    Public Sub New(ByVal reader As System.Data.IDataReader, Optional ByVal closeAfterRead As Boolean = True)

        'Null values read from database are replaced by default empty values
        Me._importMapSourceID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "ImportMapSourceID", Long.MinValue)
        Me._importEntityID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "ImportEntityID", Long.MinValue)
        ' A missing store number falls back to Nothing here, but to String.Empty in the dictionary
        ' constructor and in Empty.
        Me._sourceStoreNumber = MxDataUtility.TryGetValueFromReader(Of String)(reader, "SourceStoreNumber", CType(Nothing, String))
        Me._entityID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "EntityID", Long.MinValue)

        'Close the data reader if neccessary
        If closeAfterRead Then
            ' Skipped when closeAfterRead is False, which leaves the reader open on the same row.
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same key names that Items produces, so the two line up key for key.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)

        'Missing values are replaced by default empty values
        Me._importMapSourceID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "ImportMapSourceID", Long.MinValue)
        Me._importEntityID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "ImportEntityID", Long.MinValue)
        Me._sourceStoreNumber = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "SourceStoreNumber", String.Empty)
        Me._entityID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "EntityID", Long.MinValue)
    End Sub

    ''' <summary>
    ''' Copies through the Overridable setters, so subclass overrides run during the copy, and a
    ''' Nothing source throws NullReferenceException. Only the four values are copied, not the
    ''' source's cached dictionary.
    ''' </summary>
    Public Sub New(ByVal source As ImportMapSourceEntity)
        Me.ImportMapSourceID = source.ImportMapSourceID
        Me.ImportEntityID = source.ImportEntityID
        Me.SourceStoreNumber = source.SourceStoreNumber
        Me.EntityID = source.EntityID
    End Sub

#End Region

#Region " Method overrides "

    ''' <summary>
    ''' Kept out of XML serialization. It is built once as a snapshot of the fields and reused until
    ''' a setter clears it.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            'Lazy load dictionary on first access.
            If Me._items Is Nothing Then
                Me._items = New Dictionary(Of String, Object)
                Me._items.Add("ImportMapSourceID", Me._importMapSourceID)
                Me._items.Add("ImportEntityID", Me._importEntityID)
                Me._items.Add("SourceStoreNumber", Me._sourceStoreNumber)
                Me._items.Add("EntityID", Me._entityID)
            End If
            Return Me._items
        End Get
    End Property

#End Region

#Region " Shared property definitions "

    ''' <summary>
    ''' Backing store for Empty, declared beside it; it is Nothing until Empty is first read.
    ''' </summary>
    Private Shared _empty As ImportMapSourceEntity

    ''' <summary>
    ''' Returns the same instance on every call after the first, so changing one of its properties
    ''' changes what every later caller of Empty sees.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As ImportMapSourceEntity
        Get
            If _empty Is Nothing Then
                _empty = New ImportMapSourceEntity
                With _empty
                    .ImportMapSourceID = Long.MinValue
                    .ImportEntityID = Long.MinValue
                    .SourceStoreNumber = String.Empty
                    .EntityID = Long.MinValue
                End With

            End If

            Return _empty

        End Get

    End Property
#End Region

#Region " Property information property definitions "

    ''' <summary>
    ''' Builds a new collection on each call, in the same order as the Items keys. An unmatched name
    ''' makes GetProperty return Nothing, so these strings must track the property names.
    ''' </summary>
    Public Shared Function PropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection

        Dim result As New RENVATEC.Utilities.PropertyInfoCollection()

        With GetType(ImportMapSourceEntity)
            result.Add(.GetProperty("ImportMapSourceID"))
            result.Add(.GetProperty("ImportEntityID"))
            result.Add(.GetProperty("SourceStoreNumber"))
            result.Add(.GetProperty("EntityID"))
        End With

        Return result

    End Function

    Public Shared Function ReaderPropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection

        ' Returns exactly what PropertyInformation returns, so the two sets never differ.
        Return ImportMapSourceEntity.PropertyInformation

    End Function

#End Region

End Class
