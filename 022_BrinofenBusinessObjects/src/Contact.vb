' Holds one contact record, covering personal details, street and mailing addresses, and login and
' module fields, as an entity derived from EntityBase. Instances are filled from an IDataReader
' row, an IDictionary, another Contact or a full argument list, and all but the copy constructor
' write the backing fields directly, without change notifications. After construction, each of the
' 38 tracked properties calls OnPropertyChanged only when its value really changes, and also
' discards the cached Items dictionary so the next read rebuilds it from the fields. Empty
' supplies one shared sentinel instance, System builds a fresh service-account contact on each
' read, and PropertyInformation lists the tracked properties by reflection in field order.
Option Explicit On
Option Strict On

Imports Brinofen.Common.Domain
Imports Brinofen.Common.DataAccess
Imports RENVATEC.Utilities
Imports System.Reflection
Imports System.Diagnostics
Imports System.Xml.Serialization
Imports System.Threading

''' <summary>
''' Serializable makes binary serialization include every instance field, the _items cache and
''' _permission among them, so whatever those fields hold must itself be serializable for the object
''' to serialize.
''' </summary>
<Serializable()> _
Public Class Contact
    Inherits EntityBase
    ''' <summary>
    ''' Culture and Permission use plain backing fields outside the tracked set. Their setters call
    ''' no notification and keep the Items cache, they are left out of Items, PropertyInformation,
    ''' Empty and the copy constructor, and no constructor in this class assigns them.
    ''' </summary>
    Private _culture As String
    Private _permission As Permission
    Private _webSiteHost As String
    Private _skinId As Short

    ''' <summary>
    ''' These 38 backing fields are hidden from the debugger's variable windows, so a watched
    ''' Contact shows only its public properties. Each field corresponds to the property and to the
    ''' Items key of the same name.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _contactID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _contactName As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _title As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _firstName As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _middleName As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _lastName As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _address1 As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _address2 As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _city As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _state As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _postCode As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _country As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _telephone As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _fax As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _mailAddress1 As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _mailAddress2 As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _mailCity As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _mailState As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _mailPostCode As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _mailCountry As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _jobTitle As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _rank As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _status As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _user_Email As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _mobile As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _dateOfBirth As Date
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _iDNumber As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _moduleCode As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _roleCode As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _zoneId As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _zone As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _contactTypeID As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _contactTypeDescription As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _cultureID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _displayName As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _userName As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _userPassword As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _idForModule As Long

    ''' <summary>
    ''' Computed on every read from FirstName, LastName and ContactID. It has no backing field, so
    ''' it raises no change notification of its own and is absent from Items and
    ''' PropertyInformation.
    ''' </summary>
    Public ReadOnly Property FullName As String
        Get
            ' This is a reference check against the shared sentinel, not a comparison of values. A
            ' separately built contact holding the same blank values falls through to the
            ' formatted text: with empty names and ContactID = Long.MinValue it gives "  -
            ' -9223372036854775808".
            If Me Is Empty Then
                Return String.Empty
            Else
                ' With FirstName "First", LastName "Last" and ContactID 42 this returns "First
                ' Last - 42". A Nothing name part renders as empty text, so both names Nothing
                ' with ContactID 7 gives "  - 7".
                Return $"{FirstName} {LastName} - {ContactID}"
            End If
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
    Public Property Permission As Permission
        Get
            Return _permission
        End Get
        Set
            _permission = Value
        End Set
    End Property
    ''' <summary>
    ''' Builds a new contact on every read, so two reads never return the same reference, and
    ''' changes made to one never reach the next. ContactID stays at the Long default of 0 while
    ''' IdForModule is set to Long.MinValue, so its FullName reads "System User - 0". Permission is
    ''' not assigned here.
    ''' </summary>
    Public Shared ReadOnly Property System As Contact
        Get
            Return New Contact() With {
                .UserName = "System",
                .FirstName = "System",
                .LastName = "User",
                .IdForModule = Long.MinValue,
                .ModuleCode = String.Empty,
                .RoleCode = String.Empty
            }
        End Get
    End Property

    ''' <summary>
    ''' Hands the check for the given task to the Permission object held by this contact, so the
    ''' answer depends entirely on that object. Permission must be assigned first, because it is
    ''' Nothing after every constructor in this class and after System.
    ''' </summary>
    Public Function HasPermission(ByVal task As Permission.Task) As Boolean
        Return Permission.HasPermission(task)
    End Function

    ''' <summary>
    ''' Cache of the current field values keyed by property name. It is built on the first Items
    ''' read and reset to Nothing by each tracked setter whose value changes. A dictionary handed
    ''' out earlier keeps its old values; only the next Items read reflects the change.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

    ''' <summary>
    ''' The record key. FullName appends it, and both the reader and dictionary constructors pass
    ''' Long.MinValue as its default. Empty also uses Long.MinValue, whereas a parameterless
    ''' instance starts at 0.
    ''' </summary>
    Public Overridable Property ContactID() As Long
        Get
            Return _contactID
        End Get
        Set(ByVal value As Long)
            ' CObj boxes a Long into an object that is never Nothing, so the first and third
            ' clauses are always false and the test reduces to Not _contactID.Equals(value).
            ' Setting 5 over 5 does nothing; setting 6 over 5 stores the value, notifies and drops
            ' the cache. The ZoneId, ContactTypeID, CultureID, IdForModule and DateOfBirth setters
            ' repeat this pattern.
            If (CObj(_contactID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _contactID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_contactID) IsNot Nothing) Then
                _contactID = value
                ' The notification comes after the field is written, so a handler that reads
                ' ContactID back sees the new value. _items is cleared only after the call
                ' returns, so a handler that reads Items during the notification still gets the
                ' previous snapshot.
                OnPropertyChanged("ContactID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ContactName() As String
        Get
            Return _contactName
        End Get
        Set(ByVal value As String)
            ' The three clauses cover each way two strings can differ: Nothing to a value, one
            ' value to another, and a value to Nothing. When _contactName is Nothing and value is
            ' not, the first clause is already true, so OrElse never calls Equals on Nothing. The
            ' comparison is ordinal and case-sensitive: "abc" to "ABC" is a change, "abc" to "abc"
            ' is not.
            If (_contactName Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _contactName.Equals(value)) OrElse (value Is Nothing AndAlso _contactName IsNot Nothing) Then
                _contactName = value
                OnPropertyChanged("ContactName")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            ' Nothing and String.Empty count as different here, so replacing one with the other
            ' notifies and clears the cache. This matters because the reader constructor yields
            ' Nothing for absent strings while the dictionary constructor and Empty yield
            ' String.Empty.
            If (_title Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _title.Equals(value)) OrElse (value Is Nothing AndAlso _title IsNot Nothing) Then
                _title = value
                OnPropertyChanged("Title")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' FullName reads this value, so changing it alters FullName's output. Only "FirstName" is
    ''' named in the notification, not "FullName"; the same holds for LastName and ContactID.
    ''' </summary>
    Public Overridable Property FirstName() As String
        Get
            Return _firstName
        End Get
        Set(ByVal value As String)
            If (_firstName Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _firstName.Equals(value)) OrElse (value Is Nothing AndAlso _firstName IsNot Nothing) Then
                _firstName = value
                OnPropertyChanged("FirstName")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property MiddleName() As String
        Get
            Return _middleName
        End Get
        Set(ByVal value As String)
            If (_middleName Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _middleName.Equals(value)) OrElse (value Is Nothing AndAlso _middleName IsNot Nothing) Then
                _middleName = value
                OnPropertyChanged("MiddleName")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property LastName() As String
        Get
            Return _lastName
        End Get
        Set(ByVal value As String)
            If (_lastName Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _lastName.Equals(value)) OrElse (value Is Nothing AndAlso _lastName IsNot Nothing) Then
                _lastName = value
                OnPropertyChanged("LastName")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Address1 through Country form the street address. MailAddress1 through MailCountry are a
    ''' separate set, and nothing in this class copies one set into the other.
    ''' </summary>
    Public Overridable Property Address1() As String
        Get
            Return _address1
        End Get
        Set(ByVal value As String)
            If (_address1 Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _address1.Equals(value)) OrElse (value Is Nothing AndAlso _address1 IsNot Nothing) Then
                _address1 = value
                OnPropertyChanged("Address1")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Address2() As String
        Get
            Return _address2
        End Get
        Set(ByVal value As String)
            If (_address2 Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _address2.Equals(value)) OrElse (value Is Nothing AndAlso _address2 IsNot Nothing) Then
                _address2 = value
                OnPropertyChanged("Address2")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property City() As String
        Get
            Return _city
        End Get
        Set(ByVal value As String)
            If (_city Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _city.Equals(value)) OrElse (value Is Nothing AndAlso _city IsNot Nothing) Then
                _city = value
                OnPropertyChanged("City")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property State() As String
        Get
            Return _state
        End Get
        Set(ByVal value As String)
            If (_state Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _state.Equals(value)) OrElse (value Is Nothing AndAlso _state IsNot Nothing) Then
                _state = value
                OnPropertyChanged("State")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PostCode() As String
        Get
            Return _postCode
        End Get
        Set(ByVal value As String)
            If (_postCode Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _postCode.Equals(value)) OrElse (value Is Nothing AndAlso _postCode IsNot Nothing) Then
                _postCode = value
                OnPropertyChanged("PostCode")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Country() As String
        Get
            Return _country
        End Get
        Set(ByVal value As String)
            If (_country Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _country.Equals(value)) OrElse (value Is Nothing AndAlso _country IsNot Nothing) Then
                _country = value
                OnPropertyChanged("Country")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Telephone() As String
        Get
            Return _telephone
        End Get
        Set(ByVal value As String)
            If (_telephone Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _telephone.Equals(value)) OrElse (value Is Nothing AndAlso _telephone IsNot Nothing) Then
                _telephone = value
                OnPropertyChanged("Telephone")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Fax() As String
        Get
            Return _fax
        End Get
        Set(ByVal value As String)
            If (_fax Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _fax.Equals(value)) OrElse (value Is Nothing AndAlso _fax IsNot Nothing) Then
                _fax = value
                OnPropertyChanged("Fax")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' First field of the mailing address set. It changes independently of Address1: the two only
    ''' match if a caller assigns both.
    ''' </summary>
    Public Overridable Property MailAddress1() As String
        Get
            Return _mailAddress1
        End Get
        Set(ByVal value As String)
            If (_mailAddress1 Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _mailAddress1.Equals(value)) OrElse (value Is Nothing AndAlso _mailAddress1 IsNot Nothing) Then
                _mailAddress1 = value
                OnPropertyChanged("MailAddress1")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property MailAddress2() As String
        Get
            Return _mailAddress2
        End Get
        Set(ByVal value As String)
            If (_mailAddress2 Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _mailAddress2.Equals(value)) OrElse (value Is Nothing AndAlso _mailAddress2 IsNot Nothing) Then
                _mailAddress2 = value
                OnPropertyChanged("MailAddress2")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property MailCity() As String
        Get
            Return _mailCity
        End Get
        Set(ByVal value As String)
            If (_mailCity Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _mailCity.Equals(value)) OrElse (value Is Nothing AndAlso _mailCity IsNot Nothing) Then
                _mailCity = value
                OnPropertyChanged("MailCity")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property MailState() As String
        Get
            Return _mailState
        End Get
        Set(ByVal value As String)
            If (_mailState Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _mailState.Equals(value)) OrElse (value Is Nothing AndAlso _mailState IsNot Nothing) Then
                _mailState = value
                OnPropertyChanged("MailState")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property MailPostCode() As String
        Get
            Return _mailPostCode
        End Get
        Set(ByVal value As String)
            If (_mailPostCode Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _mailPostCode.Equals(value)) OrElse (value Is Nothing AndAlso _mailPostCode IsNot Nothing) Then
                _mailPostCode = value
                OnPropertyChanged("MailPostCode")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property MailCountry() As String
        Get
            Return _mailCountry
        End Get
        Set(ByVal value As String)
            If (_mailCountry Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _mailCountry.Equals(value)) OrElse (value Is Nothing AndAlso _mailCountry IsNot Nothing) Then
                _mailCountry = value
                OnPropertyChanged("MailCountry")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property JobTitle() As String
        Get
            Return _jobTitle
        End Get
        Set(ByVal value As String)
            If (_jobTitle Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _jobTitle.Equals(value)) OrElse (value Is Nothing AndAlso _jobTitle IsNot Nothing) Then
                _jobTitle = value
                OnPropertyChanged("JobTitle")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Rank() As String
        Get
            Return _rank
        End Get
        Set(ByVal value As String)
            If (_rank Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _rank.Equals(value)) OrElse (value Is Nothing AndAlso _rank IsNot Nothing) Then
                _rank = value
                OnPropertyChanged("Rank")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Status() As String
        Get
            Return _status
        End Get
        Set(ByVal value As String)
            If (_status Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _status.Equals(value)) OrElse (value Is Nothing AndAlso _status IsNot Nothing) Then
                _status = value
                OnPropertyChanged("Status")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Named with an underscore, and the name is used as-is everywhere: the notification text, the
    ''' Items key, the reader column, the dictionary key and the reflection lookup. Renaming the
    ''' property means changing all of these strings.
    ''' </summary>
    Public Overridable Property User_Email() As String
        Get
            Return _user_Email
        End Get
        Set(ByVal value As String)
            If (_user_Email Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _user_Email.Equals(value)) OrElse (value Is Nothing AndAlso _user_Email IsNot Nothing) Then
                _user_Email = value
                OnPropertyChanged("User_Email")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Mobile() As String
        Get
            Return _mobile
        End Get
        Set(ByVal value As String)
            If (_mobile Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _mobile.Equals(value)) OrElse (value Is Nothing AndAlso _mobile IsNot Nothing) Then
                _mobile = value
                OnPropertyChanged("Mobile")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' A parameterless instance holds the Date default here. The reader, dictionary and Empty paths
    ''' all use MxConstants.DATETIME_NULL instead, so code testing for a missing birth date must
    ''' know which path built the object.
    ''' </summary>
    Public Overridable Property DateOfBirth() As Date
        Get
            Return _dateOfBirth
        End Get
        Set(ByVal value As Date)
            ' Date.Equals compares ticks only, so two values with the same ticks but a different
            ' Kind count as equal and raise nothing.
            If (CObj(_dateOfBirth) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _dateOfBirth.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_dateOfBirth) IsNot Nothing) Then
                _dateOfBirth = value
                OnPropertyChanged("DateOfBirth")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property IDNumber() As String
        Get
            Return _iDNumber
        End Get
        Set(ByVal value As String)
            If (_iDNumber Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _iDNumber.Equals(value)) OrElse (value Is Nothing AndAlso _iDNumber IsNot Nothing) Then
                _iDNumber = value
                OnPropertyChanged("IDNumber")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ModuleCode() As String
        Get
            Return _moduleCode
        End Get
        Set(ByVal value As String)
            If (_moduleCode Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _moduleCode.Equals(value)) OrElse (value Is Nothing AndAlso _moduleCode IsNot Nothing) Then
                _moduleCode = value
                OnPropertyChanged("ModuleCode")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property RoleCode() As String
        Get
            Return _roleCode
        End Get
        Set(ByVal value As String)
            If (_roleCode Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _roleCode.Equals(value)) OrElse (value Is Nothing AndAlso _roleCode IsNot Nothing) Then
                _roleCode = value
                OnPropertyChanged("RoleCode")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer-valued fields take Integer.MinValue, not 0, as the default passed to the reader and
    ''' dictionary helpers and the value set in Empty. A parameterless instance starts at 0.
    ''' </summary>
    Public Overridable Property ZoneId() As Integer
        Get
            Return _zoneId
        End Get
        Set(ByVal value As Integer)
            If (CObj(_zoneId) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _zoneId.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_zoneId) IsNot Nothing) Then
                _zoneId = value
                OnPropertyChanged("ZoneId")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Held separately from ZoneId. Setting either one leaves the other as it was; nothing here
    ''' keeps the two in step.
    ''' </summary>
    Public Overridable Property Zone() As String
        Get
            Return _zone
        End Get
        Set(ByVal value As String)
            If (_zone Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _zone.Equals(value)) OrElse (value Is Nothing AndAlso _zone IsNot Nothing) Then
                _zone = value
                OnPropertyChanged("Zone")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as a plain Integer, not as the ContactType enum declared at the end of the class. The
    ''' setter does no range check, so any Integer, including Integer.MinValue, is kept as given.
    ''' </summary>
    Public Overridable Property ContactTypeID() As Integer
        Get
            Return _contactTypeID
        End Get
        Set(ByVal value As Integer)
            If (CObj(_contactTypeID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _contactTypeID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_contactTypeID) IsNot Nothing) Then
                _contactTypeID = value
                OnPropertyChanged("ContactTypeID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ContactTypeDescription() As String
        Get
            Return _contactTypeDescription
        End Get
        Set(ByVal value As String)
            If (_contactTypeDescription Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _contactTypeDescription.Equals(value)) OrElse (value Is Nothing AndAlso _contactTypeDescription IsNot Nothing) Then
                _contactTypeDescription = value
                OnPropertyChanged("ContactTypeDescription")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' A numeric value independent of the Culture string property. Changing one leaves the other
    ''' untouched, and only this one is tracked, cached in Items and listed by PropertyInformation.
    ''' </summary>
    Public Overridable Property CultureID() As Long
        Get
            Return _cultureID
        End Get
        Set(ByVal value As Long)
            If (CObj(_cultureID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _cultureID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_cultureID) IsNot Nothing) Then
                _cultureID = value
                OnPropertyChanged("CultureID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property DisplayName() As String
        Get
            Return _displayName
        End Get
        Set(ByVal value As String)
            If (_displayName Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _displayName.Equals(value)) OrElse (value Is Nothing AndAlso _displayName IsNot Nothing) Then
                _displayName = value
                OnPropertyChanged("DisplayName")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' System sets this to "System". Empty sets String.Empty, and the reader constructor leaves it
    ''' Nothing when no value is read.
    ''' </summary>
    Public Overridable Property UserName() As String
        Get
            Return _userName
        End Get
        Set(ByVal value As String)
            If (_userName Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _userName.Equals(value)) OrElse (value Is Nothing AndAlso _userName IsNot Nothing) Then
                _userName = value
                OnPropertyChanged("UserName")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property UserPassword() As String
        Get
            Return _userPassword
        End Get
        Set(ByVal value As String)
            If (_userPassword Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _userPassword.Equals(value)) OrElse (value Is Nothing AndAlso _userPassword IsNot Nothing) Then
                _userPassword = value
                OnPropertyChanged("UserPassword")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' System and Empty both set this to Long.MinValue, as do the reader and dictionary
    ''' constructors by default. A value of Long.MinValue therefore does not by itself tell those
    ''' sources apart.
    ''' </summary>
    Public Overridable Property IdForModule() As Long
        Get
            Return _idForModule
        End Get
        Set(ByVal value As Long)
            If (CObj(_idForModule) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _idForModule.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_idForModule) IsNot Nothing) Then
                _idForModule = value
                OnPropertyChanged("IdForModule")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Leaves every field at its language default: strings Nothing, numbers 0, DateOfBirth the Date
    ''' default, Culture and Permission Nothing. Empty and System start from this constructor, and
    ''' XmlSerializer needs a public parameterless constructor to deserialize.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The parameters follow the same order as the backing fields, so callers pass all 38 values
    ''' positionally. Two adjacent String arguments swapped by mistake would compile without
    ''' complaint.
    ''' </summary>
    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1026")> _
    Public Sub New(ByVal contactID As Long, _
                   ByVal contactName As String, _
                   ByVal title As String, _
                   ByVal firstName As String, _
                   ByVal middleName As String, _
                   ByVal lastName As String, _
                   ByVal address1 As String, _
                   ByVal address2 As String, _
                   ByVal city As String, _
                   ByVal state As String, _
                   ByVal postCode As String, _
                   ByVal country As String, _
                   ByVal telephone As String, _
                   ByVal fax As String, _
                   ByVal mailAddress1 As String, _
                   ByVal mailAddress2 As String, _
                   ByVal mailCity As String, _
                   ByVal mailState As String, _
                   ByVal mailPostCode As String, _
                   ByVal mailCountry As String, _
                   ByVal jobTitle As String, _
                   ByVal rank As String, _
                   ByVal status As String, _
                   ByVal user_Email As String, _
                   ByVal mobile As String, _
                   ByVal dateOfBirth As Date, _
                   ByVal iDNumber As String, _
                   ByVal moduleCode As String, _
                   ByVal roleCode As String, _
                   ByVal zoneId As Integer, _
                   ByVal zone As String, _
                   ByVal contactTypeID As Integer, _
                   ByVal contactTypeDescription As String, _
                   ByVal cultureID As Long, _
                   ByVal displayName As String, _
                   ByVal userName As String, _
                   ByVal userPassword As String, _
                   ByVal idForModule As Long)
        ' Fields are assigned directly, not through the properties, so nothing is compared, no
        ' notification fires and the Items cache stays unbuilt until first read. Nothing strings
        ' are kept as Nothing.
        _contactID = contactID
        _contactName = contactName
        _title = title
        _firstName = firstName
        _middleName = middleName
        _lastName = lastName
        _address1 = address1
        _address2 = address2
        _city = city
        _state = state
        _postCode = postCode
        _country = country
        _telephone = telephone
        _fax = fax
        _mailAddress1 = mailAddress1
        _mailAddress2 = mailAddress2
        _mailCity = mailCity
        _mailState = mailState
        _mailPostCode = mailPostCode
        _mailCountry = mailCountry
        _jobTitle = jobTitle
        _rank = rank
        _status = status
        _user_Email = user_Email
        _mobile = mobile
        _dateOfBirth = dateOfBirth
        _iDNumber = iDNumber
        _moduleCode = moduleCode
        _roleCode = roleCode
        _zoneId = zoneId
        _zone = zone
        _contactTypeID = contactTypeID
        _contactTypeDescription = contactTypeDescription
        _cultureID = cultureID
        _displayName = displayName
        _userName = userName
        _userPassword = userPassword
        _idForModule = idForModule
    End Sub

    ''' <summary>
    ''' Reads the reader's current record and then closes the reader. It suits a single-row result;
    ''' reading several rows from one reader needs the two-argument form with False.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        MyClass.New(reader, True)
    End Sub

    ''' <summary>
    ''' Takes values from the reader's current record, so the caller positions the reader with Read
    ''' beforehand. Passing closeAfterRead = False leaves the reader open, so the caller can move to
    ''' the next row and build the next contact.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
        ' Long.MinValue is passed as the default for the key. String columns below pass Nothing,
        ' unlike the dictionary constructor, which passes String.Empty.
        _contactID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "ContactID", Long.MinValue)
        _contactName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "ContactName", Nothing)
        _title = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Title", Nothing)
        _firstName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "FirstName", Nothing)
        _middleName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "MiddleName", Nothing)
        _lastName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "LastName", Nothing)
        _address1 = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Address1", Nothing)
        _address2 = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Address2", Nothing)
        _city = MxDataUtility.TryGetValueFromReader(Of String)(reader, "City", Nothing)
        _state = MxDataUtility.TryGetValueFromReader(Of String)(reader, "State", Nothing)
        _postCode = MxDataUtility.TryGetValueFromReader(Of String)(reader, "PostCode", Nothing)
        _country = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Country", Nothing)
        _telephone = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Telephone", Nothing)
        _fax = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Fax", Nothing)
        _mailAddress1 = MxDataUtility.TryGetValueFromReader(Of String)(reader, "MailAddress1", Nothing)
        _mailAddress2 = MxDataUtility.TryGetValueFromReader(Of String)(reader, "MailAddress2", Nothing)
        _mailCity = MxDataUtility.TryGetValueFromReader(Of String)(reader, "MailCity", Nothing)
        _mailState = MxDataUtility.TryGetValueFromReader(Of String)(reader, "MailState", Nothing)
        _mailPostCode = MxDataUtility.TryGetValueFromReader(Of String)(reader, "MailPostCode", Nothing)
        _mailCountry = MxDataUtility.TryGetValueFromReader(Of String)(reader, "MailCountry", Nothing)
        _jobTitle = MxDataUtility.TryGetValueFromReader(Of String)(reader, "JobTitle", Nothing)
        _rank = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Rank", Nothing)
        _status = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Status", Nothing)
        _user_Email = MxDataUtility.TryGetValueFromReader(Of String)(reader, "User_Email", Nothing)
        _mobile = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Mobile", Nothing)
        ' Date columns use MxConstants.DATETIME_NULL as the default, the same value Empty and the
        ' dictionary constructor use.
        _dateOfBirth = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "DateOfBirth", MxConstants.DATETIME_NULL)
        _iDNumber = MxDataUtility.TryGetValueFromReader(Of String)(reader, "IDNumber", Nothing)
        _moduleCode = MxDataUtility.TryGetValueFromReader(Of String)(reader, "ModuleCode", Nothing)
        _roleCode = MxDataUtility.TryGetValueFromReader(Of String)(reader, "RoleCode", Nothing)
        _zoneId = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "ZoneId", Integer.MinValue)
        _zone = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Zone", Nothing)
        _contactTypeID = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "ContactTypeID", Integer.MinValue)
        _contactTypeDescription = MxDataUtility.TryGetValueFromReader(Of String)(reader, "ContactTypeDescription", Nothing)
        _cultureID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "CultureID", Long.MinValue)
        _displayName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "DisplayName", Nothing)
        _userName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "UserName", Nothing)
        _userPassword = MxDataUtility.TryGetValueFromReader(Of String)(reader, "UserPassword", Nothing)
        _idForModule = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "IdForModule", Long.MinValue)
        ' Closing happens only after every column has been read. Closing earlier would leave the
        ' remaining lookups with a closed reader.
        If closeAfterRead Then reader.Close()
    End Sub

    ''' <summary>
    ''' Uses the same key names that Items writes, so the Items dictionary of one contact can be
    ''' passed here to build another. Strings default to String.Empty and numbers to their MinValue,
    ''' exactly the values Empty assigns.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        ' The dictionary is only read during construction and is not kept, so later changes to it
        ' do not affect this contact.
        _contactID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "ContactID", Long.MinValue)
        _contactName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "ContactName", String.Empty)
        _title = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Title", String.Empty)
        _firstName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "FirstName", String.Empty)
        _middleName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "MiddleName", String.Empty)
        _lastName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "LastName", String.Empty)
        _address1 = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Address1", String.Empty)
        _address2 = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Address2", String.Empty)
        _city = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "City", String.Empty)
        _state = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "State", String.Empty)
        _postCode = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "PostCode", String.Empty)
        _country = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Country", String.Empty)
        _telephone = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Telephone", String.Empty)
        _fax = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Fax", String.Empty)
        _mailAddress1 = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "MailAddress1", String.Empty)
        _mailAddress2 = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "MailAddress2", String.Empty)
        _mailCity = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "MailCity", String.Empty)
        _mailState = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "MailState", String.Empty)
        _mailPostCode = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "MailPostCode", String.Empty)
        _mailCountry = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "MailCountry", String.Empty)
        _jobTitle = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "JobTitle", String.Empty)
        _rank = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Rank", String.Empty)
        _status = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Status", String.Empty)
        _user_Email = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "User_Email", String.Empty)
        _mobile = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Mobile", String.Empty)
        _dateOfBirth = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "DateOfBirth", MxConstants.DATETIME_NULL)
        _iDNumber = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "IDNumber", String.Empty)
        _moduleCode = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "ModuleCode", String.Empty)
        _roleCode = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "RoleCode", String.Empty)
        _zoneId = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "ZoneId", Integer.MinValue)
        _zone = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Zone", String.Empty)
        _contactTypeID = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "ContactTypeID", Integer.MinValue)
        _contactTypeDescription = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "ContactTypeDescription", String.Empty)
        _cultureID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "CultureID", Long.MinValue)
        _displayName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "DisplayName", String.Empty)
        _userName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "UserName", String.Empty)
        _userPassword = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "UserPassword", String.Empty)
        _idForModule = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "IdForModule", Long.MinValue)
    End Sub

    ''' <summary>
    ''' Goes through the public setters rather than the fields. Each value that differs from the
    ''' fresh instance's default therefore notifies: copying ContactID 5 over the initial 0 raises
    ''' "ContactID", while copying a Nothing ContactName over Nothing raises nothing. The source
    ''' must not be Nothing, since its first property read would then throw.
    ''' </summary>
    Public Sub New(ByVal source As Contact)
        ContactID = source.ContactID
        ContactName = source.ContactName
        Title = source.Title
        FirstName = source.FirstName
        MiddleName = source.MiddleName
        LastName = source.LastName
        Address1 = source.Address1
        Address2 = source.Address2
        City = source.City
        State = source.State
        PostCode = source.PostCode
        Country = source.Country
        Telephone = source.Telephone
        Fax = source.Fax
        MailAddress1 = source.MailAddress1
        MailAddress2 = source.MailAddress2
        MailCity = source.MailCity
        MailState = source.MailState
        MailPostCode = source.MailPostCode
        MailCountry = source.MailCountry
        JobTitle = source.JobTitle
        Rank = source.Rank
        Status = source.Status
        User_Email = source.User_Email
        Mobile = source.Mobile
        DateOfBirth = source.DateOfBirth
        IDNumber = source.IDNumber
        ModuleCode = source.ModuleCode
        RoleCode = source.RoleCode
        ZoneId = source.ZoneId
        Zone = source.Zone
        ContactTypeID = source.ContactTypeID
        ContactTypeDescription = source.ContactTypeDescription
        CultureID = source.CultureID
        DisplayName = source.DisplayName
        UserName = source.UserName
        UserPassword = source.UserPassword
        ' Culture and Permission are not among the copied values, so the new contact has both
        ' unset even if the source had them.
        IdForModule = source.IdForModule
    End Sub

    ''' <summary>
    ''' XmlIgnore keeps XmlSerializer away from this Dictionary, a type XmlSerializer cannot handle,
    ''' so Contact can still be serialized to XML.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' Builds the dictionary only when the cache has been cleared or never built. Repeated
            ' reads without changes return the same instance.
            If _items Is Nothing Then
                ' Dictionary.Add throws on a duplicate key, so each name appears once. Adding a
                ' tracked property means adding its key here and in Empty, the constructors and
                ' PropertyInformation.
                _items = New Dictionary(Of String, Object)
                ' Numeric and Date values are boxed as they are added, so the stored object keeps
                ' the value at build time even if the field later changes.
                _items.Add("ContactID", _contactID)
                _items.Add("ContactName", _contactName)
                _items.Add("Title", _title)
                _items.Add("FirstName", _firstName)
                _items.Add("MiddleName", _middleName)
                _items.Add("LastName", _lastName)
                _items.Add("Address1", _address1)
                _items.Add("Address2", _address2)
                _items.Add("City", _city)
                _items.Add("State", _state)
                _items.Add("PostCode", _postCode)
                _items.Add("Country", _country)
                _items.Add("Telephone", _telephone)
                _items.Add("Fax", _fax)
                _items.Add("MailAddress1", _mailAddress1)
                _items.Add("MailAddress2", _mailAddress2)
                _items.Add("MailCity", _mailCity)
                _items.Add("MailState", _mailState)
                _items.Add("MailPostCode", _mailPostCode)
                _items.Add("MailCountry", _mailCountry)
                _items.Add("JobTitle", _jobTitle)
                _items.Add("Rank", _rank)
                _items.Add("Status", _status)
                _items.Add("User_Email", _user_Email)
                _items.Add("Mobile", _mobile)
                _items.Add("DateOfBirth", _dateOfBirth)
                _items.Add("IDNumber", _iDNumber)
                _items.Add("ModuleCode", _moduleCode)
                _items.Add("RoleCode", _roleCode)
                _items.Add("ZoneId", _zoneId)
                _items.Add("Zone", _zone)
                _items.Add("ContactTypeID", _contactTypeID)
                _items.Add("ContactTypeDescription", _contactTypeDescription)
                _items.Add("CultureID", _cultureID)
                _items.Add("DisplayName", _displayName)
                _items.Add("UserName", _userName)
                _items.Add("UserPassword", _userPassword)
                _items.Add("IdForModule", _idForModule)
            End If
            ' The caller receives the live cached instance, not a copy. Entries it adds or changes
            ' stay in the cache until some tracked setter clears it.
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' Backing field for the lazily created sentinel, shared by every caller in the application
    ''' domain.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private Shared _empty As Contact
    ''' <summary>
    ''' Returns one shared instance whose fields hold the "no value" markers. FullName compares
    ''' against this exact reference to decide whether to return String.Empty.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As Contact
        Get
            If _empty Is Nothing Then
                ' The instance is filled through the setters before anyone else can see it. Any
                ' notifications raised during that setup reach no outside handler, since no other
                ' code holds the object yet.
                Dim created As New Contact()
                With created
                    ' These values match the defaults passed by the dictionary constructor:
                    ' String.Empty for text, Long.MinValue or Integer.MinValue for numbers,
                    ' MxConstants.DATETIME_NULL for the date.
                    .ContactID = Long.MinValue
                    .ContactName = String.Empty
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
                    .JobTitle = String.Empty
                    .Rank = String.Empty
                    .Status = String.Empty
                    .User_Email = String.Empty
                    .Mobile = String.Empty
                    .DateOfBirth = MxConstants.DATETIME_NULL
                    .IDNumber = String.Empty
                    .ModuleCode = String.Empty
                    .RoleCode = String.Empty
                    .ZoneId = Integer.MinValue
                    .Zone = String.Empty
                    .ContactTypeID = Integer.MinValue
                    .ContactTypeDescription = String.Empty
                    .CultureID = Long.MinValue
                    .DisplayName = String.Empty
                    .UserName = String.Empty
                    .UserPassword = String.Empty
                    .IdForModule = Long.MinValue
                End With
                ' Stores created only if _empty is still Nothing. If two threads race, both build
                ' an instance, only the first one stored is kept, and both return that one.
                Interlocked.CompareExchange(_empty, created, Nothing)
            End If
            ' Reading the field again here, rather than returning created, ensures a thread that
            ' lost the race returns the stored instance and not its own discarded one.
            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' Builds a new collection on every call, listing the 38 tracked properties in field order.
    ''' FullName, Culture and Permission are left out.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim info As New PropertyInfoCollection
        ' GetProperty matches the exact public property name and returns Nothing when none
        ' matches. A renamed property would therefore add Nothing here rather than fail at this
        ' call.
        Dim t As Type = GetType(Contact)
        info.Add(t.GetProperty("ContactID"))
        info.Add(t.GetProperty("ContactName"))
        info.Add(t.GetProperty("Title"))
        info.Add(t.GetProperty("FirstName"))
        info.Add(t.GetProperty("MiddleName"))
        info.Add(t.GetProperty("LastName"))
        info.Add(t.GetProperty("Address1"))
        info.Add(t.GetProperty("Address2"))
        info.Add(t.GetProperty("City"))
        info.Add(t.GetProperty("State"))
        info.Add(t.GetProperty("PostCode"))
        info.Add(t.GetProperty("Country"))
        info.Add(t.GetProperty("Telephone"))
        info.Add(t.GetProperty("Fax"))
        info.Add(t.GetProperty("MailAddress1"))
        info.Add(t.GetProperty("MailAddress2"))
        info.Add(t.GetProperty("MailCity"))
        info.Add(t.GetProperty("MailState"))
        info.Add(t.GetProperty("MailPostCode"))
        info.Add(t.GetProperty("MailCountry"))
        info.Add(t.GetProperty("JobTitle"))
        info.Add(t.GetProperty("Rank"))
        info.Add(t.GetProperty("Status"))
        info.Add(t.GetProperty("User_Email"))
        info.Add(t.GetProperty("Mobile"))
        info.Add(t.GetProperty("DateOfBirth"))
        info.Add(t.GetProperty("IDNumber"))
        info.Add(t.GetProperty("ModuleCode"))
        info.Add(t.GetProperty("RoleCode"))
        info.Add(t.GetProperty("ZoneId"))
        info.Add(t.GetProperty("Zone"))
        info.Add(t.GetProperty("ContactTypeID"))
        info.Add(t.GetProperty("ContactTypeDescription"))
        info.Add(t.GetProperty("CultureID"))
        info.Add(t.GetProperty("DisplayName"))
        info.Add(t.GetProperty("UserName"))
        info.Add(t.GetProperty("UserPassword"))
        info.Add(t.GetProperty("IdForModule"))
        Return info
    End Function

    ''' <summary>
    ''' Returns the same list as PropertyInformation, newly built on each call. These names also
    ''' match the column names the reader constructor looks up.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        Return PropertyInformation()
    End Function

    ''' <summary>
    ''' The values are numbered explicitly, so reordering or inserting members does not change the
    ''' numbers 1, 2 and 3 already in use.
    ''' </summary>
    Public Enum ContactType As Integer
        Reporting = 1
        Vendor = 2
        Area_Manager = 3
    End Enum

End Class
