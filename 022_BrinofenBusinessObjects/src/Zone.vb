' Holds one zone record (an integer ID, a name, a type name and an integer type ID), filled from
' arguments, the current row of a data reader, or a dictionary. Every setter clears the cached
' Items dictionary, which is rebuilt from the fields on its next read. The shared Empty instance
' uses Integer.MinValue and String.Empty as no-value markers. ZoneList builds one of these per
' reader row.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports RENVATEC.Utilities

<Serializable()> _
Public Class Zone
   Inherits MxBusinessObject

   Public Property [ZoneId] As Integer
      Get
         Return _zoneId
      End Get
      Set(value As Integer)
         _zoneId = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _zoneId As Integer


   ''' <summary>
   ''' Same name as the class; its reader column, dictionary key and Items key are all the string
   ''' "Zone".
   ''' </summary>
   Public Property [Zone] As String
      Get
         Return _zone
      End Get
      Set(value As String)
         _zone = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _zone As String


   ''' <summary>
   ''' ZoneType and ZoneTypeId are stored side by side, and nothing here keeps the name and the ID
   ''' consistent with each other.
   ''' </summary>
   Public Property [ZoneType] As String
      Get
         Return _zoneType
      End Get
      Set(value As String)
         _zoneType = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _zoneType As String


   Public Property [ZoneTypeId] As Integer
      Get
         Return _zoneTypeId
      End Get
      Set(value As Integer)
         _zoneTypeId = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _zoneTypeId As Integer


   Public Sub New()
   End Sub

   ''' <summary>
   ''' Assigns fields directly; no cache clearing is needed because _items is still Nothing on a new
   ''' object.
   ''' </summary>
   Public Sub New(ByVal zoneId As Integer, ByVal zone As String, ByVal zoneType As String, ByVal zoneTypeId As Integer)
      _zoneId = zoneId
      _zone = zone
      _zoneType = zoneType
      _zoneTypeId = zoneTypeId
   End Sub

   ''' <summary>
   ''' Reads only the current row and never calls Read. The string fields fall back to Nothing here
   ''' but to String.Empty in the dictionary constructor and in Empty, so a no-value check should
   ''' accept both. ZoneList passes False so the reader stays open across rows.
   ''' </summary>
   Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
      _zoneId = MxDataUtility.TryGetValueFromReader(reader, "ZoneId", Integer.MinValue)
      _zone = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Zone", Nothing)
      _zoneType = MxDataUtility.TryGetValueFromReader(Of String)(reader, "ZoneType", Nothing)
      _zoneTypeId = MxDataUtility.TryGetValueFromReader(reader, "ZoneTypeId", Integer.MinValue)
      If closeAfterRead Then reader.Close()
   End Sub

   Public Sub New(ByVal dictionary As IDictionary)
      _zoneId = MxDataUtility.TryGetValueFromDictionary(dictionary, "ZoneId", Integer.MinValue)
      _zone = MxDataUtility.TryGetValueFromDictionary(dictionary, "Zone", String.Empty)
      _zoneType = MxDataUtility.TryGetValueFromDictionary(dictionary, "ZoneType", String.Empty)
      _zoneTypeId = MxDataUtility.TryGetValueFromDictionary(dictionary, "ZoneTypeId", Integer.MinValue)
   End Sub

   ''' <summary>
   ''' Snapshot dictionary built lazily and reused until a setter sets _items to Nothing; edits to
   ''' it don't reach the fields.
   ''' </summary>
   <XmlIgnore()> _
   Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
      Get
         If _items Is Nothing Then
            _items = New Dictionary(Of String, Object)
            _items.Add("ZoneId", _zoneId)
            _items.Add("Zone", _zone)
            _items.Add("ZoneType", _zoneType)
            _items.Add("ZoneTypeId", _zoneTypeId)
         End If
         Return _items
      End Get
   End Property
   Private _items As Dictionary(Of String, Object)

   ''' <summary>
   ''' Created on first access and shared by every caller; a property changed on it changes for all
   ''' of them.
   ''' </summary>
   Public Shared ReadOnly Property Empty() As Zone
      Get
         If _empty Is Nothing Then
            _empty = New Zone()
            With _empty
               .[ZoneId] = Integer.MinValue
               .[Zone] = String.Empty
               .[ZoneType] = String.Empty
               .[ZoneTypeId] = Integer.MinValue
            End With
         End If
         Return _empty
      End Get
   End Property

   ''' <summary>
   ''' Nothing until Empty is first read.
   ''' </summary>
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private Shared _empty As Zone
End Class
