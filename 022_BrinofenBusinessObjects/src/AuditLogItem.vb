' Holds one audit-log record as twelve typed fields. It can be built from explicit values, from
' the current row of an IDataReader, or from an IDictionary, and AuditLogItemList fills itself by
' reading rows one at a time into new instances. Each property setter clears the cached
' name-to-value dictionary behind Items, so the next read of Items rebuilds it from the current
' fields. Empty hands out one shared instance whose fields hold Long.MinValue, Double.MinValue,
' MxConstants.DATETIME_NULL and String.Empty. PropertyInformation names the same twelve
' properties, and the list's CreateReader passes that set to MxBusinessObjectDataReader to expose
' the items as rows.
Imports System
Imports System.Collections.Generic
Imports RENVATEC.Utilities

'''<summary>
'''Represents a AuditLogItem custom business object.
'''</summary>
'''<remarks></remarks>
<Serializable()> Public Class AuditLogItem : Inherits MxBusinessObject

#Region " Field declarations "
    ''' <summary>
    ''' Backing store for Empty; it stays Nothing until Empty is first read, and that one instance
    ''' is then returned by every later call.
    ''' </summary>
    Private Shared _empty As AuditLogItem
    Private _auditLogID As Long
    Private _auditDateTime As DateTime
    Private _auditType As String
    Private _title As String
    Private _auditNote As String
    Private _auditQuantity As Double
    Private _auditValue As Double
    Private _userName As String
    Private _fullName As String
    Private _entity As String
    Private _linkID As Long
    Private _auditDetails As String
    ''' <summary>
    ''' Cache behind Items; Nothing means it must be rebuilt on the next read, which is why every
    ''' setter below resets it after changing its field.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

#End Region

#Region " Property definitions "

    Public Property AuditLogID() As Long
        Get
            Return Me._auditLogID
        End Get
        Set(ByVal value As Long)
            Me._auditLogID = value
            ' Dropping the cache here keeps Items in step with the fields: without it, a
            ' dictionary built before this assignment would go on reporting the old ID. The other
            ' eleven setters follow the same rule.
            Me._items = Nothing
        End Set
    End Property

    Public Property AuditDateTime() As DateTime
        Get
            Return Me._auditDateTime
        End Get
        Set(ByVal value As DateTime)
            Me._auditDateTime = value
            Me._items = Nothing
        End Set
    End Property

    Public Property AuditType() As String
        Get
            Return Me._auditType
        End Get
        Set(ByVal value As String)
            Me._auditType = value
            Me._items = Nothing
        End Set
    End Property

    Public Property Title() As String
        Get
            Return Me._title
        End Get
        Set(ByVal value As String)
            Me._title = value
            Me._items = Nothing
        End Set
    End Property

    Public Property AuditNote() As String
        Get
            Return Me._auditNote
        End Get
        Set(ByVal value As String)
            Me._auditNote = value
            Me._items = Nothing
        End Set
    End Property

    Public Property AuditQuantity() As Double
        Get
            Return Me._auditQuantity
        End Get
        Set(ByVal value As Double)
            Me._auditQuantity = value
            Me._items = Nothing
        End Set
    End Property

    Public Property AuditValue() As Double
        Get
            Return Me._auditValue
        End Get
        Set(ByVal value As Double)
            Me._auditValue = value
            Me._items = Nothing
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return Me._userName
        End Get
        Set(ByVal value As String)
            Me._userName = value
            Me._items = Nothing
        End Set
    End Property

    Public Property FullName() As String
        Get
            Return Me._fullName
        End Get
        Set(ByVal value As String)
            Me._fullName = value
            Me._items = Nothing
        End Set
    End Property

    Public Property Entity() As String
        Get
            Return Me._entity
        End Get
        Set(ByVal value As String)
            Me._entity = value
            Me._items = Nothing
        End Set
    End Property

    Public Property LinkID() As Long
        Get
            Return Me._linkID
        End Get
        Set(ByVal value As Long)
            Me._linkID = value
            Me._items = Nothing
        End Set
    End Property

    Public Property AuditDetails() As String
        Get
            Return Me._auditDetails
        End Get
        Set(ByVal value As String)
            Me._auditDetails = value
            Me._items = Nothing
        End Set
    End Property

#End Region

#Region " Constructor overloads "

    Public Sub New()
        'Default constructor
    End Sub

    ''' <summary>
    ''' Writes the fields directly rather than through the setters; on a new object _items is
    ''' already Nothing, so there is no cache to clear. Arguments are stored as given, so a Nothing
    ''' string stays Nothing.
    ''' </summary>
    Public Sub New(ByVal auditLogID As Long, ByVal auditDateTime As DateTime, ByVal auditType As String, ByVal title As String, ByVal auditNote As String, ByVal auditQuantity As Double, ByVal auditValue As Double, ByVal userName As String, ByVal fullName As String, ByVal entity As String, ByVal linkID As Long, ByVal auditDetails As String)
        'Basic details constructor
        Me._auditLogID = auditLogID
        Me._auditDateTime = auditDateTime
        Me._auditType = auditType
        Me._title = title
        Me._auditNote = auditNote
        Me._auditQuantity = auditQuantity
        Me._auditValue = auditValue
        Me._userName = userName
        Me._fullName = fullName
        Me._entity = entity
        Me._linkID = linkID
        Me._auditDetails = auditDetails
    End Sub

    ''' <summary>
    ''' Reads only the reader's current row, so the caller must already have called Read and got
    ''' True. With closeAfterRead left at True the reader is closed afterwards, which ends any
    ''' further row reads; AuditLogItemList passes False for that reason.
    ''' </summary>
    Public Sub New(ByVal reader As System.Data.IDataReader, Optional ByVal closeAfterRead As Boolean = True)

        'Null values read from database are replaced by default empty values
        Me._auditLogID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "AuditLogID", Long.MinValue)
        ' Each call names the column and supplies a fallback; the date fallback is
        ' MxConstants.DATETIME_NULL, the same value Empty assigns.
        Me._auditDateTime = MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "AuditDateTime", MxConstants.DATETIME_NULL)
        ' String columns fall back to Nothing here, while the dictionary constructor and Empty use
        ' String.Empty, so code testing a text field from this path has to allow for Nothing.
        Me._auditType = MxDataUtility.TryGetValueFromReader(Of String)(reader, "AuditType", CType(Nothing, String))
        Me._title = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Title", CType(Nothing, String))
        Me._auditNote = MxDataUtility.TryGetValueFromReader(Of String)(reader, "AuditNote", CType(Nothing, String))
        ' Both amounts use Double.MinValue as their fallback, the same marker Empty assigns to
        ' them.
        Me._auditQuantity = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "AuditQuantity", Double.MinValue)
        Me._auditValue = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "AuditValue", Double.MinValue)
        Me._userName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "UserName", CType(Nothing, String))
        Me._fullName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "FullName", CType(Nothing, String))
        Me._entity = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Entity", CType(Nothing, String))
        Me._linkID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "LinkID", Long.MinValue)
        Me._auditDetails = MxDataUtility.TryGetValueFromReader(Of String)(reader, "AuditDetails", CType(Nothing, String))

        'Close the data reader if neccessary
        If closeAfterRead Then
            ' When closeAfterRead is False the reader is left open and on the same row, ready for
            ' the caller's next Read.
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Looks values up by the same key names that Items produces, so the two line up key for key.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)

        'Missing values are replaced by default empty values
        Me._auditLogID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "AuditLogID", Long.MinValue)
        Me._auditDateTime = MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "AuditDateTime", MxConstants.DATETIME_NULL)
        ' A missing string becomes String.Empty here, unlike the Nothing fallback in the reader
        ' constructor.
        Me._auditType = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "AuditType", String.Empty)
        Me._title = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Title", String.Empty)
        Me._auditNote = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "AuditNote", String.Empty)
        Me._auditQuantity = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "AuditQuantity", Double.MinValue)
        Me._auditValue = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "AuditValue", Double.MinValue)
        Me._userName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "UserName", String.Empty)
        Me._fullName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "FullName", String.Empty)
        Me._entity = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Entity", String.Empty)
        Me._linkID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "LinkID", Long.MinValue)
        Me._auditDetails = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "AuditDetails", String.Empty)
    End Sub

#End Region

#Region " Method overrides "

    ''' <summary>
    ''' XmlIgnore keeps this derived dictionary out of XML output; the same data is already carried
    ''' by the individual properties.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Generic.Dictionary(Of String, Object)
        Get

            'Lazy load dictionary on first access.
            If Me._items Is Nothing Then
                ' Built once and then returned as is until a setter sets _items back to Nothing;
                ' callers in between all receive the same dictionary instance.
                Me._items = New Generic.Dictionary(Of String, Object)

                ' Values are taken from the fields at build time, so the dictionary is a snapshot
                ' that follows later changes only because the setters discard it. The keys are
                ' distinct literals, so Add never meets a duplicate.
                Me._items.Add("AuditLogID", _auditLogID)
                Me._items.Add("AuditDateTime", _auditDateTime)
                Me._items.Add("AuditType", _auditType)
                Me._items.Add("Title", _title)
                Me._items.Add("AuditNote", _auditNote)
                Me._items.Add("AuditQuantity", _auditQuantity)
                Me._items.Add("AuditValue", _auditValue)
                Me._items.Add("UserName", _userName)
                Me._items.Add("FullName", _fullName)
                Me._items.Add("Entity", _entity)
                Me._items.Add("LinkID", _linkID)
                Me._items.Add("AuditDetails", _auditDetails)
            End If
            Return Me._items
        End Get
    End Property

#End Region

#Region " Shared property definitions "

    ''' <summary>
    ''' Returns one shared instance created on first access; because its setters are public,
    ''' changing a property on it changes what every later caller of Empty sees.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As AuditLogItem
        Get
            If _empty Is Nothing Then
                _empty = New AuditLogItem

                ' The values set here are the same sentinels the reader and dictionary
                ' constructors pass as fallbacks for numbers and dates.
                With _empty
                    .AuditLogID = Long.MinValue
                    .AuditDateTime = MxConstants.DATETIME_NULL
                    .AuditType = String.Empty
                    .Title = String.Empty
                    .AuditNote = String.Empty
                    .AuditQuantity = Double.MinValue
                    .AuditValue = Double.MinValue
                    .UserName = String.Empty
                    .FullName = String.Empty
                    .Entity = String.Empty
                    .LinkID = Long.MinValue
                    .AuditDetails = String.Empty
                End With
            End If
            Return _empty
        End Get
    End Property

#End Region

#Region " Property information property definitions "

    ''' <summary>
    ''' Builds a new collection on every call, listing the properties in the same order as the
    ''' fields and Items keys; AuditLogItemList.CreateReader hands this set to
    ''' MxBusinessObjectDataReader.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim result As New PropertyInfoCollection()
        With GetType(AuditLogItem)

            ' Type.GetProperty returns Nothing for a name it cannot find, so renaming a property
            ' without changing its string here adds Nothing to the collection instead of failing.
            result.Add(.GetProperty("AuditLogID"))
            result.Add(.GetProperty("AuditDateTime"))
            result.Add(.GetProperty("AuditType"))
            result.Add(.GetProperty("Title"))
            result.Add(.GetProperty("AuditNote"))
            result.Add(.GetProperty("AuditQuantity"))
            result.Add(.GetProperty("AuditValue"))
            result.Add(.GetProperty("UserName"))
            result.Add(.GetProperty("FullName"))
            result.Add(.GetProperty("Entity"))
            result.Add(.GetProperty("LinkID"))
            result.Add(.GetProperty("AuditDetails"))
        End With
        Return result
    End Function

#End Region


End Class

#Region "AuditLogItem Collection Class "

   ''' <summary>
   ''' Represents a collection of <see cref="AuditLogItem"></see> business objects.
   ''' </summary>
   <Serializable()> Public Class AuditLogItemList
       Inherits List(Of AuditLogItem)

#Region " Constructor overloads "

       Public Sub New()
           'Default constructor
       End Sub

       ''' <summary>
       ''' Reads every remaining row, creating one AuditLogItem per row, then closes the reader
       ''' unless it is already closed. An empty result set gives an empty list and still closes the
       ''' reader.
       ''' </summary>
       Public Sub New(ByVal reader As IDataReader)

           'Reads a full list of business objects from a data reader.
           Do While reader.Read()
               ' False stops the item constructor from closing the reader, which would otherwise
               ' end the loop after the first row.
               Me.Add(New BusinessObjects.AuditLogItem(reader, False))
           Loop

           'Close the data reader if neccessary
           If reader.IsClosed = False Then reader.Close()
       End Sub

#End Region

       ''' <summary>
       ''' Creates a new list of <see cref="MxBusinessObject"></see> business objects based upon this.
       ''' </summary>
       ''' <returns>A list of <see cref="MxBusinessObject"></see> business objects based upon this.</returns>
       Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
           ' ToArray copies the element references into a new array, so the returned list is
           ' separate from this one but holds the same AuditLogItem objects.
           Return New List(Of MxBusinessObject)(MyBase.ToArray)
       End Function

       ''' <summary>
       ''' Creates a <see cref="RENVATEC.Utilities.MxBusinessObjectDataReader(Of AuditLogItem)"></see> based upon this.
       ''' </summary>
       ''' <returns>A <see cref="RENVATEC.Utilities.MxBusinessObjectDataReader(Of AuditLogItem)"></see> based upon this.</returns>
       Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of BusinessObjects.AuditLogItem)
           ' Passes this list itself together with AuditLogItem.PropertyInformation, which
           ' supplies the twelve properties in order.
           Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of BusinessObjects.AuditLogItem)(Me, BusinessObjects.AuditLogItem.PropertyInformation)
       End Function


   End Class

#End Region
