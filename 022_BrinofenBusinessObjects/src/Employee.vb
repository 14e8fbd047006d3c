Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities
Imports System.Xml.Serialization
Imports System.Reflection
Imports System.ComponentModel
Imports System.Xml.Schema

''' <summary>
''' Employee record with change notification through the base OnPropertyChanged. Every setter
''' follows one pattern: store the value, raise the notification, then drop the cached Items
''' dictionary. Numeric fields default to their type's MinValue in the reader and dictionary
''' constructors and in Empty. Dates default to MxConstants.DATETIME_NULL. Booleans default to
''' False. The code-analysis complexity rule is suppressed for the class because it is made of long,
''' flat member lists.
''' </summary>
<Serializable(), System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity")>
Public Class Employee
    Inherits Brinofen.Common.Domain.EntityBase

#Region " Properties "

    ''' <summary>
    ''' The attribute hides the backing field from debugger variable windows, so each value appears
    ''' once, under its property. Every backing field in the class carries the same attribute. It
    ''' affects only the debugger, not serialization or reflection.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _userID As Int64
    ''' <summary>
    ''' Int64, defaulting to Long.MinValue (-9223372036854775808) in the reader and dictionary
    ''' constructors and in Empty. A fresh instance from the parameterless constructor holds 0
    ''' instead.
    ''' </summary>
    Public Overridable Property UserID() As Int64
        Get
            ' The getter returns the field untouched and translates no default value. A
            ' reader-built record with no UserID reports Long.MinValue here, while one from the
            ' parameterless constructor reports 0. A test for "no user" must therefore match the
            ' constructor that built the record.
            Return _userID
        End Get
        Set(ByVal Value As Int64)
            ' AndAlso binds tighter than OrElse, so this reads (A AndAlso B) OrElse C OrElse (D
            ' AndAlso E). For Int64, Nothing is 0, so the outer clauses are special cases of the
            ' middle one and the whole test is _userID <> Value. For example, 5 to 0 fires, 0 to 0
            ' does not, and 0 to 7 fires. The other numeric, Date and Boolean setters reduce the
            ' same way.
            If Me._userID = Nothing AndAlso Value <> Nothing OrElse Me._userID <> Value OrElse Me._userID <> Nothing AndAlso Value = Nothing Then
                ' The field is written before the notification is raised. A handler that reads
                ' UserID back during the notification therefore already sees the new value.
                Me._userID = Value
                ' The name passed must match the property name exactly. It is a literal, so
                ' renaming the property means updating this string, the Items key and both
                ' property lists.
                OnPropertyChanged("UserID")
                ' Any accepted change drops the cached Items dictionary, so the next read rebuilds
                ' it from the fields. A setter without this line would leave Items reporting the
                ' old value.
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _userName As String
    ''' <summary>
    ''' Defaults to Nothing in the reader constructor and to String.Empty in the dictionary
    ''' constructor and in Empty. The setter treats those two as different values. The other String
    ''' properties follow the same defaults.
    ''' </summary>
    Public Overridable Property UserName() As String
        Get
            ' The default depends on the constructor, so this getter can return Nothing,
            ' String.Empty or text. Calling a member such as Length on the result throws
            ' NullReferenceException for a reader-built record that had no UserName.
            Return _userName
        End Get
        Set(ByVal Value As String)
            ' AndAlso binds tighter than OrElse. The first clause must stay ahead of the second:
            ' when _userName is Nothing and Value is not, OrElse stops there, so _userName.Equals
            ' is never called on Nothing. String.Equals here is ordinal and case-sensitive, so
            ' "smith" to "Smith" fires. Nothing to String.Empty fires too. Nothing to Nothing does
            ' not fire, because all three clauses are False.
            If Me._userName Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._userName.Equals(Value) OrElse Value Is Nothing AndAlso Me._userName IsNot Nothing Then
                ' Strings are immutable, so keeping the caller's reference is enough. Nothing the
                ' caller does afterwards can alter the stored value.
                Me._userName = Value
                ' OnPropertyChanged runs before the cache is dropped on the next line. A handler
                ' that reads Items from inside this notification still gets the dictionary built
                ' before the change, if one exists. Only reads made after the setter returns see
                ' the new value.
                OnPropertyChanged("UserName")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _userPassword As String
    ''' <summary>
    ''' The value is stored and compared exactly as given, with no transformation in this class. A
    ''' trailing space therefore makes a different value and is kept.
    ''' </summary>
    Public Overridable Property UserPassword() As String
        Get
            Return _userPassword
        End Get
        Set(ByVal Value As String)
            ' Trace on a fresh instance: the field is Nothing and Value is "x", so the first
            ' clause is True. OrElse stops there, before the Equals call that would throw on
            ' Nothing.
            If Me._userPassword Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._userPassword.Equals(Value) OrElse Value Is Nothing AndAlso Me._userPassword IsNot Nothing Then
                Me._userPassword = Value
                ' The literal must stay identical to the Items key, the reader column and the
                ' entries in both reflection lists. Nothing in the class checks that they agree.
                OnPropertyChanged("UserPassword")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _entityID As Int64
    ''' <summary>
    ''' Trace on a reader-built record with no EntityID: the field holds Long.MinValue. Setting
    ''' Long.MinValue again finds equal values and raises nothing. Setting 42 fires once and clears
    ''' Items.
    ''' </summary>
    Public Overridable Property EntityID() As Int64
        Get
            Return _entityID
        End Get
        Set(ByVal Value As Int64)
            ' Nothing here converts to the Int64 value 0, not to an absent value. There is no
            ' separate empty state for this field beyond the Long.MinValue convention used by the
            ' constructors.
            If Me._entityID = Nothing AndAlso Value <> Nothing OrElse Me._entityID <> Value OrElse Me._entityID <> Nothing AndAlso Value = Nothing Then
                Me._entityID = Value
                OnPropertyChanged("EntityID")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _entityTypeID As Int64
    ''' <summary>
    ''' EntityTypeID and EntityID are independent fields. Setting one neither checks nor clears the
    ''' other, and each raises its own notification.
    ''' </summary>
    Public Overridable Property EntityTypeID() As Int64
        Get
            Return _entityTypeID
        End Get
        Set(ByVal Value As Int64)
            If Me._entityTypeID = Nothing AndAlso Value <> Nothing OrElse Me._entityTypeID <> Value OrElse Me._entityTypeID <> Nothing AndAlso Value = Nothing Then
                Me._entityTypeID = Value
                OnPropertyChanged("EntityTypeID")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _title As String
    ''' <summary>
    ''' No trimming or normalising happens before the comparison. Changing "Mr" to "Mr " counts as a
    ''' change, stores the trailing space and raises a notification.
    ''' </summary>
    Public Overridable Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal Value As String)
            If Me._title Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._title.Equals(Value) OrElse Value Is Nothing AndAlso Me._title IsNot Nothing Then
                Me._title = Value
                OnPropertyChanged("Title")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _firstName As String
    ''' <summary>
    ''' FirstName, MiddleName and LastName are kept separately, and no combined name is built in
    ''' this class. Code that joins them must allow for Nothing in any part of a reader-built
    ''' record.
    ''' </summary>
    Public Overridable Property FirstName() As String
        Get
            Return _firstName
        End Get
        Set(ByVal Value As String)
            If Me._firstName Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._firstName.Equals(Value) OrElse Value Is Nothing AndAlso Me._firstName IsNot Nothing Then
                Me._firstName = Value
                OnPropertyChanged("FirstName")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _middleName As String
    Public Overridable Property MiddleName() As String
        Get
            Return _middleName
        End Get
        Set(ByVal Value As String)
            ' Trace from String.Empty to Nothing: the first clause is False because the field is
            ' not Nothing, and the second is False because Value is Nothing. The third clause is
            ' True, so the change is stored and notified.
            If Me._middleName Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._middleName.Equals(Value) OrElse Value Is Nothing AndAlso Me._middleName IsNot Nothing Then
                Me._middleName = Value
                OnPropertyChanged("MiddleName")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _lastName As String
    Public Overridable Property LastName() As String
        Get
            Return _lastName
        End Get
        Set(ByVal Value As String)
            ' Trace from "Lee" to "Lee": the first and third clauses are False, and Equals returns
            ' True, so the second is False too. Nothing is stored, no notification is raised and
            ' the Items cache is kept.
            If Me._lastName Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._lastName.Equals(Value) OrElse Value Is Nothing AndAlso Me._lastName IsNot Nothing Then
                Me._lastName = Value
                OnPropertyChanged("LastName")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _address1 As String
    ''' <summary>
    ''' Address1 through Country form one address group, and MailAddress1 through MailCountry a
    ''' second. Nothing copies one group into the other, so setting Address1 leaves MailAddress1 as
    ''' it was.
    ''' </summary>
    Public Overridable Property Address1() As String
        Get
            Return _address1
        End Get
        Set(ByVal Value As String)
            If Me._address1 Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._address1.Equals(Value) OrElse Value Is Nothing AndAlso Me._address1 IsNot Nothing Then
                Me._address1 = Value
                OnPropertyChanged("Address1")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _address2 As String
    Public Overridable Property Address2() As String
        Get
            Return _address2
        End Get
        Set(ByVal Value As String)
            If Me._address2 Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._address2.Equals(Value) OrElse Value Is Nothing AndAlso Me._address2 IsNot Nothing Then
                Me._address2 = Value
                OnPropertyChanged("Address2")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _city As String
    Public Overridable Property City() As String
        Get
            Return _city
        End Get
        Set(ByVal Value As String)
            If Me._city Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._city.Equals(Value) OrElse Value Is Nothing AndAlso Me._city IsNot Nothing Then
                Me._city = Value
                OnPropertyChanged("City")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _state As String
    Public Overridable Property State() As String
        Get
            Return _state
        End Get
        Set(ByVal Value As String)
            If Me._state Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._state.Equals(Value) OrElse Value Is Nothing AndAlso Me._state IsNot Nothing Then
                Me._state = Value
                OnPropertyChanged("State")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _postCode As String
    ''' <summary>
    ''' No setter in the class checks length, format or allowed values. Any string, including one
    ''' made only of spaces, is stored and notified like any other change.
    ''' </summary>
    Public Overridable Property PostCode() As String
        Get
            Return _postCode
        End Get
        Set(ByVal Value As String)
            If Me._postCode Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._postCode.Equals(Value) OrElse Value Is Nothing AndAlso Me._postCode IsNot Nothing Then
                Me._postCode = Value
                OnPropertyChanged("PostCode")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _country As String
    Public Overridable Property Country() As String
        Get
            Return _country
        End Get
        Set(ByVal Value As String)
            If Me._country Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._country.Equals(Value) OrElse Value Is Nothing AndAlso Me._country IsNot Nothing Then
                Me._country = Value
                OnPropertyChanged("Country")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _telephone As String
    ''' <summary>
    ''' Values here are held as text, so leading zeros and plus signs survive. "01 23" replacing
    ''' "0123" counts as a change, because the comparison is on characters, not digits.
    ''' </summary>
    Public Overridable Property Telephone() As String
        Get
            Return _telephone
        End Get
        Set(ByVal Value As String)
            If Me._telephone Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._telephone.Equals(Value) OrElse Value Is Nothing AndAlso Me._telephone IsNot Nothing Then
                Me._telephone = Value
                OnPropertyChanged("Telephone")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _fax As String
    Public Overridable Property Fax() As String
        Get
            Return _fax
        End Get
        Set(ByVal Value As String)
            If Me._fax Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._fax.Equals(Value) OrElse Value Is Nothing AndAlso Me._fax IsNot Nothing Then
                Me._fax = Value
                OnPropertyChanged("Fax")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _mailAddress1 As String
    ''' <summary>
    ''' MailAddress1 has its own notification name and Items key. A listener that watches only
    ''' Address1 is not told when the mailing address changes.
    ''' </summary>
    Public Overridable Property MailAddress1() As String
        Get
            Return _mailAddress1
        End Get
        Set(ByVal Value As String)
            If Me._mailAddress1 Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._mailAddress1.Equals(Value) OrElse Value Is Nothing AndAlso Me._mailAddress1 IsNot Nothing Then
                Me._mailAddress1 = Value
                OnPropertyChanged("MailAddress1")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _mailAddress2 As String
    Public Overridable Property MailAddress2() As String
        Get
            Return _mailAddress2
        End Get
        Set(ByVal Value As String)
            If Me._mailAddress2 Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._mailAddress2.Equals(Value) OrElse Value Is Nothing AndAlso Me._mailAddress2 IsNot Nothing Then
                Me._mailAddress2 = Value
                OnPropertyChanged("MailAddress2")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _mailCity As String
    Public Overridable Property MailCity() As String
        Get
            Return _mailCity
        End Get
        Set(ByVal Value As String)
            If Me._mailCity Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._mailCity.Equals(Value) OrElse Value Is Nothing AndAlso Me._mailCity IsNot Nothing Then
                Me._mailCity = Value
                OnPropertyChanged("MailCity")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _mailState As String
    Public Overridable Property MailState() As String
        Get
            Return _mailState
        End Get
        Set(ByVal Value As String)
            If Me._mailState Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._mailState.Equals(Value) OrElse Value Is Nothing AndAlso Me._mailState IsNot Nothing Then
                Me._mailState = Value
                OnPropertyChanged("MailState")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _mailPostCode As String
    Public Overridable Property MailPostCode() As String
        Get
            Return _mailPostCode
        End Get
        Set(ByVal Value As String)
            If Me._mailPostCode Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._mailPostCode.Equals(Value) OrElse Value Is Nothing AndAlso Me._mailPostCode IsNot Nothing Then
                Me._mailPostCode = Value
                OnPropertyChanged("MailPostCode")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _mailCountry As String
    Public Overridable Property MailCountry() As String
        Get
            Return _mailCountry
        End Get
        Set(ByVal Value As String)
            If Me._mailCountry Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._mailCountry.Equals(Value) OrElse Value Is Nothing AndAlso Me._mailCountry IsNot Nothing Then
                Me._mailCountry = Value
                OnPropertyChanged("MailCountry")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _jobTitle As Int64
    ''' <summary>
    ''' Int64, like JobTitleID, with the same Long.MinValue default. The two are separate fields,
    ''' and setting one does not touch the other.
    ''' </summary>
    Public Overridable Property JobTitle() As Int64
        Get
            Return _jobTitle
        End Get
        Set(ByVal Value As Int64)
            ' Trace from Long.MinValue to 0: the first clause is False because the field is not 0,
            ' and the middle clause is True. OrElse stops there and the change is notified.
            If Me._jobTitle = Nothing AndAlso Value <> Nothing OrElse Me._jobTitle <> Value OrElse Me._jobTitle <> Nothing AndAlso Value = Nothing Then
                Me._jobTitle = Value
                OnPropertyChanged("JobTitle")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _rank As String
    Public Overridable Property Rank() As String
        Get
            Return _rank
        End Get
        Set(ByVal Value As String)
            ' Rank and Status are free text rather than numeric codes, so this class enforces no
            ' list of allowed values for either.
            If Me._rank Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._rank.Equals(Value) OrElse Value Is Nothing AndAlso Me._rank IsNot Nothing Then
                Me._rank = Value
                OnPropertyChanged("Rank")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _status As String
    Public Overridable Property Status() As String
        Get
            Return _status
        End Get
        Set(ByVal Value As String)
            If Me._status Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._status.Equals(Value) OrElse Value Is Nothing AndAlso Me._status IsNot Nothing Then
                Me._status = Value
                OnPropertyChanged("Status")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _user_Email As String
    ''' <summary>
    ''' The underscore is part of the name. "User_Email" is the literal used for the notification,
    ''' the Items key, the reader column, the dictionary key and both reflection lists, so all of
    ''' them must change together.
    ''' </summary>
    Public Overridable Property User_Email() As String
        Get
            Return _user_Email
        End Get
        Set(ByVal Value As String)
            If Me._user_Email Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._user_Email.Equals(Value) OrElse Value Is Nothing AndAlso Me._user_Email IsNot Nothing Then
                Me._user_Email = Value
                OnPropertyChanged("User_Email")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _mobile As String
    Public Overridable Property Mobile() As String
        Get
            Return _mobile
        End Get
        Set(ByVal Value As String)
            If Me._mobile Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._mobile.Equals(Value) OrElse Value Is Nothing AndAlso Me._mobile IsNot Nothing Then
                Me._mobile = Value
                OnPropertyChanged("Mobile")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _dateOfBirth As Date
    ''' <summary>
    ''' Defaults to MxConstants.DATETIME_NULL in the reader and dictionary constructors and in
    ''' Empty. The parameterless constructor leaves it at Nothing, which for Date is 1/1/0001
    ''' 00:00:00.
    ''' </summary>
    Public Overridable Property DateOfBirth() As Date
        Get
            ' The parameterless constructor leaves 1/1/0001 here. The reader, dictionary and Empty
            ' paths give MxConstants.DATETIME_NULL when no date was supplied. A "no date" test
            ' must cover the constructor that was used.
            Return _dateOfBirth
        End Get
        Set(ByVal Value As Date)
            ' For Date, Nothing is 1/1/0001 00:00:00, so the test reduces to _dateOfBirth <>
            ' Value. Two values that differ only in time of day count as a change.
            If Me._dateOfBirth = Nothing AndAlso Value <> Nothing OrElse Me._dateOfBirth <> Value OrElse Me._dateOfBirth <> Nothing AndAlso Value = Nothing Then
                Me._dateOfBirth = Value
                OnPropertyChanged("DateOfBirth")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _iDNumber As String
    Public Overridable Property IDNumber() As String
        Get
            ' IDNumber is text, so leading zeros and letters are kept exactly as given.
            Return _iDNumber
        End Get
        Set(ByVal Value As String)
            If Me._iDNumber Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._iDNumber.Equals(Value) OrElse Value Is Nothing AndAlso Me._iDNumber IsNot Nothing Then
                Me._iDNumber = Value
                OnPropertyChanged("IDNumber")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _employeeID As Int64
    ''' <summary>
    ''' EmployeeID is its own Int64, separate from UserID and EntityID. Setting one neither updates
    ''' nor checks the others.
    ''' </summary>
    Public Overridable Property EmployeeID() As Int64
        Get
            Return _employeeID
        End Get
        Set(ByVal Value As Int64)
            If Me._employeeID = Nothing AndAlso Value <> Nothing OrElse Me._employeeID <> Value OrElse Me._employeeID <> Nothing AndAlso Value = Nothing Then
                Me._employeeID = Value
                OnPropertyChanged("EmployeeID")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _pOSIDName As String
    Public Overridable Property POSIDName() As String
        Get
            Return _pOSIDName
        End Get
        Set(ByVal Value As String)
            If Me._pOSIDName Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._pOSIDName.Equals(Value) OrElse Value Is Nothing AndAlso Me._pOSIDName IsNot Nothing Then
                Me._pOSIDName = Value
                OnPropertyChanged("POSIDName")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _isSplashHidden As Boolean
    ''' <summary>
    ''' Boolean, defaulting to False everywhere it is given a default.
    ''' </summary>
    Public Overridable Property IsSplashHidden() As Boolean
        Get
            ' False is both the default and a real setting. This getter cannot tell a record that
            ' never received a value from one set to False.
            Return _isSplashHidden
        End Get
        Set(ByVal Value As Boolean)
            ' For Boolean, Nothing is False, so this reduces to _isSplashHidden <> Value. Setting
            ' False on a fresh instance raises no notification; setting True does.
            If Me._isSplashHidden = Nothing AndAlso Value <> Nothing OrElse Me._isSplashHidden <> Value OrElse Me._isSplashHidden <> Nothing AndAlso Value = Nothing Then
                Me._isSplashHidden = Value
                OnPropertyChanged("IsSplashHidden")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _pOSPswd As String
    ''' <summary>
    ''' Like UserPassword, the value is stored and compared exactly as given. Items exposes it under
    ''' its own name in the same way as every other field.
    ''' </summary>
    Public Overridable Property POSPswd() As String
        Get
            Return _pOSPswd
        End Get
        Set(ByVal Value As String)
            If Me._pOSPswd Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._pOSPswd.Equals(Value) OrElse Value Is Nothing AndAlso Me._pOSPswd IsNot Nothing Then
                Me._pOSPswd = Value
                OnPropertyChanged("POSPswd")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _since As Date
    ''' <summary>
    ''' Same defaults and change rule as DateOfBirth.
    ''' </summary>
    Public Overridable Property [Since]() As Date
        Get
            ' The brackets around Since in the declaration and in the constructor parameter are VB
            ' identifier escapes. The member's name is plain Since, which is what the
            ' notification, the Items key and the reflection lookup use.
            Return _since
        End Get
        Set(ByVal Value As Date)
            If Me._since = Nothing AndAlso Value <> Nothing OrElse Me._since <> Value OrElse Me._since <> Nothing AndAlso Value = Nothing Then
                Me._since = Value
                OnPropertyChanged("Since")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _type As String
    Public Overridable Property [Type]() As String
        Get
            ' This property stores any text under the name Type. Nothing maps the value to a
            ' system type or checks it against a list.
            Return _type
        End Get
        Set(ByVal Value As String)
            If Me._type Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._type.Equals(Value) OrElse Value Is Nothing AndAlso Me._type IsNot Nothing Then
                Me._type = Value
                OnPropertyChanged("Type")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _divisionID As Int64
    Public Overridable Property DivisionID() As Int64
        Get
            ' DivisionID, DepartmentID, JobTitleID and TeamID are independent Int64 fields. No
            ' setter checks that they agree with one another, so a record can hold any
            ' combination.
            Return _divisionID
        End Get
        Set(ByVal Value As Int64)
            If Me._divisionID = Nothing AndAlso Value <> Nothing OrElse Me._divisionID <> Value OrElse Me._divisionID <> Nothing AndAlso Value = Nothing Then
                Me._divisionID = Value
                OnPropertyChanged("DivisionID")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _departmentID As Int64
    Public Overridable Property DepartmentID() As Int64
        Get
            Return _departmentID
        End Get
        Set(ByVal Value As Int64)
            If Me._departmentID = Nothing AndAlso Value <> Nothing OrElse Me._departmentID <> Value OrElse Me._departmentID <> Nothing AndAlso Value = Nothing Then
                Me._departmentID = Value
                OnPropertyChanged("DepartmentID")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _jobTitleID As Int64
    Public Overridable Property JobTitleID() As Int64
        Get
            Return _jobTitleID
        End Get
        Set(ByVal Value As Int64)
            ' Trace on a reader-built record: both JobTitle and JobTitleID start at Long.MinValue.
            ' Setting JobTitleID to 3 fires and clears Items but leaves JobTitle at Long.MinValue.
            If Me._jobTitleID = Nothing AndAlso Value <> Nothing OrElse Me._jobTitleID <> Value OrElse Me._jobTitleID <> Nothing AndAlso Value = Nothing Then
                Me._jobTitleID = Value
                OnPropertyChanged("JobTitleID")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _teamID As Int64
    Public Overridable Property TeamID() As Int64
        Get
            Return _teamID
        End Get
        Set(ByVal Value As Int64)
            If Me._teamID = Nothing AndAlso Value <> Nothing OrElse Me._teamID <> Value OrElse Me._teamID <> Nothing AndAlso Value = Nothing Then
                Me._teamID = Value
                OnPropertyChanged("TeamID")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _employeeNumber As String
    ''' <summary>
    ''' EmployeeNumber is text, separate from the numeric EmployeeID. Setting one neither derives
    ''' nor checks the other.
    ''' </summary>
    Public Overridable Property EmployeeNumber() As String
        Get
            Return _employeeNumber
        End Get
        Set(ByVal Value As String)
            If Me._employeeNumber Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._employeeNumber.Equals(Value) OrElse Value Is Nothing AndAlso Me._employeeNumber IsNot Nothing Then
                Me._employeeNumber = Value
                OnPropertyChanged("EmployeeNumber")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _languageId As Int32
    ''' <summary>
    ''' Int32, defaulting to Integer.MinValue (-2147483648) in the reader and dictionary
    ''' constructors and in Empty.
    ''' </summary>
    Public Overridable Property LanguageId() As Int32
        Get
            ' LanguageId is Int32, while CultureID is Int64. Moving a CultureID value into
            ' LanguageId needs a narrowing conversion, and CInt(Long.MinValue) throws
            ' OverflowException. A CultureID still at its default therefore cannot be copied
            ' across unchanged.
            Return _languageId
        End Get
        Set(ByVal Value As Int32)
            If Me._languageId = Nothing AndAlso Value <> Nothing OrElse Me._languageId <> Value OrElse Me._languageId <> Nothing AndAlso Value = Nothing Then
                Me._languageId = Value
                OnPropertyChanged("LanguageId")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _longDateFormat As String
    Public Overridable Property LongDateFormat() As String
        Get
            ' The format is held as a plain string, and nothing here checks that it is a valid
            ' date pattern, so a bad pattern shows up only where it is used. Passing Nothing or
            ' String.Empty to Date.ToString falls back to the general "G" format.
            Return _longDateFormat
        End Get
        Set(ByVal Value As String)
            If Me._longDateFormat Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._longDateFormat.Equals(Value) OrElse Value Is Nothing AndAlso Me._longDateFormat IsNot Nothing Then
                Me._longDateFormat = Value
                OnPropertyChanged("LongDateFormat")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _shortDateFormat As String
    Public Overridable Property ShortDateFormat() As String
        Get
            ' ShortDateFormat is independent of LongDateFormat. Setting one does not fill in or
            ' check the other.
            Return _shortDateFormat
        End Get
        Set(ByVal Value As String)
            If Me._shortDateFormat Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._shortDateFormat.Equals(Value) OrElse Value Is Nothing AndAlso Me._shortDateFormat IsNot Nothing Then
                Me._shortDateFormat = Value
                OnPropertyChanged("ShortDateFormat")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _timeZoneOffsetHours As Int32
    ''' <summary>
    ''' Int32 that defaults to Integer.MinValue. Code that applies it as an offset must test for
    ''' that value first. DateTime.AddHours(-2147483648) throws ArgumentOutOfRangeException, because
    ''' the result falls far outside the DateTime range.
    ''' </summary>
    Public Overridable Property TimeZoneOffsetHours() As Int32
        Get
            ' The offset holds whole hours only, so an offset such as 5.5 hours cannot be stored.
            ' A fractional value assigned through CInt is rounded to even first: CInt(5.5) gives
            ' 6, and CInt(4.5) gives 4.
            Return _timeZoneOffsetHours
        End Get
        Set(ByVal Value As Int32)
            If Me._timeZoneOffsetHours = Nothing AndAlso Value <> Nothing OrElse Me._timeZoneOffsetHours <> Value OrElse Me._timeZoneOffsetHours <> Nothing AndAlso Value = Nothing Then
                Me._timeZoneOffsetHours = Value
                OnPropertyChanged("TimeZoneOffsetHours")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _emergencyContact As String
    Public Overridable Property EmergencyContact() As String
        Get
            ' EmergencyContact, EmergencyRelationship, EmergencyPhone and EmergencyMobile are four
            ' independent strings. Nothing keeps them consistent, so clearing the contact name
            ' leaves the phone numbers in place.
            Return _emergencyContact
        End Get
        Set(ByVal Value As String)
            If Me._emergencyContact Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._emergencyContact.Equals(Value) OrElse Value Is Nothing AndAlso Me._emergencyContact IsNot Nothing Then
                Me._emergencyContact = Value
                OnPropertyChanged("EmergencyContact")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _emergencyRelationship As String
    Public Overridable Property EmergencyRelationship() As String
        Get
            Return _emergencyRelationship
        End Get
        Set(ByVal Value As String)
            If Me._emergencyRelationship Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._emergencyRelationship.Equals(Value) OrElse Value Is Nothing AndAlso Me._emergencyRelationship IsNot Nothing Then
                Me._emergencyRelationship = Value
                OnPropertyChanged("EmergencyRelationship")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _emergencyPhone As String
    Public Overridable Property EmergencyPhone() As String
        Get
            Return _emergencyPhone
        End Get
        Set(ByVal Value As String)
            If Me._emergencyPhone Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._emergencyPhone.Equals(Value) OrElse Value Is Nothing AndAlso Me._emergencyPhone IsNot Nothing Then
                Me._emergencyPhone = Value
                OnPropertyChanged("EmergencyPhone")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _emergencyMobile As String
    Public Overridable Property EmergencyMobile() As String
        Get
            Return _emergencyMobile
        End Get
        Set(ByVal Value As String)
            If Me._emergencyMobile Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._emergencyMobile.Equals(Value) OrElse Value Is Nothing AndAlso Me._emergencyMobile IsNot Nothing Then
                Me._emergencyMobile = Value
                OnPropertyChanged("EmergencyMobile")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _cultureID As Int64
    Public Overridable Property CultureID() As Int64
        Get
            ' CultureID is Int64 with the Long.MinValue default. It is not linked to LanguageId,
            ' and setting one leaves the other unchanged.
            Return _cultureID
        End Get
        Set(ByVal Value As Int64)
            If Me._cultureID = Nothing AndAlso Value <> Nothing OrElse Me._cultureID <> Value OrElse Me._cultureID <> Nothing AndAlso Value = Nothing Then
                Me._cultureID = Value
                OnPropertyChanged("CultureID")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _webSiteID As Int32
    ''' <summary>
    ''' Int32, defaulting to Integer.MinValue like LanguageId.
    ''' </summary>
    Public Overridable Property WebSiteID() As Int32
        Get
            ' An unset check here must use Integer.MinValue (-2147483648), not Long.MinValue
            ' (-9223372036854775808). The two sentinels differ, so comparing against the Int64 one
            ' never matches.
            Return _webSiteID
        End Get
        Set(ByVal Value As Int32)
            If Me._webSiteID = Nothing AndAlso Value <> Nothing OrElse Me._webSiteID <> Value OrElse Me._webSiteID <> Nothing AndAlso Value = Nothing Then
                Me._webSiteID = Value
                OnPropertyChanged("WebSiteID")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _skinId As Int16
    ''' <summary>
    ''' Int16, defaulting to Int16.MinValue (-32768). Widening it to Int32 keeps -32768, so a check
    ''' against Integer.MinValue will not recognise the default.
    ''' </summary>
    Public Overridable Property SkinId() As Int16
        Get
            ' Values above 32767 do not fit in Int16. CShort(40000) throws OverflowException in
            ' the caller before this setter is reached.
            Return _skinId
        End Get
        Set(ByVal Value As Int16)
            If Me._skinId = Nothing AndAlso Value <> Nothing OrElse Me._skinId <> Value OrElse Me._skinId <> Nothing AndAlso Value = Nothing Then
                Me._skinId = Value
                OnPropertyChanged("SkinId")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _labourAgeCategoryId As Int32
    ''' <summary>
    ''' Int32, defaulting to Integer.MinValue.
    ''' </summary>
    Public Overridable Property LabourAgeCategoryId() As Int32
        Get
            ' LabourAgeCategoryId follows the same Int32 rules as LanguageId, including the
            ' Integer.MinValue default from the reader and dictionary constructors.
            Return _labourAgeCategoryId
        End Get
        Set(ByVal Value As Int32)
            If Me._labourAgeCategoryId = Nothing AndAlso Value <> Nothing OrElse Me._labourAgeCategoryId <> Value OrElse Me._labourAgeCategoryId <> Nothing AndAlso Value = Nothing Then
                Me._labourAgeCategoryId = Value
                OnPropertyChanged("LabourAgeCategoryId")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _payAllBreaks As Boolean
    ''' <summary>
    ''' Boolean, defaulting to False. The setter fires only on an actual flip, as with
    ''' IsSplashHidden.
    ''' </summary>
    Public Overridable Property PayAllBreaks() As Boolean
        Get
            ' Trace on a fresh instance: setting True fires, setting True again does not, and
            ' setting False then fires once more.
            Return _payAllBreaks
        End Get
        Set(ByVal Value As Boolean)
            If Me._payAllBreaks = Nothing AndAlso Value <> Nothing OrElse Me._payAllBreaks <> Value OrElse Me._payAllBreaks <> Nothing AndAlso Value = Nothing Then
                Me._payAllBreaks = Value
                OnPropertyChanged("PayAllBreaks")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _entityUserList As EntityUserList
    ''' <summary>
    ''' Holds a reference; the setter stores the object it is given, so the caller and this record
    ''' share one list. The reader constructor never fills it, and the dictionary constructor and
    ''' Empty default it to Nothing.
    ''' </summary>
    Public Overridable Property EntityUserList() As EntityUserList
        Get
            ' The getter returns the stored reference. A caller that adds to or removes from the
            ' returned list changes this record's list without a setter call and without a
            ' notification.
            Return _entityUserList
        End Get
        Set(ByVal Value As EntityUserList)
            ' Change detection uses EntityUserList's own Equals, so what counts as a change
            ' depends on that type. The first clause must stay ahead of the second so that Equals
            ' is never called on a Nothing field.
            If Me._entityUserList Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._entityUserList.Equals(Value) OrElse Value Is Nothing AndAlso Me._entityUserList IsNot Nothing Then
                ' The stored reference is shared with whoever passed it in. Changes that caller
                ' later makes inside the list are seen here, with no notification and no reset of
                ' Items.
                Me._entityUserList = Value
                OnPropertyChanged("EntityUserList")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _pOSClockId As String
    Public Overridable Property POSClockId() As String
        Get
            Return _pOSClockId
        End Get
        Set(ByVal Value As String)
            If Me._pOSClockId Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._pOSClockId.Equals(Value) OrElse Value Is Nothing AndAlso Me._pOSClockId IsNot Nothing Then
                Me._pOSClockId = Value
                OnPropertyChanged("POSClockId")
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _ownerEmployeeNumber As String
    Public Overridable Property OwnerEmployeeNumber() As String
        Get
            ' OwnerEmployeeNumber is text like EmployeeNumber. Nothing in this class checks it
            ' against another record's number.
            Return _ownerEmployeeNumber
        End Get
        Set(ByVal Value As String)
            If Me._ownerEmployeeNumber Is Nothing AndAlso Value IsNot Nothing OrElse Value IsNot Nothing AndAlso Not Me._ownerEmployeeNumber.Equals(Value) OrElse Value Is Nothing AndAlso Me._ownerEmployeeNumber IsNot Nothing Then
                Me._ownerEmployeeNumber = Value
                OnPropertyChanged("OwnerEmployeeNumber")
                _items = Nothing
            End If
        End Set
    End Property

#End Region

#Region " Constructors"

    ''' <summary>
    ''' Leaves every field at its CLR default (0, False, Nothing and 1/1/0001), not at the MinValue
    ''' and DATETIME_NULL defaults used by the other constructors and Empty. A public parameterless
    ''' constructor is also what XmlSerializer needs to rebuild the object.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Assigns fields directly, so no property-change notifications are raised. _items is not
    ''' cleared, but it is still Nothing at this point. Every argument is positional, so adding or
    ''' reordering a property means changing every caller in step.
    ''' </summary>
    Public Sub New(ByVal userID As Int64, ByVal userName As String, ByVal userPassword As String, ByVal entityID As Int64, ByVal entityTypeID As Int64, ByVal title As String, ByVal firstName As String, ByVal middleName As String, ByVal lastName As String, ByVal address1 As String, ByVal address2 As String, ByVal city As String, ByVal state As String, ByVal postCode As String, ByVal country As String, ByVal telephone As String, ByVal fax As String, ByVal mailAddress1 As String, ByVal mailAddress2 As String, ByVal mailCity As String, ByVal mailState As String, ByVal mailPostCode As String, ByVal mailCountry As String, ByVal jobTitle As Int64, ByVal rank As String, ByVal status As String, ByVal user_Email As String, ByVal mobile As String, ByVal dateOfBirth As Date, ByVal iDNumber As String, ByVal employeeID As Int64, ByVal pOSIDName As String, ByVal isSplashHidden As Boolean, ByVal pOSPswd As String, ByVal [since] As Date, ByVal [type] As String, ByVal divisionID As Int64, ByVal departmentID As Int64, ByVal jobTitleID As Int64, ByVal teamID As Int64, ByVal employeeNumber As String, ByVal languageId As Int32, ByVal longDateFormat As String, ByVal shortDateFormat As String, ByVal timeZoneOffsetHours As Int32, ByVal emergencyContact As String, ByVal emergencyRelationship As String, ByVal emergencyPhone As String, ByVal emergencyMobile As String, ByVal cultureID As Int64, ByVal webSiteID As Int32, ByVal skinId As Int16, ByVal labourAgeCategoryId As Int32, ByVal payAllBreaks As Boolean, ByVal entityUserList As EntityUserList, ByVal pOSClockId As String, ByVal ownerEmployeeNumber As String)
        ' Values are taken exactly as given, with none of the MinValue or DATETIME_NULL defaults
        ' applied. Passing Nothing for a string stores Nothing, and passing 0 for an Int64 stores
        ' 0.
        Me._userID = userID
        Me._userName = userName
        Me._userPassword = userPassword
        Me._entityID = entityID
        Me._entityTypeID = entityTypeID
        Me._title = title
        Me._firstName = firstName
        Me._middleName = middleName
        Me._lastName = lastName
        Me._address1 = address1
        Me._address2 = address2
        Me._city = city
        Me._state = state
        Me._postCode = postCode
        Me._country = country
        Me._telephone = telephone
        Me._fax = fax
        Me._mailAddress1 = mailAddress1
        Me._mailAddress2 = mailAddress2
        Me._mailCity = mailCity
        Me._mailState = mailState
        Me._mailPostCode = mailPostCode
        Me._mailCountry = mailCountry
        Me._jobTitle = jobTitle
        Me._rank = rank
        Me._status = status
        Me._user_Email = user_Email
        Me._mobile = mobile
        ' dateOfBirth is stored as passed. A caller that wants the other constructors' "no date"
        ' convention must pass MxConstants.DATETIME_NULL itself.
        Me._dateOfBirth = dateOfBirth
        Me._iDNumber = iDNumber
        Me._employeeID = employeeID
        Me._pOSIDName = pOSIDName
        Me._isSplashHidden = isSplashHidden
        Me._pOSPswd = pOSPswd
        Me._since = [since]
        Me._type = [type]
        Me._divisionID = divisionID
        Me._departmentID = departmentID
        Me._jobTitleID = jobTitleID
        Me._teamID = teamID
        Me._employeeNumber = employeeNumber
        Me._languageId = languageId
        Me._longDateFormat = longDateFormat
        Me._shortDateFormat = shortDateFormat
        Me._timeZoneOffsetHours = timeZoneOffsetHours
        Me._emergencyContact = emergencyContact
        Me._emergencyRelationship = emergencyRelationship
        Me._emergencyPhone = emergencyPhone
        Me._emergencyMobile = emergencyMobile
        Me._cultureID = cultureID
        Me._webSiteID = webSiteID
        ' skinId arrives already as Int16, so any narrowing happened in the caller. An
        ' out-of-range value fails in the caller's conversion, not here.
        Me._skinId = skinId
        Me._labourAgeCategoryId = labourAgeCategoryId
        Me._payAllBreaks = payAllBreaks
        ' Only the reference is stored, so this record and the caller share one EntityUserList
        ' instance from the start.
        Me._entityUserList = entityUserList
        Me._pOSClockId = pOSClockId
        Me._ownerEmployeeNumber = ownerEmployeeNumber
    End Sub

    ''' <summary>
    ''' Builds the record from the reader's current row by column name. Each column's default is
    ''' passed as the last argument to the helper.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        ' Column names match the property names, so a renamed property needs its column string
        ' changed here as well.
        Me._userID = MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "UserID", Long.MinValue)
        ' The constructor never calls Read, so the caller must already have moved the reader onto
        ' a row. Every field comes from that one current row.
        Me._userName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "UserName", Nothing)
        Me._userPassword = MxDataUtility.TryGetValueFromReader(Of String)(reader, "UserPassword", Nothing)
        Me._entityID = MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "EntityID", Long.MinValue)
        Me._entityTypeID = MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "EntityTypeID", Long.MinValue)
        Me._title = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Title", Nothing)
        Me._firstName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "FirstName", Nothing)
        Me._middleName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "MiddleName", Nothing)
        Me._lastName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "LastName", Nothing)
        Me._address1 = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Address1", Nothing)
        Me._address2 = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Address2", Nothing)
        Me._city = MxDataUtility.TryGetValueFromReader(Of String)(reader, "City", Nothing)
        Me._state = MxDataUtility.TryGetValueFromReader(Of String)(reader, "State", Nothing)
        Me._postCode = MxDataUtility.TryGetValueFromReader(Of String)(reader, "PostCode", Nothing)
        Me._country = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Country", Nothing)
        Me._telephone = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Telephone", Nothing)
        Me._fax = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Fax", Nothing)
        Me._mailAddress1 = MxDataUtility.TryGetValueFromReader(Of String)(reader, "MailAddress1", Nothing)
        Me._mailAddress2 = MxDataUtility.TryGetValueFromReader(Of String)(reader, "MailAddress2", Nothing)
        Me._mailCity = MxDataUtility.TryGetValueFromReader(Of String)(reader, "MailCity", Nothing)
        Me._mailState = MxDataUtility.TryGetValueFromReader(Of String)(reader, "MailState", Nothing)
        Me._mailPostCode = MxDataUtility.TryGetValueFromReader(Of String)(reader, "MailPostCode", Nothing)
        Me._mailCountry = MxDataUtility.TryGetValueFromReader(Of String)(reader, "MailCountry", Nothing)
        Me._jobTitle = MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "JobTitle", Long.MinValue)
        Me._rank = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Rank", Nothing)
        Me._status = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Status", Nothing)
        ' The column name keeps the underscore, matching the property name exactly.
        Me._user_Email = MxDataUtility.TryGetValueFromReader(Of String)(reader, "User_Email", Nothing)
        Me._mobile = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Mobile", Nothing)
        ' Uses the same DATETIME_NULL default as Empty, so a date read with its default compares
        ' equal to Empty's.
        Me._dateOfBirth = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "DateOfBirth", MxConstants.DATETIME_NULL)
        Me._iDNumber = MxDataUtility.TryGetValueFromReader(Of String)(reader, "IDNumber", Nothing)
        Me._employeeID = MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "EmployeeID", Long.MinValue)
        Me._pOSIDName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "POSIDName", Nothing)
        ' Booleans default to False, so a row without this value reads the same as one that holds
        ' False.
        Me._isSplashHidden = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "IsSplashHidden", False)
        Me._pOSPswd = MxDataUtility.TryGetValueFromReader(Of String)(reader, "POSPswd", Nothing)
        Me._since = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "Since", MxConstants.DATETIME_NULL)
        Me._type = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Type", Nothing)
        Me._divisionID = MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "DivisionID", Long.MinValue)
        Me._departmentID = MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "DepartmentID", Long.MinValue)
        Me._jobTitleID = MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "JobTitleID", Long.MinValue)
        Me._teamID = MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "TeamID", Long.MinValue)
        Me._employeeNumber = MxDataUtility.TryGetValueFromReader(Of String)(reader, "EmployeeNumber", Nothing)
        Me._languageId = MxDataUtility.TryGetValueFromReader(Of Int32)(reader, "LanguageId", Integer.MinValue)
        Me._longDateFormat = MxDataUtility.TryGetValueFromReader(Of String)(reader, "LongDateFormat", Nothing)
        Me._shortDateFormat = MxDataUtility.TryGetValueFromReader(Of String)(reader, "ShortDateFormat", Nothing)
        ' This field gets Integer.MinValue when the helper falls back to its default. The property
        ' summary's warning about applying it as an offset then applies to every record read this
        ' way.
        Me._timeZoneOffsetHours = MxDataUtility.TryGetValueFromReader(Of Int32)(reader, "TimeZoneOffsetHours", Integer.MinValue)
        Me._emergencyContact = MxDataUtility.TryGetValueFromReader(Of String)(reader, "EmergencyContact", Nothing)
        Me._emergencyRelationship = MxDataUtility.TryGetValueFromReader(Of String)(reader, "EmergencyRelationship", Nothing)
        Me._emergencyPhone = MxDataUtility.TryGetValueFromReader(Of String)(reader, "EmergencyPhone", Nothing)
        Me._emergencyMobile = MxDataUtility.TryGetValueFromReader(Of String)(reader, "EmergencyMobile", Nothing)
        Me._cultureID = MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "CultureID", Long.MinValue)
        Me._webSiteID = MxDataUtility.TryGetValueFromReader(Of Int32)(reader, "WebSiteID", Integer.MinValue)
        ' The type argument and the default share one type. SkinId pairs Int16 with
        ' Int16.MinValue, because Integer.MinValue would not fit Int16.
        Me._skinId = MxDataUtility.TryGetValueFromReader(Of Int16)(reader, "SkinId", Int16.MinValue)
        Me._labourAgeCategoryId = MxDataUtility.TryGetValueFromReader(Of Int32)(reader, "LabourAgeCategoryId", Integer.MinValue)
        ' EntityUserList is not read from the reader, so a record built here always has it as
        ' Nothing. ReaderPropertyInformation leaves it out to match.
        Me._payAllBreaks = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "PayAllBreaks", False)
        Me._pOSClockId = MxDataUtility.TryGetValueFromReader(Of String)(reader, "POSClockId", Nothing)
        Me._ownerEmployeeNumber = MxDataUtility.TryGetValueFromReader(Of String)(reader, "OwnerEmployeeNumber", Nothing)
        ' The reader is closed only after every column has been read. A caller that loops over
        ' several rows must pass False, or the next Read fails on the closed reader.
        If closeAfterRead Then reader.Close()
    End Sub

    ''' <summary>
    ''' Same keys as the reader constructor, but missing strings default to String.Empty rather than
    ''' Nothing. A record built from a dictionary is therefore not field-for-field equal to one
    ''' built from a reader with the same gaps.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        ' Fields are assigned directly, so, as in the reader constructor, no notifications are
        ' raised and _items stays Nothing. IDictionary without type arguments is the non-generic
        ' interface, so values arrive as Object, and each helper call's type argument states the
        ' type expected.
        Me._userID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "UserID", Long.MinValue)
        ' Trace: a dictionary with no UserName leaves String.Empty here. Setting UserName to
        ' Nothing later then fires through the third clause of the setter.
        Me._userName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "UserName", String.Empty)
        Me._userPassword = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "UserPassword", String.Empty)
        Me._entityID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "EntityID", Long.MinValue)
        Me._entityTypeID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "EntityTypeID", Long.MinValue)
        Me._title = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Title", String.Empty)
        Me._firstName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "FirstName", String.Empty)
        Me._middleName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "MiddleName", String.Empty)
        Me._lastName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "LastName", String.Empty)
        Me._address1 = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Address1", String.Empty)
        Me._address2 = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Address2", String.Empty)
        Me._city = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "City", String.Empty)
        Me._state = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "State", String.Empty)
        Me._postCode = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "PostCode", String.Empty)
        Me._country = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Country", String.Empty)
        Me._telephone = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Telephone", String.Empty)
        Me._fax = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Fax", String.Empty)
        Me._mailAddress1 = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "MailAddress1", String.Empty)
        Me._mailAddress2 = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "MailAddress2", String.Empty)
        Me._mailCity = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "MailCity", String.Empty)
        Me._mailState = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "MailState", String.Empty)
        Me._mailPostCode = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "MailPostCode", String.Empty)
        Me._mailCountry = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "MailCountry", String.Empty)
        Me._jobTitle = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "JobTitle", Long.MinValue)
        Me._rank = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Rank", String.Empty)
        Me._status = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Status", String.Empty)
        Me._user_Email = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "User_Email", String.Empty)
        Me._mobile = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Mobile", String.Empty)
        ' The date default matches the reader constructor, so the two paths agree on dates even
        ' though they differ on strings.
        Me._dateOfBirth = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "DateOfBirth", MxConstants.DATETIME_NULL)
        Me._iDNumber = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "IDNumber", String.Empty)
        Me._employeeID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "EmployeeID", Long.MinValue)
        Me._pOSIDName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "POSIDName", String.Empty)
        ' A missing IsSplashHidden reads as False, the same value that an explicit False entry
        ' gives.
        Me._isSplashHidden = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "IsSplashHidden", False)
        Me._pOSPswd = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "POSPswd", String.Empty)
        Me._since = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "Since", MxConstants.DATETIME_NULL)
        Me._type = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Type", String.Empty)
        Me._divisionID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "DivisionID", Long.MinValue)
        Me._departmentID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "DepartmentID", Long.MinValue)
        Me._jobTitleID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "JobTitleID", Long.MinValue)
        Me._teamID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "TeamID", Long.MinValue)
        Me._employeeNumber = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "EmployeeNumber", String.Empty)
        Me._languageId = MxDataUtility.TryGetValueFromDictionary(Of Int32)(dictionary, "LanguageId", Integer.MinValue)
        Me._longDateFormat = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "LongDateFormat", String.Empty)
        Me._shortDateFormat = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "ShortDateFormat", String.Empty)
        Me._timeZoneOffsetHours = MxDataUtility.TryGetValueFromDictionary(Of Int32)(dictionary, "TimeZoneOffsetHours", Integer.MinValue)
        Me._emergencyContact = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "EmergencyContact", String.Empty)
        Me._emergencyRelationship = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "EmergencyRelationship", String.Empty)
        Me._emergencyPhone = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "EmergencyPhone", String.Empty)
        Me._emergencyMobile = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "EmergencyMobile", String.Empty)
        Me._cultureID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "CultureID", Long.MinValue)
        Me._webSiteID = MxDataUtility.TryGetValueFromDictionary(Of Int32)(dictionary, "WebSiteID", Integer.MinValue)
        Me._skinId = MxDataUtility.TryGetValueFromDictionary(Of Int16)(dictionary, "SkinId", Int16.MinValue)
        Me._labourAgeCategoryId = MxDataUtility.TryGetValueFromDictionary(Of Int32)(dictionary, "LabourAgeCategoryId", Integer.MinValue)
        Me._payAllBreaks = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "PayAllBreaks", False)
        ' Unlike the reader constructor, this one does take EntityUserList, keyed by the property
        ' name.
        Me._entityUserList = MxDataUtility.TryGetValueFromDictionary(Of EntityUserList)(dictionary, "EntityUserList", Nothing)
        Me._pOSClockId = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "POSClockId", String.Empty)
        ' The dictionary is only read; no entry is added, removed or changed.
        Me._ownerEmployeeNumber = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "OwnerEmployeeNumber", String.Empty)
    End Sub

    ''' <summary>
    ''' Copies through the property setters rather than the fields. Each value that differs from the
    ''' CLR default therefore raises OnPropertyChanged during construction, while values equal to it
    ''' (0, False, Nothing, 1/1/0001) raise nothing. A Nothing source throws NullReferenceException
    ''' on the first line.
    ''' </summary>
    Public Sub New(ByVal source As Employee)
        ' The setters are Overridable, so a derived class's overrides run here, before that
        ' class's own constructor body. At that point the derived class's fields still hold their
        ' defaults.
        Me.UserID = source.UserID
        ' Trace for a dictionary-built source: its UserName is String.Empty and this field starts
        ' as Nothing. The first clause fires, raising a notification even though the copied text
        ' is empty.
        Me.UserName = source.UserName
        Me.UserPassword = source.UserPassword
        Me.EntityID = source.EntityID
        Me.EntityTypeID = source.EntityTypeID
        Me.Title = source.Title
        Me.FirstName = source.FirstName
        Me.MiddleName = source.MiddleName
        Me.LastName = source.LastName
        Me.Address1 = source.Address1
        Me.Address2 = source.Address2
        Me.City = source.City
        Me.State = source.State
        Me.PostCode = source.PostCode
        Me.Country = source.Country
        Me.Telephone = source.Telephone
        Me.Fax = source.Fax
        Me.MailAddress1 = source.MailAddress1
        Me.MailAddress2 = source.MailAddress2
        Me.MailCity = source.MailCity
        Me.MailState = source.MailState
        Me.MailPostCode = source.MailPostCode
        Me.MailCountry = source.MailCountry
        ' Trace for a reader-built source with no JobTitle: Long.MinValue is copied onto 0, so
        ' this line raises a notification.
        Me.JobTitle = source.JobTitle
        Me.Rank = source.Rank
        Me.Status = source.Status
        Me.User_Email = source.User_Email
        Me.Mobile = source.Mobile
        ' The copy fires only if the source date differs from 1/1/0001. A source holding
        ' DATETIME_NULL fires here only if DATETIME_NULL itself is not 1/1/0001.
        Me.DateOfBirth = source.DateOfBirth
        Me.IDNumber = source.IDNumber
        Me.EmployeeID = source.EmployeeID
        Me.POSIDName = source.POSIDName
        Me.IsSplashHidden = source.IsSplashHidden
        Me.POSPswd = source.POSPswd
        Me.Since = source.Since
        Me.Type = source.Type
        Me.DivisionID = source.DivisionID
        Me.DepartmentID = source.DepartmentID
        Me.JobTitleID = source.JobTitleID
        Me.TeamID = source.TeamID
        Me.EmployeeNumber = source.EmployeeNumber
        Me.LanguageId = source.LanguageId
        Me.LongDateFormat = source.LongDateFormat
        Me.ShortDateFormat = source.ShortDateFormat
        Me.TimeZoneOffsetHours = source.TimeZoneOffsetHours
        Me.EmergencyContact = source.EmergencyContact
        Me.EmergencyRelationship = source.EmergencyRelationship
        Me.EmergencyPhone = source.EmergencyPhone
        Me.EmergencyMobile = source.EmergencyMobile
        Me.CultureID = source.CultureID
        Me.WebSiteID = source.WebSiteID
        Me.SkinId = source.SkinId
        Me.LabourAgeCategoryId = source.LabourAgeCategoryId
        ' A source with PayAllBreaks False copies silently, since the new field is already False,
        ' while True raises one notification.
        Me.PayAllBreaks = source.PayAllBreaks
        ' Only the reference is copied, so the new record and the source share the same
        ' EntityUserList instance.
        Me.EntityUserList = source.EntityUserList
        Me.POSClockId = source.POSClockId
        ' After the last setter _items is Nothing, so the first Items read on the copy builds the
        ' dictionary from the copied fields.
        Me.OwnerEmployeeNumber = source.OwnerEmployeeNumber
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Cache behind Items. It is Nothing until the first read, and every setter resets it to
    ''' Nothing.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)
    ''' <summary>
    ''' Kept out of XML serialization, since it only mirrors the serialized properties.
    ''' </summary>
    <XmlIgnore()>
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            ' Rebuilt only when a setter or a fresh instance has left it Nothing. Otherwise the
            ' same dictionary is returned, so a caller that edits it changes what later readers
            ' see until the next setter call.
            If IsNothing(_items) = True Then
                ' A Dictionary(Of String, Object) built without a comparer uses case-sensitive
                ' ordinal keys. Items("userid") therefore throws KeyNotFoundException, and only
                ' the exact names below work.
                _items = New Dictionary(Of String, Object)
                ' Keys are the property names, and Add throws on a duplicate, so each name may
                ' appear only once. Value-type fields are boxed as they are at build time; later
                ' changes reach Items only through the setters clearing the cache.
                _items.Add("UserID", Me._userID)
                _items.Add("UserName", Me._userName)
                _items.Add("UserPassword", Me._userPassword)
                _items.Add("EntityID", Me._entityID)
                _items.Add("EntityTypeID", Me._entityTypeID)
                _items.Add("Title", Me._title)
                _items.Add("FirstName", Me._firstName)
                _items.Add("MiddleName", Me._middleName)
                _items.Add("LastName", Me._lastName)
                _items.Add("Address1", Me._address1)
                _items.Add("Address2", Me._address2)
                _items.Add("City", Me._city)
                _items.Add("State", Me._state)
                _items.Add("PostCode", Me._postCode)
                _items.Add("Country", Me._country)
                _items.Add("Telephone", Me._telephone)
                _items.Add("Fax", Me._fax)
                _items.Add("MailAddress1", Me._mailAddress1)
                _items.Add("MailAddress2", Me._mailAddress2)
                _items.Add("MailCity", Me._mailCity)
                _items.Add("MailState", Me._mailState)
                _items.Add("MailPostCode", Me._mailPostCode)
                _items.Add("MailCountry", Me._mailCountry)
                _items.Add("JobTitle", Me._jobTitle)
                _items.Add("Rank", Me._rank)
                _items.Add("Status", Me._status)
                _items.Add("User_Email", Me._user_Email)
                _items.Add("Mobile", Me._mobile)
                ' The date is boxed as Date, so reading it back needs
                ' DirectCast(Items("DateOfBirth"), Date) or CDate.
                _items.Add("DateOfBirth", Me._dateOfBirth)
                _items.Add("IDNumber", Me._iDNumber)
                _items.Add("EmployeeID", Me._employeeID)
                _items.Add("POSIDName", Me._pOSIDName)
                _items.Add("IsSplashHidden", Me._isSplashHidden)
                _items.Add("POSPswd", Me._pOSPswd)
                _items.Add("Since", Me._since)
                _items.Add("Type", Me._type)
                _items.Add("DivisionID", Me._divisionID)
                _items.Add("DepartmentID", Me._departmentID)
                _items.Add("JobTitleID", Me._jobTitleID)
                _items.Add("TeamID", Me._teamID)
                _items.Add("EmployeeNumber", Me._employeeNumber)
                ' LanguageId is boxed as Integer. DirectCast(Items("LanguageId"), Long) throws
                ' InvalidCastException, because unboxing needs the exact type. CLng converts it
                ' instead.
                _items.Add("LanguageId", Me._languageId)
                _items.Add("LongDateFormat", Me._longDateFormat)
                _items.Add("ShortDateFormat", Me._shortDateFormat)
                _items.Add("TimeZoneOffsetHours", Me._timeZoneOffsetHours)
                _items.Add("EmergencyContact", Me._emergencyContact)
                _items.Add("EmergencyRelationship", Me._emergencyRelationship)
                _items.Add("EmergencyPhone", Me._emergencyPhone)
                _items.Add("EmergencyMobile", Me._emergencyMobile)
                _items.Add("CultureID", Me._cultureID)
                _items.Add("WebSiteID", Me._webSiteID)
                ' SkinId is boxed as Short, so DirectCast to Integer fails in the same way. CType
                ' or CShort must be used to read it.
                _items.Add("SkinId", Me._skinId)
                _items.Add("LabourAgeCategoryId", Me._labourAgeCategoryId)
                _items.Add("PayAllBreaks", Me._payAllBreaks)
                ' Stores the list reference itself, so changes made inside that list show through
                ' Items without a rebuild.
                _items.Add("EntityUserList", Me._entityUserList)
                _items.Add("POSClockId", Me._pOSClockId)
                ' The last entry brings the dictionary to 57 keys, the same names that
                ' PropertyInformation lists.
                _items.Add("OwnerEmployeeNumber", Me._ownerEmployeeNumber)
            End If
            ' The same instance is returned until a setter clears it. Two reads with no setter
            ' call in between give one shared dictionary.
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' Shared backing field for Empty, created on the first read of Empty.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private Shared _empty As Employee
    ''' <summary>
    ''' Returns the same shared instance on every call. Setting a property on it changes it for
    ''' every caller that uses Empty.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As Employee
        Get
            ' Built through the setters, so creating it raises OnPropertyChanged for every field
            ' moved off its CLR default. An example is UserID going from 0 to Long.MinValue.
            If IsNothing(_empty) = True Then
                ' New Employee leaves every field at its CLR default. Each following setter
                ' therefore compares against 0, False, Nothing or 1/1/0001.
                _empty = New Employee
                With _empty
                    ' These values mirror the defaults of the dictionary constructor field for
                    ' field. Keep the two in step when a property is added.
                    .UserID = Long.MinValue
                    ' Nothing to String.Empty is a change under the String rule, so each
                    ' String.Empty line here raises a notification on the new shared instance.
                    .UserName = String.Empty
                    .UserPassword = String.Empty
                    .EntityID = Long.MinValue
                    .EntityTypeID = Long.MinValue
                    .Title = String.Empty
                    .FirstName = String.Empty
                    .MiddleName = String.Empty
                    .LastName = String.Empty
                    .Address1 = String.Empty
                    .Address2 = String.Empty
                    .City = String.Empty
                    .State = String.Empty
                    .PostCode = String.Empty
                    .Country = String.Empty
                    .Telephone = String.Empty
                    .Fax = String.Empty
                    .MailAddress1 = String.Empty
                    .MailAddress2 = String.Empty
                    .MailCity = String.Empty
                    .MailState = String.Empty
                    .MailPostCode = String.Empty
                    .MailCountry = String.Empty
                    .JobTitle = Long.MinValue
                    .Rank = String.Empty
                    .Status = String.Empty
                    .User_Email = String.Empty
                    .Mobile = String.Empty
                    ' This line raises a notification only if DATETIME_NULL differs from 1/1/0001,
                    ' the value the fresh instance holds.
                    .DateOfBirth = MxConstants.DATETIME_NULL
                    .IDNumber = String.Empty
                    .EmployeeID = Long.MinValue
                    .POSIDName = String.Empty
                    ' False on a fresh instance is no change, so this line raises nothing. The
                    ' same holds for PayAllBreaks below.
                    .IsSplashHidden = False
                    .POSPswd = String.Empty
                    .Since = MxConstants.DATETIME_NULL
                    .Type = String.Empty
                    .DivisionID = Long.MinValue
                    .DepartmentID = Long.MinValue
                    .JobTitleID = Long.MinValue
                    .TeamID = Long.MinValue
                    .EmployeeNumber = String.Empty
                    .LanguageId = Integer.MinValue
                    .LongDateFormat = String.Empty
                    .ShortDateFormat = String.Empty
                    .TimeZoneOffsetHours = Integer.MinValue
                    .EmergencyContact = String.Empty
                    .EmergencyRelationship = String.Empty
                    .EmergencyPhone = String.Empty
                    .EmergencyMobile = String.Empty
                    .CultureID = Long.MinValue
                    .WebSiteID = Integer.MinValue
                    .SkinId = Int16.MinValue
                    .LabourAgeCategoryId = Integer.MinValue
                    .PayAllBreaks = False
                    ' Setting Nothing on a fresh instance is no change, so no notification is
                    ' raised for this property.
                    .EntityUserList = Nothing
                    .POSClockId = String.Empty
                    ' Each setter above cleared _items, so when the With block ends the shared
                    ' instance still has no cached dictionary. Its first Items read builds one
                    ' from these defaults.
                    .OwnerEmployeeNumber = String.Empty
                End With
            End If
            ' Every caller receives this one object. A value changed through one caller's
            ' reference is what the next caller's Empty returns.
            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' Lists every public data property in declaration order. Type.GetProperty is case-sensitive
    ''' and returns Nothing for an unknown name, so renaming a property without updating its string
    ''' here puts Nothing into the collection.
    ''' </summary>
    Public Shared Function PropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        ' A new collection is made on each call, so a caller may add to or remove from it without
        ' affecting later calls.
        Dim _returnValue As New RENVATEC.Utilities.PropertyInfoCollection
        ' GetType(Employee) is fixed at compile time, so the lookups always run against Employee.
        ' A property declared only in a subclass is never listed.
        With GetType(Employee)
            ' GetProperty(String) searches public instance and static members by exact name, so
            ' "UserID" resolves to the Overridable property declared above.
            _returnValue.Add(.GetProperty("UserID"))
            _returnValue.Add(.GetProperty("UserName"))
            _returnValue.Add(.GetProperty("UserPassword"))
            _returnValue.Add(.GetProperty("EntityID"))
            _returnValue.Add(.GetProperty("EntityTypeID"))
            _returnValue.Add(.GetProperty("Title"))
            _returnValue.Add(.GetProperty("FirstName"))
            _returnValue.Add(.GetProperty("MiddleName"))
            _returnValue.Add(.GetProperty("LastName"))
            _returnValue.Add(.GetProperty("Address1"))
            _returnValue.Add(.GetProperty("Address2"))
            _returnValue.Add(.GetProperty("City"))
            _returnValue.Add(.GetProperty("State"))
            _returnValue.Add(.GetProperty("PostCode"))
            _returnValue.Add(.GetProperty("Country"))
            _returnValue.Add(.GetProperty("Telephone"))
            _returnValue.Add(.GetProperty("Fax"))
            _returnValue.Add(.GetProperty("MailAddress1"))
            _returnValue.Add(.GetProperty("MailAddress2"))
            _returnValue.Add(.GetProperty("MailCity"))
            _returnValue.Add(.GetProperty("MailState"))
            _returnValue.Add(.GetProperty("MailPostCode"))
            _returnValue.Add(.GetProperty("MailCountry"))
            _returnValue.Add(.GetProperty("JobTitle"))
            _returnValue.Add(.GetProperty("Rank"))
            _returnValue.Add(.GetProperty("Status"))
            _returnValue.Add(.GetProperty("User_Email"))
            _returnValue.Add(.GetProperty("Mobile"))
            _returnValue.Add(.GetProperty("DateOfBirth"))
            _returnValue.Add(.GetProperty("IDNumber"))
            _returnValue.Add(.GetProperty("EmployeeID"))
            _returnValue.Add(.GetProperty("POSIDName"))
            _returnValue.Add(.GetProperty("IsSplashHidden"))
            _returnValue.Add(.GetProperty("POSPswd"))
            _returnValue.Add(.GetProperty("Since"))
            _returnValue.Add(.GetProperty("Type"))
            _returnValue.Add(.GetProperty("DivisionID"))
            _returnValue.Add(.GetProperty("DepartmentID"))
            _returnValue.Add(.GetProperty("JobTitleID"))
            _returnValue.Add(.GetProperty("TeamID"))
            _returnValue.Add(.GetProperty("EmployeeNumber"))
            _returnValue.Add(.GetProperty("LanguageId"))
            _returnValue.Add(.GetProperty("LongDateFormat"))
            _returnValue.Add(.GetProperty("ShortDateFormat"))
            _returnValue.Add(.GetProperty("TimeZoneOffsetHours"))
            _returnValue.Add(.GetProperty("EmergencyContact"))
            _returnValue.Add(.GetProperty("EmergencyRelationship"))
            _returnValue.Add(.GetProperty("EmergencyPhone"))
            _returnValue.Add(.GetProperty("EmergencyMobile"))
            _returnValue.Add(.GetProperty("CultureID"))
            _returnValue.Add(.GetProperty("WebSiteID"))
            _returnValue.Add(.GetProperty("SkinId"))
            _returnValue.Add(.GetProperty("LabourAgeCategoryId"))
            _returnValue.Add(.GetProperty("PayAllBreaks"))
            ' EntityUserList is listed here but not in ReaderPropertyInformation.
            _returnValue.Add(.GetProperty("EntityUserList"))
            _returnValue.Add(.GetProperty("POSClockId"))
            _returnValue.Add(.GetProperty("OwnerEmployeeNumber"))
        End With
        ' The collection holds 57 entries, in the same order as the property declarations.
        Return _returnValue
    End Function

    ''' <summary>
    ''' Same list as PropertyInformation, minus EntityUserList, matching the columns the reader
    ''' constructor actually reads. Add any new reader column here and in that constructor together.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        ' This list is built separately rather than derived from PropertyInformation, so the two
        ' lists must be edited in step by hand.
        Dim _returnValue As New RENVATEC.Utilities.PropertyInfoCollection
        With GetType(Employee)
            _returnValue.Add(.GetProperty("UserID"))
            _returnValue.Add(.GetProperty("UserName"))
            _returnValue.Add(.GetProperty("UserPassword"))
            _returnValue.Add(.GetProperty("EntityID"))
            _returnValue.Add(.GetProperty("EntityTypeID"))
            _returnValue.Add(.GetProperty("Title"))
            _returnValue.Add(.GetProperty("FirstName"))
            _returnValue.Add(.GetProperty("MiddleName"))
            _returnValue.Add(.GetProperty("LastName"))
            _returnValue.Add(.GetProperty("Address1"))
            _returnValue.Add(.GetProperty("Address2"))
            _returnValue.Add(.GetProperty("City"))
            _returnValue.Add(.GetProperty("State"))
            _returnValue.Add(.GetProperty("PostCode"))
            _returnValue.Add(.GetProperty("Country"))
            _returnValue.Add(.GetProperty("Telephone"))
            _returnValue.Add(.GetProperty("Fax"))
            _returnValue.Add(.GetProperty("MailAddress1"))
            _returnValue.Add(.GetProperty("MailAddress2"))
            _returnValue.Add(.GetProperty("MailCity"))
            _returnValue.Add(.GetProperty("MailState"))
            _returnValue.Add(.GetProperty("MailPostCode"))
            _returnValue.Add(.GetProperty("MailCountry"))
            _returnValue.Add(.GetProperty("JobTitle"))
            _returnValue.Add(.GetProperty("Rank"))
            _returnValue.Add(.GetProperty("Status"))
            _returnValue.Add(.GetProperty("User_Email"))
            _returnValue.Add(.GetProperty("Mobile"))
            _returnValue.Add(.GetProperty("DateOfBirth"))
            _returnValue.Add(.GetProperty("IDNumber"))
            _returnValue.Add(.GetProperty("EmployeeID"))
            _returnValue.Add(.GetProperty("POSIDName"))
            _returnValue.Add(.GetProperty("IsSplashHidden"))
            _returnValue.Add(.GetProperty("POSPswd"))
            _returnValue.Add(.GetProperty("Since"))
            _returnValue.Add(.GetProperty("Type"))
            _returnValue.Add(.GetProperty("DivisionID"))
            _returnValue.Add(.GetProperty("DepartmentID"))
            _returnValue.Add(.GetProperty("JobTitleID"))
            _returnValue.Add(.GetProperty("TeamID"))
            _returnValue.Add(.GetProperty("EmployeeNumber"))
            _returnValue.Add(.GetProperty("LanguageId"))
            _returnValue.Add(.GetProperty("LongDateFormat"))
            _returnValue.Add(.GetProperty("ShortDateFormat"))
            _returnValue.Add(.GetProperty("TimeZoneOffsetHours"))
            _returnValue.Add(.GetProperty("EmergencyContact"))
            _returnValue.Add(.GetProperty("EmergencyRelationship"))
            _returnValue.Add(.GetProperty("EmergencyPhone"))
            _returnValue.Add(.GetProperty("EmergencyMobile"))
            _returnValue.Add(.GetProperty("CultureID"))
            _returnValue.Add(.GetProperty("WebSiteID"))
            _returnValue.Add(.GetProperty("SkinId"))
            _returnValue.Add(.GetProperty("LabourAgeCategoryId"))
            _returnValue.Add(.GetProperty("PayAllBreaks"))
            _returnValue.Add(.GetProperty("POSClockId"))
            _returnValue.Add(.GetProperty("OwnerEmployeeNumber"))
        End With
        ' The collection holds 56 entries, one for each column the reader constructor reads.
        Return _returnValue
    End Function
#End Region

End Class
