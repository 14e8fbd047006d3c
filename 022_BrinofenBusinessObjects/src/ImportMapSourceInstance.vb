' Represents one import source mapping: a source system name and an import entity name paired with
' three Int64 IDs. It can be loaded from explicit values, a reader row, a dictionary or another
' instance. Every setter clears the cached Items dictionary so the dictionary is rebuilt on the
' next read. PropertyInformation collects the five properties by reflection, two read-only strings
' combine fields for a drop-down list, and a shared Empty instance supplies MinValue IDs and empty
' strings.
#Region " Option Statements "

Option Strict On
Option Explicit On
Option Infer Off

#End Region

#Region " Imports "

Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports Brinofen.Common
Imports RENVATEC.Utilities.MxDataUtility
Imports System.Reflection
Imports System.Collections.ObjectModel
Imports RENVATEC.Utilities

#End Region

<Serializable()> _
Public Class ImportMapSourceInstance

  Inherits MxBusinessObject

#Region " Properties "

  ''' <summary>
  ''' Joins the two names with " | ", so "Payroll" and "Stores" display as "Payroll | Stores". A
  ''' Nothing part formats as empty text.
  ''' </summary>
  Public ReadOnly Property DropDownListText() As String
    Get
      Return String.Format("{0} | {1}", SourceSystemName, ImportEntity)
    End Get
  End Property

  ''' <summary>
  ''' Packs both IDs into one string: IDs 3 and 7 give "3 | 7". Code reading the selected value back
  ''' has to split on " | " and parse each half as Int64.
  ''' </summary>
  Public ReadOnly Property DropDownListValue() As String
    Get
      Return String.Format("{0} | {1}", ImportMapSourceID, ImportEntityID)
    End Get
  End Property

  ''' <summary>
  ''' The setters are Overridable, and each one clears _items so that Items reflects the change on
  ''' its next read.
  ''' </summary>
  Public Overridable Property ImportMapSourceID() As Int64
    Get
      Return _importMapSourceID
    End Get
    Set(ByVal value As Int64)

      _importMapSourceID = value

      _items = Nothing
    End Set
  End Property
  <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
  Private _importMapSourceID As Int64

  Public Overridable Property ImportEntityID() As Int64
    Get
      Return _importEntityID
    End Get
    Set(ByVal value As Int64)

      _importEntityID = value

      _items = Nothing
    End Set
  End Property
  <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
  Private _importEntityID As Int64

  Public Overridable Property EntityID() As Int64
    Get
      Return _entityID
    End Get
    Set(ByVal value As Int64)

      _entityID = value

      _items = Nothing
    End Set
  End Property
  <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
  Private _entityID As Int64

  Public Overridable Property SourceSystemName() As String
    Get
      Return _sourceSystemName
    End Get
    Set(ByVal value As String)

      _sourceSystemName = value

      _items = Nothing
    End Set
  End Property
  <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
  Private _sourceSystemName As String

  Public Overridable Property ImportEntity() As String
    Get
      Return _importEntity
    End Get
    Set(ByVal value As String)

      _importEntity = value

      _items = Nothing
    End Set
  End Property
  <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
  Private _importEntity As String

#End Region

#Region " Constructors "

  Public Sub New()
  End Sub

  Public Sub New(ByVal importMapSourceID As Int64, ByVal importEntityID As Int64, ByVal entityID As Int64, ByVal sourceSystemName As String, ByVal importEntity As String)

    _importMapSourceID = importMapSourceID
    _importEntityID = importEntityID
    _entityID = entityID
    _sourceSystemName = sourceSystemName
    _importEntity = importEntity
  End Sub

  ''' <summary>
  ''' Reads only the current row. Pass False for closeAfterRead when building several objects from
  ''' one reader, as the list classes here do with their item constructors.
  ''' </summary>
  Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)

    _importMapSourceID = TryGetValueFromReader(Of Int64)(reader, "ImportMapSourceID", Int64.MinValue)
    _importEntityID = TryGetValueFromReader(Of Int64)(reader, "ImportEntityID", Int64.MinValue)
    _entityID = TryGetValueFromReader(Of Int64)(reader, "EntityID", Int64.MinValue)
    _sourceSystemName = TryGetValueFromReader(Of String)(reader, "SourceSystemName", Nothing)
    _importEntity = TryGetValueFromReader(Of String)(reader, "ImportEntity", Nothing)

    If closeAfterRead = True Then reader.Close()
  End Sub

  ''' <summary>
  ''' Strings fall back to String.Empty here, while the reader constructor falls back to Nothing.
  ''' </summary>
  Public Sub New(ByVal dictionary As IDictionary)

    _importMapSourceID = TryGetValueFromDictionary(Of Int64)(dictionary, "ImportMapSourceID", Int64.MinValue)
    _importEntityID = TryGetValueFromDictionary(Of Int64)(dictionary, "ImportEntityID", Int64.MinValue)
    _entityID = TryGetValueFromDictionary(Of Int64)(dictionary, "EntityID", Int64.MinValue)
    _sourceSystemName = TryGetValueFromDictionary(Of String)(dictionary, "SourceSystemName", String.Empty)
    _importEntity = TryGetValueFromDictionary(Of String)(dictionary, "ImportEntity", String.Empty)
  End Sub

  ''' <summary>
  ''' Copies through the properties rather than the fields, so a derived class that overrides a
  ''' setter sees each copied value. A Nothing source throws NullReferenceException on the first
  ''' read.
  ''' </summary>
  Public Sub New(ByVal source As ImportMapSourceInstance)

    ' This constructor is used to clone the object, allowing for disconnected editing.
    ImportMapSourceID = source.ImportMapSourceID
    ImportEntityID = source.ImportEntityID
    EntityID = source.EntityID
    SourceSystemName = source.SourceSystemName
    ImportEntity = source.ImportEntity

  End Sub

#End Region

#Region " Items Collection "

  ''' <summary>
  ''' Built lazily and cached. The keys match the names the reader and dictionary constructors look
  ''' up.
  ''' </summary>
  <XmlIgnore()> _
  Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
    Get
      If _items Is Nothing Then
        _items = New System.Collections.Generic.Dictionary(Of String, Object)

        _items.Add("ImportMapSourceID", _importMapSourceID)
        _items.Add("ImportEntityID", _importEntityID)
        _items.Add("EntityID", _entityID)
        _items.Add("SourceSystemName", _sourceSystemName)
        _items.Add("ImportEntity", _importEntity)

      End If

      Return _items
    End Get
  End Property
  Private _items As System.Collections.Generic.Dictionary(Of String, Object)

#End Region

#Region " Property Information "

  ''' <summary>
  ''' Builds a new collection on each call. Properties are found by name string, and GetProperty
  ''' returns Nothing for an unknown name. Renaming a property without updating its string would
  ''' therefore add Nothing instead of raising an error.
  ''' </summary>
  Public Shared Shadows Function PropertyInformation() As PropertyInfoCollection

    Dim myPropertyInfoCollection As New PropertyInfoCollection()
    Dim myType As Type = GetType(ImportMapSourceInstance)

    myPropertyInfoCollection.Add(myType.GetProperty("ImportMapSourceID"))
    myPropertyInfoCollection.Add(myType.GetProperty("ImportEntityID"))
    myPropertyInfoCollection.Add(myType.GetProperty("EntityID"))
    myPropertyInfoCollection.Add(myType.GetProperty("SourceSystemName"))
    myPropertyInfoCollection.Add(myType.GetProperty("ImportEntity"))

    Return myPropertyInfoCollection

  End Function

  ''' <summary>
  ''' Returns the same five properties. Each list class's CreateReader passes its item type's
  ''' function of this name to MxBusinessObjectDataReader.
  ''' </summary>
  Public Shared Shadows Function ReaderPropertyInformation() As PropertyInfoCollection

    Return PropertyInformation()

  End Function
#End Region

#Region "Shared Empty Property"

  ''' <summary>
  ''' Created once and then shared by every caller, so a change made through its setters is seen by
  ''' all users of Empty.
  ''' </summary>
  Public Shared ReadOnly Property [Empty]() As ImportMapSourceInstance
    Get
      If _empty Is Nothing Then

        _empty = New ImportMapSourceInstance()

        With _empty
          .ImportMapSourceID = Int64.MinValue
          .ImportEntityID = Int64.MinValue
          .EntityID = Int64.MinValue
          .SourceSystemName = String.Empty
          .ImportEntity = String.Empty

        End With

      End If

      Return _empty
    End Get
  End Property
  <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
  Private Shared _empty As ImportMapSourceInstance

#End Region

End Class
