''' <summary>
''' Holds import mapping rows and the lists that gather them. Department and group rows each tie a
''' source code, kept as a string, to a numeric sales item department or group ID under an
''' ImportMapSourceID and an ImportEntityID. The category list wraps its items in the same way. Each
''' list fills itself from an open IDataReader by building one item per row with closeAfterRead set
''' to False, then closes the reader once at the end if asked. Each item caches its values in a
''' lazily built Items dictionary that every property setter discards. PropertyInformation lists the
''' same properties by reflection, and each list's CreateReader passes that set to
''' MxBusinessObjectDataReader.
''' </summary>
<Serializable()> _
Public Class CustomIDMappedImportMapSourceSalesItemCategoryList
    Inherits List(Of CustomIDMappedImportMapSourceSalesItemCategory)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Reads every remaining row, building each item from the reader's current row with
    ''' closeAfterRead False so no item closes the reader partway through the loop; a reader with no
    ''' rows gives an empty list.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        Do While reader.Read()
            Me.Add(New CustomIDMappedImportMapSourceSalesItemCategory(reader, False))
        Loop
        ' IsClosed is checked first so a reader already closed elsewhere is not closed again; when
        ' closeAfterRead is False the reader stays open and the caller must close it.
        If Not reader.IsClosed Then
            If closeAfterRead Then
                reader.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shallow conversion: the new list holds the same item references as this one, so a change
    ''' made to an item through either list is visible in both.
    ''' </summary>
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(Me.ToArray())
    End Function

    ''' <summary>
    ''' Pairs this list with the item type's ReaderPropertyInformation, which is the property set
    ''' the data reader is built with.
    ''' </summary>
    Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of CustomIDMappedImportMapSourceSalesItemCategory)
        Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of CustomIDMappedImportMapSourceSalesItemCategory)(Me, CustomIDMappedImportMapSourceSalesItemCategory.ReaderPropertyInformation)
    End Function

    ''' <summary>
    ''' Each element is rebuilt through the item's copy constructor, so the new list keeps the same
    ''' order but holds new item instances rather than shared ones.
    ''' </summary>
    Public Function Copy() As CustomIDMappedImportMapSourceSalesItemCategoryList
        Dim copyList As New CustomIDMappedImportMapSourceSalesItemCategoryList
        For Each item As CustomIDMappedImportMapSourceSalesItemCategory In Me
            copyList.Add(New CustomIDMappedImportMapSourceSalesItemCategory(item))
        Next
        Return copyList
    End Function

End Class

''' <summary>
''' One department mapping row: ImportMapSourceID and ImportEntityID scope it, SourceDepartmentID is
''' the source code as text and SalesItemDeptID the mapped number; Long.MinValue is the numeric
''' fallback used by Empty and by the reader and dictionary constructors.
''' </summary>
<Serializable()> _
Public Class CustomIDMappedImportMapSourceSalesItemDepartment
    Inherits MxBusinessObject

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Assigns the fields directly instead of through the setters; _items is still Nothing at this
    ''' point, so the first Items read builds the dictionary from these values.
    ''' </summary>
    Public Sub New(ByVal importMapSourceID As Long, _
                    ByVal importEntityID As Long, _
                    ByVal sourceDepartmentID As String, _
                    ByVal salesItemDeptID As Long)
        _importMapSourceID = importMapSourceID
        _importEntityID = importEntityID
        _sourceDepartmentID = sourceDepartmentID
        _salesItemDeptID = salesItemDeptID
    End Sub

    ''' <summary>
    ''' Reads the row the reader is already on and never calls Read, so the caller must advance the
    ''' reader first; with the default closeAfterRead True the reader is closed after this single
    ''' row, which is why the list constructor passes False.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _importMapSourceID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Long)(reader, "ImportMapSourceID", Long.MinValue)
        _importEntityID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Long)(reader, "ImportEntityID", Long.MinValue)
        ' The string fallback in this constructor is Nothing, while the dictionary constructor and
        ' Empty use String.Empty.
        _sourceDepartmentID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of String)(reader, "SourceDepartmentID", Nothing)
        _salesItemDeptID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Long)(reader, "SalesItemDeptID", Long.MinValue)
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Each value is looked up under the same key that Items uses, so an Items dictionary from one
    ''' instance, being an IDictionary, can seed another instance with equal values.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        _importMapSourceID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "ImportMapSourceID", Long.MinValue)
        _importEntityID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "ImportEntityID", Long.MinValue)
        _sourceDepartmentID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "SourceDepartmentID", String.Empty)
        _salesItemDeptID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "SalesItemDeptID", Long.MinValue)
    End Sub

    ''' <summary>
    ''' Copies through the setters; the new object starts with its own _items as Nothing and never
    ''' shares the source's cached dictionary.
    ''' </summary>
    Public Sub New(ByVal source As CustomIDMappedImportMapSourceSalesItemDepartment)
        Me.ImportMapSourceID = source.ImportMapSourceID
        Me.ImportEntityID = source.ImportEntityID
        Me.SourceDepartmentID = source.SourceDepartmentID
        Me.SalesItemDeptID = source.SalesItemDeptID
    End Sub

    ''' <summary>
    ''' XmlIgnore keeps this derived dictionary out of XML serialization, because its contents
    ''' repeat the four properties.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()>
    Public Overrides ReadOnly Property Items As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            ' The dictionary is built once and then cached until a setter sets _items to Nothing.
            ' For example, after SalesItemDeptID = 42 the next read builds a new dictionary whose
            ' "SalesItemDeptID" entry is 42. The cached instance itself is returned, so any edits
            ' a caller makes to it remain until the next setter call.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("ImportMapSourceID", Me._importMapSourceID)
                _items.Add("ImportEntityID", Me._importEntityID)
                _items.Add("SourceDepartmentID", Me._sourceDepartmentID)
                _items.Add("SalesItemDeptID", Me._salesItemDeptID)
            End If
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' Creates a single instance for the whole type on first use and returns that same object every
    ''' time; because its setters are public, a change made to it is seen by every later caller of
    ''' Empty.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As CustomIDMappedImportMapSourceSalesItemDepartment
        Get
            If _empty Is Nothing Then
                _empty = New CustomIDMappedImportMapSourceSalesItemDepartment()
                With _empty
                    .ImportMapSourceID = Long.MinValue
                    .ImportEntityID = Long.MinValue
                    .SourceDepartmentID = String.Empty
                    .SalesItemDeptID = Long.MinValue
                End With
            End If
            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' Shadows the inherited member of the same name. GetProperty finds each property by its name
    ''' string, so renaming a property without updating its string here puts Nothing into the
    ''' collection.
    ''' </summary>
    Public Shared Shadows Function PropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        Dim properties As New RENVATEC.Utilities.PropertyInfoCollection()
        Dim type As Type = GetType(CustomIDMappedImportMapSourceSalesItemDepartment)
        properties.Add(type.GetProperty("ImportMapSourceID"))
        properties.Add(type.GetProperty("ImportEntityID"))
        properties.Add(type.GetProperty("SourceDepartmentID"))
        properties.Add(type.GetProperty("SalesItemDeptID"))
        Return properties
    End Function

    ''' <summary>
    ''' Delegates to PropertyInformation so the reader's property set and PropertyInformation always
    ''' list the same properties.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        Return CustomIDMappedImportMapSourceSalesItemDepartment.PropertyInformation()
    End Function

#Region " Object Members "

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Dim _importMapSourceID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Dim _importEntityID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Dim _sourceDepartmentID As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Dim _salesItemDeptID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private Shared _empty As CustomIDMappedImportMapSourceSalesItemDepartment
    ''' <summary>
    ''' Cache behind Items; Nothing means it has to be rebuilt from the fields on the next read.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

#End Region

#Region " Object Properties "

    Public Overridable Property ImportMapSourceID() As Long
        Get
            Return _importMapSourceID
        End Get
        Set(ByVal value As Long)
            _importMapSourceID = value
            ' reset the items collection
            _items = Nothing
        End Set
    End Property

    Public Overridable Property ImportEntityID() As Long
        Get
            Return _importEntityID
        End Get
        Set(ByVal value As Long)
            _importEntityID = value
            ' reset the items collection
            _items = Nothing
        End Set
    End Property

    Public Overridable Property SourceDepartmentID() As String
        Get
            Return _sourceDepartmentID
        End Get
        Set(ByVal value As String)
            _sourceDepartmentID = value
            ' reset the items collection
            _items = Nothing
        End Set
    End Property

    Public Overridable Property SalesItemDeptID() As Long
        Get
            Return _salesItemDeptID
        End Get
        Set(ByVal value As Long)
            _salesItemDeptID = value
            ' reset the items collection
            _items = Nothing
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Department list with the same fill, conversion, reader and copy behaviour as the category list.
''' </summary>
<Serializable()> _
Public Class CustomIDMappedImportMapSourceSalesItemDepartmentList
    Inherits List(Of CustomIDMappedImportMapSourceSalesItemDepartment)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Builds one item per row with closeAfterRead False, then closes the reader once at the end,
    ''' only if it is still open and closeAfterRead is True.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        Do While reader.Read()
            Me.Add(New CustomIDMappedImportMapSourceSalesItemDepartment(reader, False))
        Loop
        If Not reader.IsClosed Then
            If closeAfterRead Then
                reader.Close()
            End If
        End If
    End Sub

    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(Me.ToArray())
    End Function

    Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of CustomIDMappedImportMapSourceSalesItemDepartment)
        Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of CustomIDMappedImportMapSourceSalesItemDepartment)(Me, CustomIDMappedImportMapSourceSalesItemDepartment.ReaderPropertyInformation)
    End Function

    ''' <summary>
    ''' Each copy comes from the department copy constructor, so the result holds separate objects
    ''' carrying the same four values.
    ''' </summary>
    Public Function Copy() As CustomIDMappedImportMapSourceSalesItemDepartmentList
        Dim copyList As New CustomIDMappedImportMapSourceSalesItemDepartmentList
        For Each item As CustomIDMappedImportMapSourceSalesItemDepartment In Me
            copyList.Add(New CustomIDMappedImportMapSourceSalesItemDepartment(item))
        Next
        Return copyList
    End Function

End Class

''' <summary>
''' Group counterpart of the department class, with SourceGroupID and SalesItemGroupID in place of
''' the department fields, and the same caching and fallback rules.
''' </summary>
<Serializable()> _
Public Class CustomIDMappedImportMapSourceSalesItemGroup
    Inherits MxBusinessObject

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal importMapSourceID As Long, _
                    ByVal importEntityID As Long, _
                    ByVal sourceGroupID As String, _
                    ByVal salesItemGroupID As Long)
        _importMapSourceID = importMapSourceID
        _importEntityID = importEntityID
        _sourceGroupID = sourceGroupID
        _salesItemGroupID = salesItemGroupID
    End Sub

    ''' <summary>
    ''' Same contract as the department reader constructor: the reader must already be on a row, and
    ''' the fallback given for SourceGroupID is Nothing.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _importMapSourceID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Long)(reader, "ImportMapSourceID", Long.MinValue)
        _importEntityID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Long)(reader, "ImportEntityID", Long.MinValue)
        _sourceGroupID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of String)(reader, "SourceGroupID", Nothing)
        _salesItemGroupID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Long)(reader, "SalesItemGroupID", Long.MinValue)
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Keys match the names Items emits; the fallback given for SourceGroupID here is String.Empty
    ''' rather than Nothing.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        _importMapSourceID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "ImportMapSourceID", Long.MinValue)
        _importEntityID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "ImportEntityID", Long.MinValue)
        _sourceGroupID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "SourceGroupID", String.Empty)
        _salesItemGroupID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "SalesItemGroupID", Long.MinValue)
    End Sub

    Public Sub New(ByVal source As CustomIDMappedImportMapSourceSalesItemGroup)
        Me.ImportMapSourceID = source.ImportMapSourceID
        Me.ImportEntityID = source.ImportEntityID
        Me.SourceGroupID = source.SourceGroupID
        Me.SalesItemGroupID = source.SalesItemGroupID
    End Sub

    <Xml.Serialization.XmlIgnore()>
    Public Overrides ReadOnly Property Items As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("ImportMapSourceID", Me._importMapSourceID)
                _items.Add("ImportEntityID", Me._importEntityID)
                _items.Add("SourceGroupID", Me._sourceGroupID)
                _items.Add("SalesItemGroupID", Me._salesItemGroupID)
            End If
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' Shared in the same way as the department Empty: every caller receives the same instance, so
    ''' it must not be modified.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As CustomIDMappedImportMapSourceSalesItemGroup
        Get
            If _empty Is Nothing Then
                _empty = New CustomIDMappedImportMapSourceSalesItemGroup()
                With _empty
                    .ImportMapSourceID = Long.MinValue
                    .ImportEntityID = Long.MinValue
                    .SourceGroupID = String.Empty
                    .SalesItemGroupID = Long.MinValue
                End With
            End If
            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' The names listed are the same strings used as Items keys and reader column names in this
    ''' class.
    ''' </summary>
    Public Shared Shadows Function PropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        Dim properties As New RENVATEC.Utilities.PropertyInfoCollection()
        Dim type As Type = GetType(CustomIDMappedImportMapSourceSalesItemGroup)
        properties.Add(type.GetProperty("ImportMapSourceID"))
        properties.Add(type.GetProperty("ImportEntityID"))
        properties.Add(type.GetProperty("SourceGroupID"))
        properties.Add(type.GetProperty("SalesItemGroupID"))
        Return properties
    End Function

    Public Shared Function ReaderPropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        Return CustomIDMappedImportMapSourceSalesItemGroup.PropertyInformation()
    End Function

#Region " Object Members "

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Dim _importMapSourceID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Dim _importEntityID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Dim _sourceGroupID As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Dim _salesItemGroupID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private Shared _empty As CustomIDMappedImportMapSourceSalesItemGroup
    Private _items As Dictionary(Of String, Object)

#End Region

#Region " Object Properties "

    Public Overridable Property ImportMapSourceID() As Long
        Get
            Return _importMapSourceID
        End Get
        Set(ByVal value As Long)
            _importMapSourceID = value
            ' reset the items collection
            _items = Nothing
        End Set
    End Property

    Public Overridable Property ImportEntityID() As Long
        Get
            Return _importEntityID
        End Get
        Set(ByVal value As Long)
            _importEntityID = value
            ' reset the items collection
            _items = Nothing
        End Set
    End Property

    Public Overridable Property SourceGroupID() As String
        Get
            Return _sourceGroupID
        End Get
        Set(ByVal value As String)
            _sourceGroupID = value
            ' reset the items collection
            _items = Nothing
        End Set
    End Property

    Public Overridable Property SalesItemGroupID() As Long
        Get
            Return _salesItemGroupID
        End Get
        Set(ByVal value As Long)
            _salesItemGroupID = value
            ' reset the items collection
            _items = Nothing
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Group list; it fills from a reader, converts to MxBusinessObject, creates a data reader and
''' copies its items in the same way as the other two lists.
''' </summary>
<Serializable()> _
Public Class CustomIDMappedImportMapSourceSalesItemGroupList
    Inherits List(Of CustomIDMappedImportMapSourceSalesItemGroup)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        Do While reader.Read()
            Me.Add(New CustomIDMappedImportMapSourceSalesItemGroup(reader, False))
        Loop
        If Not reader.IsClosed Then
            If closeAfterRead Then
                reader.Close()
            End If
        End If
    End Sub

    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(Me.ToArray())
    End Function

    Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of CustomIDMappedImportMapSourceSalesItemGroup)
        Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of CustomIDMappedImportMapSourceSalesItemGroup)(Me, CustomIDMappedImportMapSourceSalesItemGroup.ReaderPropertyInformation)
    End Function

    ''' <summary>
    ''' Copies item by item through the group copy constructor, so the result shares no item
    ''' instances with this list.
    ''' </summary>
    Public Function Copy() As CustomIDMappedImportMapSourceSalesItemGroupList
        Dim copyList As New CustomIDMappedImportMapSourceSalesItemGroupList
        For Each item As CustomIDMappedImportMapSourceSalesItemGroup In Me
            copyList.Add(New CustomIDMappedImportMapSourceSalesItemGroup(item))
        Next
        Return copyList
    End Function

End Class
