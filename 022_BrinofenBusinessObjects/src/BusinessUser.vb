' Holds a user's identity, employee and password-policy details, built directly or loaded from a
' DataRow, an IDataReader or a dictionary, for passing audit information to data calls. Fourteen
' mapped values live in backing fields. Their setters raise OnPropertyChanged only on a real
' change and then drop the cached Items dictionary, which is rebuilt from the fields on the next
' read. PropertyInformation, Items and the constructors all list the same fourteen properties in
' the same order, so a new mapped value must be added to each of them. Culture, Permission,
' WebSiteHost and SkinId are plain settings outside this tracking, and the shared Empty and System
' properties supply ready-made users.
Imports System
Imports System.Data
Imports System.Xml.Serialization
Imports Brinofen.Common.Domain
Imports Brinofen.Common.Data
Imports RENVATEC.Utilities

''' <summary>
''' User data structure for passing audit information to various data calls
''' </summary>
<Serializable()> Public Class BusinessUser
    Inherits EntityBase


#Region " Property Class Getter Methods "

    ''' <summary>
    ''' These four fields are plain settings. No constructor sets them, they are not in Items or
    ''' PropertyInformation, and changing them raises no notification.
    ''' </summary>
    Private _culture As String
    Private _permission As Permission
    Private _webSiteHost As String
    Private _skinId As Int16

    ''' <summary>
    ''' Formats first name, last name and user ID. For example, FirstName "Ann", LastName "Lee" and
    ''' UserID 42 give "Ann Lee - 42".
    ''' </summary>
    Public ReadOnly Property FullName() As String
        Get
            ' The comparison is by reference, so only the shared Empty instance yields an empty
            ' string. Another instance holding the same sentinel values is formatted normally.
            ' Reading Empty here creates the shared instance if it does not exist yet.
            If Me Is Empty Then Return String.Empty
            Return String.Format("{0} {1} - {2}", FirstName, LastName, UserID)
        End Get
    End Property

    ''' <summary>
    ''' Same as FullName without the ID part, so it also returns an empty string for the shared
    ''' Empty instance.
    ''' </summary>
    Public ReadOnly Property FirstandLastName() As String
        Get
            If Me Is Empty Then Return String.Empty
            Return String.Format("{0} {1}", FirstName, LastName)
        End Get
    End Property

    ''' <summary>
    ''' Unlike FirstandLastName there is no Empty check. For the Empty instance both names are
    ''' String.Empty, so the result is a single space, and a Nothing name formats as an empty
    ''' string.
    ''' </summary>
    Public ReadOnly Property DisplayName() As String
        Get
            Return String.Format("{0} {1}", FirstName, LastName)
        End Get
    End Property


    Public Property Culture() As String
        Get
            Return _culture
        End Get
        Set(ByVal value As String)
            _culture = value
        End Set
    End Property

    ''' <summary>
    ''' No constructor sets this, and HasPermission reads it, so it must be assigned before
    ''' permissions are checked.
    ''' </summary>
    Public Property Permission() As Permission
        Get
            Return _permission
        End Get
        Set(ByVal value As Permission)
            _permission = value
        End Set
    End Property

    Public Property WebSiteHost() As String
        Get
            Return _webSiteHost
        End Get
        Set(ByVal value As String)
            _webSiteHost = value
        End Set
    End Property

    Public Property SkinId As Int16
        Get
            Return _skinId
        End Get
        Set(ByVal value As Int16)
            _skinId = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a new instance on every read, unlike Empty, which is cached. The values go through
    ''' the setters, so only those differing from the type defaults raise OnPropertyChanged; UserID
    ''' = 0 matches the default and raises none. Unlisted fields keep type defaults
    ''' (PasswordLastChanged is DateTime's default, LogonsSinceExpiry is 0), not Empty's sentinels,
    ''' and Permission stays unset.
    ''' </summary>
    Public Shared ReadOnly Property System() As BusinessUser
        Get
            Return New BusinessUser() With {
                .UserID = 0,
                .UserName = "System",
                .EntityID = 1,
                .EntityTypeID = 1,
                .FirstName = "System",
                .LastName = "User",
                .EmployeeID = Int64.MinValue,
                .EmployeeNumber = String.Empty,
                .IpAddress = String.Empty
                }
        End Get
    End Property

    ''' <summary>
    ''' Delegates to the Permission object held by this user, so a user built from data needs
    ''' Permission assigned first.
    ''' </summary>
    Public Function HasPermission(ByVal task As Permission.Task) As Boolean
        Return Permission.HasPermission(task)
    End Function

    ''' <summary>
    ''' Matches the Comparison(Of BusinessUser) shape, so it can be passed to List.Sort. It compares
    ''' FullName with culture-sensitive String.Compare, so users with the same names are ordered by
    ''' the ID as text: "Ann Lee - 10" sorts before "Ann Lee - 9". The Empty instance sorts first
    ''' because its FullName is empty.
    ''' </summary>
    Public Shared Function CompareBusinessUserByName(x As BusinessUser, y As BusinessUser) As Integer
        Return String.Compare(x.FullName, y.FullName)
    End Function

#End Region

#Region " Class Member Declarations "
    ''' <summary>
    ''' The backing fields are hidden from debugger variable windows, and the public properties show
    ''' the same values.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _userID As Int64
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _userName As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _entityID As Int64
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _entityTypeID As Int64
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _firstName As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _lastName As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _employeeID As Int64
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _employeeNumber As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _ipAddress As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _passwordLastChanged As DateTime
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _logonsSinceExpiry As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _passwordPolicyExempt As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _fingerprint As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _isManager As Boolean

    Public Overridable Property UserID As Int64
        Get
            Return _userID
        End Get
        Set(ByVal Value As Int64)
            ' Every mapped setter follows one pattern: assign, notify and clear the Items cache
            ' only when the value differs. For value types the boxed CObj tests are never Nothing,
            ' so the condition reduces to Not _userID.Equals(Value). Setting UserID from 5 to 5
            ' therefore does nothing.
            If (CObj(_userID) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _userID.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_userID) IsNot Nothing) Then
                _userID = Value
                OnPropertyChanged("UserID")
                ' Clearing the cache makes the next Items read rebuild from the fields. Without
                ' it, Items would keep returning the old value.
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property UserName As String
        Get
            Return _userName
        End Get
        Set(ByVal Value As String)
            ' For strings the three clauses cover Nothing to a value, a value to a different
            ' value, and a value to Nothing. Because of the first clause, Equals is never reached
            ' on a Nothing field. String.Equals is ordinal, so changing only letter case, such as
            ' "ann" to "Ann", counts as a change.
            If (_userName Is Nothing AndAlso Value IsNot Nothing) OrElse (Value IsNot Nothing AndAlso Not _userName.Equals(Value)) OrElse (Value Is Nothing AndAlso _userName IsNot Nothing) Then
                _userName = Value
                OnPropertyChanged("UserName")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property EntityID As Int64
        Get
            Return _entityID
        End Get
        Set(ByVal Value As Int64)
            If (CObj(_entityID) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _entityID.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_entityID) IsNot Nothing) Then
                _entityID = Value
                OnPropertyChanged("EntityID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property EntityTypeID As Int64
        Get
            Return _entityTypeID
        End Get
        Set(ByVal Value As Int64)
            If (CObj(_entityTypeID) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _entityTypeID.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_entityTypeID) IsNot Nothing) Then
                _entityTypeID = Value
                OnPropertyChanged("EntityTypeID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FirstName As String
        Get
            Return _firstName
        End Get
        Set(ByVal Value As String)
            If (_firstName Is Nothing AndAlso Value IsNot Nothing) OrElse (Value IsNot Nothing AndAlso Not _firstName.Equals(Value)) OrElse (Value Is Nothing AndAlso _firstName IsNot Nothing) Then
                _firstName = Value
                OnPropertyChanged("FirstName")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property LastName As String
        Get
            Return _lastName
        End Get
        Set(ByVal Value As String)
            If (_lastName Is Nothing AndAlso Value IsNot Nothing) OrElse (Value IsNot Nothing AndAlso Not _lastName.Equals(Value)) OrElse (Value Is Nothing AndAlso _lastName IsNot Nothing) Then
                _lastName = Value
                OnPropertyChanged("LastName")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property EmployeeID As Int64
        Get
            Return _employeeID
        End Get
        Set(ByVal Value As Int64)
            If (CObj(_employeeID) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _employeeID.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_employeeID) IsNot Nothing) Then
                _employeeID = Value
                OnPropertyChanged("EmployeeID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property EmployeeNumber As String
        Get
            Return _employeeNumber
        End Get
        Set(ByVal Value As String)
            If (_employeeNumber Is Nothing AndAlso Value IsNot Nothing) OrElse (Value IsNot Nothing AndAlso Not _employeeNumber.Equals(Value)) OrElse (Value Is Nothing AndAlso _employeeNumber IsNot Nothing) Then
                _employeeNumber = Value
                OnPropertyChanged("EmployeeNumber")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property IpAddress As String
        Get
            Return _ipAddress
        End Get
        Set(ByVal Value As String)
            If (_ipAddress Is Nothing AndAlso Value IsNot Nothing) OrElse (Value IsNot Nothing AndAlso Not _ipAddress.Equals(Value)) OrElse (Value Is Nothing AndAlso _ipAddress IsNot Nothing) Then
                _ipAddress = Value
                OnPropertyChanged("IpAddress")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PasswordLastChanged As DateTime
        Get
            Return _passwordLastChanged
        End Get
        Set(ByVal Value As DateTime)
            ' DateTime.Equals compares ticks only, so assigning the same instant with a different
            ' Kind raises no change.
            If (CObj(_passwordLastChanged) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _passwordLastChanged.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_passwordLastChanged) IsNot Nothing) Then
                _passwordLastChanged = Value
                OnPropertyChanged("PasswordLastChanged")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property LogonsSinceExpiry As Integer
        Get
            Return _logonsSinceExpiry
        End Get
        Set(ByVal Value As Integer)
            If (CObj(_logonsSinceExpiry) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _logonsSinceExpiry.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_logonsSinceExpiry) IsNot Nothing) Then
                _logonsSinceExpiry = Value
                OnPropertyChanged("LogonsSinceExpiry")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PasswordPolicyExempt As Boolean
        Get
            Return _passwordPolicyExempt
        End Get
        Set(ByVal Value As Boolean)
            If (CObj(_passwordPolicyExempt) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _passwordPolicyExempt.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_passwordPolicyExempt) IsNot Nothing) Then
                _passwordPolicyExempt = Value
                OnPropertyChanged("PasswordPolicyExempt")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Fingerprint As String
        Get
            Return _fingerprint
        End Get
        Set(ByVal Value As String)
            If (_fingerprint Is Nothing AndAlso Value IsNot Nothing) OrElse (Value IsNot Nothing AndAlso Not _fingerprint.Equals(Value)) OrElse (Value Is Nothing AndAlso _fingerprint IsNot Nothing) Then
                _fingerprint = Value
                OnPropertyChanged("Fingerprint")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property IsManager As Boolean
        Get
            Return _isManager
        End Get
        Set(ByVal Value As Boolean)
            If (CObj(_isManager) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _isManager.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_isManager) IsNot Nothing) Then
                _isManager = Value
                OnPropertyChanged("IsManager")
                _items = Nothing
            End If
        End Set
    End Property

#End Region

#Region " New Constructors "

    ''' <summary>
    ''' Leaves every field at its type default (0, Nothing, False). Setters or the Empty and System
    ''' properties fill it afterwards.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(
        ByVal userID As Int64,
        ByVal userName As String,
        ByVal entityID As Int64,
        ByVal entityTypeID As Int64,
        ByVal firstName As String,
        ByVal lastName As String,
        ByVal employeeID As Int64,
        ByVal employeeNumber As String,
        ByVal ipAddress As String,
        ByVal passwordLastChanged As DateTime,
        ByVal logonsSinceExpiry As Integer,
        ByVal passwordPolicyExempt As Boolean,
        ByVal fingerprint As String,
        ByVal isManager As Boolean)

        ' Writes the fields directly instead of using the setters, so construction raises no
        ' OnPropertyChanged. The Items cache is still Nothing and is built on first read.
        _userID = userID
        _userName = userName
        _entityID = entityID
        _entityTypeID = entityTypeID
        _firstName = firstName
        _lastName = lastName
        _employeeID = employeeID
        _employeeNumber = employeeNumber
        _ipAddress = ipAddress
        _passwordLastChanged = passwordLastChanged
        _logonsSinceExpiry = logonsSinceExpiry
        _passwordPolicyExempt = passwordPolicyExempt
        _fingerprint = fingerprint
        _isManager = isManager

    End Sub

    ''' <summary>
    ''' Reads one row by column name. The third argument of each DataHelper call is the fallback
    ''' given for that column: Int64.MinValue or Integer.MinValue for numbers, Nothing for strings,
    ''' MxConstants.DATETIME_NULL for the date and False for flags.
    ''' </summary>
    Public Sub New(ByVal row As DataRow)
        _userID = DataHelper.TryGetValueFromRow(Of Int64)(row, "UserID", Int64.MinValue)
        _userName = DataHelper.TryGetValueFromRow(Of String)(row, "UserName", Nothing)
        _entityID = DataHelper.TryGetValueFromRow(Of Int64)(row, "EntityID", Int64.MinValue)
        _entityTypeID = DataHelper.TryGetValueFromRow(Of Int64)(row, "EntityTypeID", Int64.MinValue)
        _firstName = DataHelper.TryGetValueFromRow(Of String)(row, "FirstName", Nothing)
        _lastName = DataHelper.TryGetValueFromRow(Of String)(row, "LastName", Nothing)
        _employeeID = DataHelper.TryGetValueFromRow(Of Int64)(row, "EmployeeID", Int64.MinValue)
        _employeeNumber = DataHelper.TryGetValueFromRow(Of String)(row, "EmployeeNumber", Nothing)
        _ipAddress = DataHelper.TryGetValueFromRow(Of String)(row, "IpAddress", Nothing)
        _passwordLastChanged = DataHelper.TryGetValueFromRow(Of DateTime)(row, "PasswordLastChanged", MxConstants.DATETIME_NULL)
        _logonsSinceExpiry = DataHelper.TryGetValueFromRow(Of Integer)(row, "LogonsSinceExpiry", Integer.MinValue)
        _passwordPolicyExempt = DataHelper.TryGetValueFromRow(Of Boolean)(row, "PasswordPolicyExempt", False)
        _fingerprint = DataHelper.TryGetValueFromRow(Of String)(row, "Fingerprint", Nothing)
        _isManager = DataHelper.TryGetValueFromRow(Of Boolean)(row, "IsManager", False)
    End Sub

    ''' <summary>
    ''' Closes the reader after reading, so it suits a single record. A loop over several records
    ''' needs the two-argument form with closeAfterRead False.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        Me.New(reader, True)
    End Sub

    ''' <summary>
    ''' Nothing here calls Read, so the reader must already be positioned on the wanted record. The
    ''' close comes only after all fourteen reads, so an exception in a read leaves the reader open.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
        _userID = DataHelper.TryGetValueFromReader(Of Int64)(reader, "UserID", Int64.MinValue)
        _userName = DataHelper.TryGetValueFromReader(Of String)(reader, "UserName", Nothing)
        _entityID = DataHelper.TryGetValueFromReader(Of Int64)(reader, "EntityID", Int64.MinValue)
        _entityTypeID = DataHelper.TryGetValueFromReader(Of Int64)(reader, "EntityTypeID", Int64.MinValue)
        _firstName = DataHelper.TryGetValueFromReader(Of String)(reader, "FirstName", Nothing)
        _lastName = DataHelper.TryGetValueFromReader(Of String)(reader, "LastName", Nothing)
        _employeeID = DataHelper.TryGetValueFromReader(Of Int64)(reader, "EmployeeID", Int64.MinValue)
        _employeeNumber = DataHelper.TryGetValueFromReader(Of String)(reader, "EmployeeNumber", Nothing)
        _ipAddress = DataHelper.TryGetValueFromReader(Of String)(reader, "IpAddress", Nothing)
        _passwordLastChanged = DataHelper.TryGetValueFromReader(Of DateTime)(reader, "PasswordLastChanged", MxConstants.DATETIME_NULL)
        _logonsSinceExpiry = DataHelper.TryGetValueFromReader(Of Integer)(reader, "LogonsSinceExpiry", Integer.MinValue)
        _passwordPolicyExempt = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "PasswordPolicyExempt", False)
        _fingerprint = DataHelper.TryGetValueFromReader(Of String)(reader, "Fingerprint", Nothing)
        _isManager = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "IsManager", False)
        If closeAfterRead Then reader.Close()
    End Sub

    ''' <summary>
    ''' Same mapping from dictionary keys, except the string fallbacks are String.Empty rather than
    ''' Nothing. A user built this way and one built from a row with the same missing columns differ
    ''' in their string values.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        _userID = DataHelper.TryGetValueFromDictionary(Of Int64)(dictionary, "UserID", Int64.MinValue)
        _userName = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "UserName", String.Empty)
        _entityID = DataHelper.TryGetValueFromDictionary(Of Int64)(dictionary, "EntityID", Int64.MinValue)
        _entityTypeID = DataHelper.TryGetValueFromDictionary(Of Int64)(dictionary, "EntityTypeID", Int64.MinValue)
        _firstName = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "FirstName", String.Empty)
        _lastName = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "LastName", String.Empty)
        _employeeID = DataHelper.TryGetValueFromDictionary(Of Int64)(dictionary, "EmployeeID", Int64.MinValue)
        _employeeNumber = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "EmployeeNumber", String.Empty)
        _ipAddress = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "IpAddress", String.Empty)
        _passwordLastChanged = DataHelper.TryGetValueFromDictionary(Of DateTime)(dictionary, "PasswordLastChanged", MxConstants.DATETIME_NULL)
        _logonsSinceExpiry = DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "LogonsSinceExpiry", Integer.MinValue)
        _passwordPolicyExempt = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "PasswordPolicyExempt", False)
        _fingerprint = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "Fingerprint", String.Empty)
        _isManager = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "IsManager", False)
    End Sub

#End Region

    ''' <summary>
    ''' Cached name-to-value view of the fourteen mapped fields. Nothing means it is stale or has
    ''' never been built.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

    ''' <summary>
    ''' Built lazily from the fields, keyed by property name in the same order as
    ''' PropertyInformation. The values are boxed copies taken at build time, so editing the
    ''' returned dictionary does not change the properties, and such edits last only until a setter
    ''' clears the cache. XmlIgnore keeps it out of XML serialization.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)()
                _items.Add("UserID", _userID)
                _items.Add("UserName", _userName)
                _items.Add("EntityID", _entityID)
                _items.Add("EntityTypeID", _entityTypeID)
                _items.Add("FirstName", _firstName)
                _items.Add("LastName", _lastName)
                _items.Add("EmployeeID", _employeeID)
                _items.Add("EmployeeNumber", _employeeNumber)
                _items.Add("IpAddress", _ipAddress)
                _items.Add("PasswordLastChanged", _passwordLastChanged)
                _items.Add("LogonsSinceExpiry", _logonsSinceExpiry)
                _items.Add("PasswordPolicyExempt", _passwordPolicyExempt)
                _items.Add("Fingerprint", _fingerprint)
                _items.Add("IsManager", _isManager)
            End If
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' One shared instance, created on the first read of Empty.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private Shared _empty As BusinessUser
    Public Shared ReadOnly Property Empty() As BusinessUser
        Get
            ' The values are set through the setters, so each one differing from its type default
            ' raises OnPropertyChanged on the shared instance. Every caller gets this same object,
            ' so a property assigned on it is seen by all callers. FullName and FirstandLastName
            ' recognise it by reference.
            If _empty Is Nothing Then
                _empty = New BusinessUser()
                With _empty
                    .UserID = Int64.MinValue
                    .UserName = String.Empty
                    .EntityID = Int64.MinValue
                    .EntityTypeID = Int64.MinValue
                    .FirstName = String.Empty
                    .LastName = String.Empty
                    .EmployeeID = Int64.MinValue
                    .EmployeeNumber = String.Empty
                    .IpAddress = String.Empty
                    .PasswordLastChanged = MxConstants.DATETIME_NULL
                    .LogonsSinceExpiry = Integer.MinValue
                    .PasswordPolicyExempt = False
                    .Fingerprint = String.Empty
                    .IsManager = False
                End With
            End If
            Return _empty
        End Get
    End Property

#Region " PropertyInformation Method "
    ''' <summary>
    ''' Uses reflection to collect PropertyInfo objects for the fourteen mapped properties by name,
    ''' in the same order as Items and the constructors. Type.GetProperty returns Nothing when no
    ''' public property has the given name, so renaming a property without updating its string adds
    ''' Nothing to the collection. A new collection is built on each call.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim coll As New PropertyInfoCollection()
        Dim ti As Type = GetType(BusinessUser)
        coll.Add(ti.GetProperty("UserID"))
        coll.Add(ti.GetProperty("UserName"))
        coll.Add(ti.GetProperty("EntityID"))
        coll.Add(ti.GetProperty("EntityTypeID"))
        coll.Add(ti.GetProperty("FirstName"))
        coll.Add(ti.GetProperty("LastName"))
        coll.Add(ti.GetProperty("EmployeeID"))
        coll.Add(ti.GetProperty("EmployeeNumber"))
        coll.Add(ti.GetProperty("IpAddress"))
        coll.Add(ti.GetProperty("PasswordLastChanged"))
        coll.Add(ti.GetProperty("LogonsSinceExpiry"))
        coll.Add(ti.GetProperty("PasswordPolicyExempt"))
        coll.Add(ti.GetProperty("Fingerprint"))
        coll.Add(ti.GetProperty("IsManager"))
        Return coll
    End Function
#End Region

#Region " ReaderPropertyInformation Method "
    ''' <summary>
    ''' Readers map the same properties, so this returns a fresh PropertyInformation collection.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        Return PropertyInformation()
    End Function
#End Region


End Class
