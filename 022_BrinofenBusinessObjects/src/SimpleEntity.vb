' Holds one entity record with its ID, entity text, type ID and owner entity ID, and builds it
' from explicit values, a DataRow, a data reader row or a dictionary. Setters clear the cached
' Items dictionary so it is rebuilt from the current fields on next access. Key returns EntityID,
' and SimpleEntityCollection indexes its items by that Key, so the ID doubles as the collection
' key. PropertyInformation supplies the property set the collection's CreateReader uses to expose
' entities as a data reader. Missing IDs become Int64.MinValue.
Imports System.Collections.Generic
Imports RENVATEC.Utilities
Imports System.Xml.Serialization
Imports System.Data
Imports System.Data.SqlClient
Imports Brinofen.Configuration
Imports Brinofen.BusinessObjects.Interface
Imports System.Diagnostics

''' -----------------------------------------------------------------------------
'''<summary>
''' Contains properties to identify and contain a Entity Item
''' </summary>
''' -----------------------------------------------------------------------------
<Serializable()> _
Partial Public Class SimpleEntity
Inherits MxBusinessObject

#Region " Member Variables & Public Properties "

''' <summary>
''' Hidden from the debugger, so inspection shows the properties rather than both fields and
''' properties.
''' </summary>
<DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
Private _entityID As Int64
<DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
Private _entity As String
<DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
Private _entityTypeID As Int64
<DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
Private _ownerEntityID As Int64

Public Overridable Property EntityID() As Int64
    Get
        Return _entityID
    End Get
    Set(ByVal value As Int64)
        _entityID = value
        ' Each setter clears Items, so the dictionary is rebuilt with the new value on next
        ' access.
        _items = Nothing
    End Set
End Property

Public Overridable Property Entity() As String
    Get
        Return _entity
    End Get
    Set(ByVal value As String)
        _entity = value
        _items = Nothing
    End Set
End Property

Public Overridable Property EntityTypeID() As Int64
    Get
        Return _entityTypeID
    End Get
    Set(ByVal value As Int64)
        _entityTypeID = value
        _items = Nothing
    End Set
End Property

Public Overridable Property OwnerEntityID() As Int64
    Get
        Return _ownerEntityID
    End Get
    Set(ByVal value As Int64)
        _ownerEntityID = value
        _items = Nothing
    End Set
End Property
#End Region

#Region " Constructors "
Public Sub New()
    MyBase.New()
End Sub

Public Sub New(ByVal entityID As Int64, ByVal entity As String, ByVal entityTypeID As Int64, ByVal ownerEntityID As Int64)
    MyBase.New()
    With Me
        ._entityID = entityID
        ._entity = entity
        ._entityTypeID = entityTypeID
        ._ownerEntityID = ownerEntityID
    End With
End Sub

''' <summary>
''' Used by SimpleEntityCollection's DataTable constructor. Absent values fall back exactly as in
''' the reader constructor, with Entity left as Nothing.
''' </summary>
Public Sub New(ByVal row As DataRow)
    MyBase.New()
    With Me
        ._entityID = MxDataUtility.TryGetValueFromRow(of Int64)(row, "EntityID", Int64.MinValue)
        ._entity = MxDataUtility.TryGetValueFromRow(of String)(row, "Entity", Nothing)
        ._entityTypeID = MxDataUtility.TryGetValueFromRow(of Int64)(row, "EntityTypeID", Int64.MinValue)
        ._ownerEntityID = MxDataUtility.TryGetValueFromRow(of Int64)(row, "OwnerEntityID", Int64.MinValue)
    End With
End Sub

''' <summary>
''' Reads the current row without advancing the reader. The reader is closed afterwards unless
''' closeAfterRead is False, which SimpleEntityCollection passes while it loops.
''' </summary>
Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
    MyBase.New()
    With Me
        ._entityID = MxDataUtility.TryGetValueFromReader(of Int64)(reader, "EntityID", Int64.MinValue)
        ._entity = MxDataUtility.TryGetValueFromReader(of String)(reader, "Entity", Nothing)
        ._entityTypeID = MxDataUtility.TryGetValueFromReader(of Int64)(reader, "EntityTypeID", Int64.MinValue)
        ._ownerEntityID = MxDataUtility.TryGetValueFromReader(of Int64)(reader, "OwnerEntityID", Int64.MinValue)
    End With
    If closeAfterRead Then
        reader.Close()
    End If
End Sub

Public Sub New(ByVal dictionary As IDictionary)
    MyBase.New()
    With Me
        ._entityID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "EntityID", Int64.MinValue)
        ' Here an absent Entity becomes String.Empty, whereas the row and reader constructors
        ' leave it as Nothing.
        ._entity = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Entity", String.Empty)
        ._entityTypeID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "EntityTypeID", Int64.MinValue)
        ._ownerEntityID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "OwnerEntityID", Int64.MinValue)
    End With
End Sub
#End Region

#Region " Shared Methods "
<XmlIgnore()> _
Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
    Get
        ' Built once and reused until a setter clears it.
        If _items Is Nothing Then
            _items = New Dictionary(Of String, Object)
            _items.Add("EntityID", _entityID)
            _items.Add("Entity", _entity)
            _items.Add("EntityTypeID", _entityTypeID)
            _items.Add("OwnerEntityID", _ownerEntityID)
        End If
        Return _items
    End Get
End Property


#End Region

#Region " Shared Members "
<DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
Private Shared _empty As SimpleEntity
Public Shared ReadOnly Property Empty() As SimpleEntity
    Get
        ' Created once on first use and shared by all callers, so assigning its properties alters
        ' the instance every later caller gets.
        If (_empty Is Nothing) Then
            _empty = New SimpleEntity()
            With _empty
                .EntityID = Int64.MinValue
                .Entity = String.Empty
                .EntityTypeID = Int64.MinValue
                .OwnerEntityID = Int64.MinValue
            End With
        End If
        Return _empty
    End Get
End Property

''' <summary>
''' Builds a fresh collection on each call. GetProperty matches exact property names, so a renamed
''' property needs its string updated here, or Nothing is added.
''' </summary>
Public Shared Function PropertyInformation() As PropertyInfoCollection
    Dim pic As New PropertyInfoCollection
    With GetType(SimpleEntity)
        pic.Add(.GetProperty("EntityID"))
        pic.Add(.GetProperty("Entity"))
        pic.Add(.GetProperty("EntityTypeID"))
        pic.Add(.GetProperty("OwnerEntityID"))
    End With
    Return pic
End Function

Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
    ' Returns the same property set as PropertyInformation. SimpleEntityCollection.CreateReader
    ' passes it to the business-object reader.
    ReaderPropertyInformation = PropertyInformation()
End Function
#End Region

#Region " Private Members "
Private _items As Dictionary(Of String, Object)
#End Region

#Region " Key "

''' <summary>
''' Reads through the Overridable EntityID, so a subclass override changes the key as well.
''' SimpleEntityCollection reads the key when an item is added, and changing EntityID afterwards
''' does not move the item to its new key in that collection. Entities built without an EntityID all
''' share Int64.MinValue as their key.
''' </summary>
Public ReadOnly Property Key() As Int64
    Get
        Return EntityID
    End Get
End Property

#End Region

End Class
