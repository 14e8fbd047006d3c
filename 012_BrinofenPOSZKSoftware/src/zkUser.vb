''' <summary>
''' Holds one device user record (name, password, numeric ids, privilege and enabled flag) plus a
''' status that marks a pending change for it. The constructor fixes a colon-joined key built from
''' the enroll number, name, backup number, user id and privilege, and both Equals overloads compare
''' only that key. Privilege is stored as a raw Integer and mapped to the enum only when read. The
''' class is marked serializable.
''' </summary>
<Serializable()>
Public Class zkUser
    Implements IEquatable(Of zkUser)

    Public Enum UserPrivilege
        BasicUser = 0
        Enroller = 1
        Administrator = 2
        MasterAdministrator = 3
        ''' <summary>
        ''' The Privilege getter returns this when the stored integer matches no member here; a
        ''' stored 99 also reads back as Unknown.
        ''' </summary>
        Unknown = 99
    End Enum

    ''' <summary>
    ''' Status marks the change pending for this user; the constructor always starts it at Default.
    ''' </summary>
    Public Enum UserStatus
        [Default] = 0
        Add = 1
        Delete = 2
        Edit = 3
    End Enum

    Dim _name As String
    Dim _password As String
    Dim _userId As Integer
    Dim _enrollNumber As Integer
    Dim _machineNumber As Integer
    Dim _backupNumber As Integer
    ''' <summary>
    ''' Kept as a plain Integer so the constructor can take any number; for example, a stored 7
    ''' reads back as Unknown.
    ''' </summary>
    Dim _privilege As Integer
    Dim _enabled As Boolean
    Dim _status As UserStatus
    Dim _uniqueKey As String

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return _password
        End Get
        Set(value As String)
            _password = value
        End Set
    End Property

    Public Property UserId() As Integer
        Get
            Return _userId
        End Get
        Set(value As Integer)
            _userId = value
        End Set
    End Property

    Public Property EnrollNumber() As Integer
        Get
            Return _enrollNumber
        End Get
        Set(value As Integer)
            _enrollNumber = value
        End Set
    End Property

    Public Property MachineNumber() As Integer
        Get
            Return _machineNumber
        End Get
        Set(value As Integer)
            _machineNumber = value
        End Set
    End Property

    Public Property BackupNumber() As Integer
        Get
            Return _backupNumber
        End Get
        Set(value As Integer)
            _backupNumber = value
        End Set
    End Property

    Public Property Privilege() As UserPrivilege
        Get
            Try
                ' IsDefined checks the integer against the enum's values, so 2 gives Administrator
                ' while 4 falls through to Unknown.
                If Not [Enum].IsDefined(GetType(UserPrivilege), _privilege) Then Return UserPrivilege.Unknown
                Return CType(_privilege, UserPrivilege)
            Catch ex As Exception
                ' Any exception from the check or the cast also yields Unknown instead of reaching
                ' the caller.
                Return UserPrivilege.Unknown
            End Try
        End Get
        Set(value As UserPrivilege)
            ' Stores the enum's integer value, so setting Unknown stores 99, which reads back as
            ' Unknown.
            _privilege = value
        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Return _enabled
        End Get
        Set
            _enabled = value
        End Set
    End Property

    Public Property Status() As UserStatus
        Get
            Return _status
        End Get
        Set(value As UserStatus)
            _status = value
        End Set
    End Property

    ''' <summary>
    ''' There is no setter, so this value, as built in the constructor, is all that either Equals
    ''' overload compares.
    ''' </summary>
    Public ReadOnly Property UniqueKey() As String
        Get
            Return _uniqueKey
        End Get
    End Property

    Public Sub New(name As String, password As String, userId As Integer, enrollNumber As Integer, machineNumber As Integer, backupNumber As Integer, privilege As Integer, enabled As Boolean)
        _name = name
        _password = password
        _userId = userId
        _enrollNumber = enrollNumber
        _machineNumber = machineNumber
        _backupNumber = backupNumber
        ' Stored without validation, so out-of-range values are accepted here and only surface as
        ' Unknown on read.
        _privilege = privilege
        _enabled = enabled
        _status = UserStatus.Default
        ' The key is built once here and property setters never rebuild it. Example: enroll 12,
        ' name "ANNA", backup 0, user id 5, privilege 2 gives "12:ANNA:0:5:2".
        _uniqueKey = String.Format("{0}:{1}:{2}:{3}:{4}", _enrollNumber, _name, _backupNumber, _userId, _privilege)
    End Sub

    Public Overrides Function Equals(obj As Object) As Boolean
        ' Any argument that is not a zkUser, including Nothing, returns False.
        If Not TypeOf (obj) Is zkUser Then
            Return False
        Else
            ' Passes the cast object to the typed overload, so both overloads share one comparison
            ' rule.
            Return Equals(CType(obj, zkUser))
        End If
    End Function

    Public Overloads Function Equals(ByVal other As zkUser) As Boolean Implements IEquatable(Of zkUser).Equals
        ' Password, MachineNumber, Enabled and Status take no part in the comparison, so users
        ' differing only in those are equal.
        If _uniqueKey = other.UniqueKey Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
