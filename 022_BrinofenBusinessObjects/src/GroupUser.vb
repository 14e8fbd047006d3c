' Describes one link between a group and a user, together with the user's full name, and reports
' property changes. Each setter compares the new value with the old one; only when they differ
' does it store the value, raise a property-changed notice through the base class, and clear the
' cached Items dictionary. Instances come from explicit values, a reader row or a dictionary, and
' GroupUserList builds them from every row of a reader. The list can also wrap itself in a data
' reader over its items, using the property set that PropertyInformation collects by reflection.
Imports System.Reflection
Imports System.Collections.ObjectModel
Imports RENVATEC.Utilities
Imports Brinofen.Common.Domain

''' <summary>
''' Derives from EntityBase rather than the MxBusinessObject base used by the other entities. Its
''' properties are Overridable, so a derived type can replace them.
''' </summary>
<Serializable()> _
Public Class GroupUser
    Inherits EntityBase

#Region " Fields "

    Private _items As Dictionary(Of String, Object)

#End Region

#Region " Properties "

    Public Overridable Property GroupUserID As Int64
        Get
            Return _groupUserID
        End Get
        Set(value As Int64)
            ' For Int64, CObj boxes the value, and a boxed value is never Nothing, so only the
            ' Equals test decides the outcome. Setting 7 when the field already holds 7 raises no
            ' notice and keeps the cache; setting 8 raises "GroupUserID" and clears the cache.
            If CObj(_groupUserID) Is Nothing AndAlso Not CObj(value) Is Nothing OrElse (Not CObj(value) Is Nothing AndAlso Not _groupUserID.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(_groupUserID) Is Nothing) Then
                _groupUserID = value
                OnPropertyChanged("GroupUserID")
                _items = Nothing
            End If
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _groupUserID As Int64

    Public Overridable Property GroupID As Int64
        Get
            Return _groupID
        End Get
        Set(value As Int64)
            If CObj(_groupID) Is Nothing AndAlso Not CObj(value) Is Nothing OrElse (Not CObj(value) Is Nothing AndAlso Not _groupID.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(_groupID) Is Nothing) Then
                _groupID = value
                OnPropertyChanged("GroupID")
                _items = Nothing
            End If
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _groupID As Int64

    Public Overridable Property UserID As Int64
        Get
            Return _userID
        End Get
        Set(value As Int64)
            If CObj(_userID) Is Nothing AndAlso Not CObj(value) Is Nothing OrElse (Not CObj(value) Is Nothing AndAlso Not _userID.Equals(value) OrElse CObj(value) Is Nothing AndAlso Not CObj(_userID) Is Nothing) Then
                _userID = value
                OnPropertyChanged("UserID")
                _items = Nothing
            End If
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _userID As Int64

    Public Overridable Property UserFullName As String
        Get
            Return _userFullName
        End Get
        Set(value As String)
            ' Handles Nothing on either side without calling Equals on Nothing. Nothing to "x" and
            ' "x" to Nothing count as changes; "x" to "x" and Nothing to Nothing do not. The
            ' comparison is ordinal, so "x" to "X" counts as a change.
            If _userFullName Is Nothing AndAlso Not value Is Nothing OrElse (Not value Is Nothing AndAlso Not _userFullName.Equals(value) OrElse value Is Nothing AndAlso Not _userFullName Is Nothing) Then
                _userFullName = value
                OnPropertyChanged("UserFullName")
                _items = Nothing
            End If
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _userFullName As String

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Instantiates a default groupUser against which to bind a control and set its properties
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Instantiates a fully populated groupUser entity/object
    ''' </summary>
    Public Sub New(groupUserID As Int64,
                   groupID As Int64,
                   userID As Int64,
                   userFullName As String)
        ' Fields are set directly, so constructing an object raises no property-changed notices.
        _groupUserID = groupUserID
        _groupID = groupID
        _userID = userID
        _userFullName = userFullName
    End Sub

    ''' <summary>
    ''' Instantiates a fully populated groupUser entity/object using a reader
    ''' </summary>
    Public Sub New(reader As System.Data.IDataReader)
        ' The one-argument form closes the reader after reading the row. Pass False when more rows
        ' follow.
        Me.New(reader, True)
    End Sub

    ''' <summary>
    ''' Instantiates a fully populated groupUser entity/object using a reader
    ''' </summary>
    Public Sub New(reader As System.Data.IDataReader, closeAfterRead As Boolean)
        ' Reads through DataHelper rather than the MxDataUtility used by the other entities.
        ' MinValue is the numeric fallback and Nothing is the string fallback, while the
        ' dictionary constructor gives strings String.Empty.
        _groupUserID = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int64)(reader, "GroupUserID", Int64.MinValue)
        _groupID = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int64)(reader, "GroupID", Int64.MinValue)
        _userID = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int64)(reader, "UserID", Int64.MinValue)
        _userFullName = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "UserFullName", Nothing)
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Instantiates a fully populated groupUser entity/object using a dictionary
    ''' </summary>
    Public Sub New(dictionary As System.Collections.IDictionary)
        _groupUserID = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int64)(dictionary, "GroupUserID", Int64.MinValue)
        _groupID = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int64)(dictionary, "GroupID", Int64.MinValue)
        _userID = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int64)(dictionary, "UserID", Int64.MinValue)
        _userFullName = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "UserFullName", String.Empty)
    End Sub

#End Region

#Region " Base Overrides/Implementations "

    ''' <summary>
    ''' Gets a collection containing the property name (Key), and value (Value) for each of the public properties in this object
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' Same lazy cache as the setters rely on: built once, then reused until a setter that
            ' actually changed a value clears it.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)()
                _items.Add("GroupUserID", _groupUserID)
                _items.Add("GroupID", _groupID)
                _items.Add("UserID", _userID)
                _items.Add("UserFullName", _userFullName)
            End If
            Return _items
        End Get
    End Property

    Public Shared ReadOnly Property Empty() As GroupUser
        Get
            If _empty Is Nothing Then
                ' The With block goes through the setters, and every one raises a notice. MinValue
                ' differs from the default 0, and String.Empty differs from the default Nothing.
                _empty = New GroupUser()
                With _empty
                    .GroupUserID = Int64.MinValue
                    .GroupID = Int64.MinValue
                    .UserID = Int64.MinValue
                    .UserFullName = String.Empty
                End With
            End If
            Return _empty
        End Get
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private Shared _empty As GroupUser

#End Region

#Region "Integral Code Section"

    ''' <summary>
    ''' Gets a collection of PropertyInfo objects for the
    ''' properties of the current type.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        ' Finds properties by name with reflection. If a property is renamed but its string here
        ' is not updated, GetProperty returns Nothing and that Nothing is passed to Add. The order
        ' of the Add calls fixes the order of the collection.
        Dim coll As New PropertyInfoCollection()
        Dim thisType As Type = GetType(GroupUser)

        coll.Add(thisType.GetProperty("GroupUserID"))
        coll.Add(thisType.GetProperty("GroupID"))
        coll.Add(thisType.GetProperty("UserID"))
        coll.Add(thisType.GetProperty("UserFullName"))

        Return coll
    End Function

    ''' <summary>
    ''' Gets a collection of PropertyInfo instances for the
    ''' properties of the current type that can be set by an
    ''' ADO.NET Data Reader.
    ''' </summary>
    ''' <returns>A PropertyInfoCollection object</returns>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        'Reader population uses the same properties as normal usage
        Return PropertyInformation()
    End Function

#End Region

End Class

''' <summary>
''' List of GroupUser that can be built from a sequence or from a reader, and converted into a
''' base-typed list or a data reader.
''' </summary>
<Serializable()> _
Public Class GroupUserList
    Inherits System.Collections.Generic.List(Of GroupUser)

#Region " Constructors "

    Public Sub New()
    End Sub

    Public Sub New(collection As System.Collections.Generic.IEnumerable(Of GroupUser))
        MyBase.New(collection)
    End Sub

    Public Sub New(reader As IDataReader)
        ' Defaults to closing the reader once all rows have been read.
        Me.New(reader, True)
    End Sub

    Public Sub New(reader As IDataReader, closeAfterRead As Boolean)
        Do While reader.Read
            ' False stops each GroupUser from closing the reader in the middle of the loop.
            ' Whether to close is decided once, after the loop.
            MyBase.Add(New GroupUser(reader, False))
        Loop
        ' An already closed reader is left alone. Otherwise it is closed only when the caller
        ' asked, so passing False leaves it open for the caller, for example to call NextResult.
        If Not reader.IsClosed Then
            If closeAfterRead Then
                reader.Close()
            End If
        End If
    End Sub

#End Region

#Region "Integral Code Section"

    ''' <summary>
    ''' Gets the business objects as a generic object list
    ''' </summary>
    Public Function ToBaseList() As List(Of EntityBase)
        ' Copies into a new list typed by the base class. The GroupUser objects themselves are
        ' shared, not copied.
        Return New List(Of EntityBase)(ToArray())
    End Function

    ''' <summary>
    ''' Creates an instance of a custom MxBusinessObjectDataReader(Of T)
    ''' </summary>
    Public Function CreateReader() As MxBusinessObjectDataReader(Of GroupUser)
        ' Hands the reader this list together with the property collection from
        ' ReaderPropertyInformation. To extend the set of properties the reader is given, extend
        ' PropertyInformation.
        Return New MxBusinessObjectDataReader(Of GroupUser)(Me, GroupUser.ReaderPropertyInformation())
    End Function

#End Region

End Class
