Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data
Imports System.Diagnostics
Imports System.Reflection
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports Brinofen.Common.Data
Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities

''' <summary>
''' Business entity for one staff user. Missing values are marked with sentinels, not Nullable
''' types: Long.MinValue or Integer.MinValue for numbers, MxConstants.DATETIME_NULL for dates, and
''' Nothing or String.Empty for strings depending on the constructor used. Code that tests for "no
''' value" must use the sentinel that matches the field's type.
''' </summary>
<Serializable()> Public Class FullUser 
	Inherits EntityBase 

#Region "Members"

''' <summary>
''' Backing fields are hidden from the debugger so only the properties appear. _items is not hidden,
''' so the cached map stays visible while debugging.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_userID As long 
''' <summary>
''' A string field can hold either "no value" marker: Nothing after New() or the reader constructor,
''' and String.Empty after Empty or the dictionary constructor. String.IsNullOrEmpty catches both,
''' and so does VB's "=" against "". An "Is Nothing" test or String.Equals with String.Empty catches
''' only one of them.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_userName As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_userPassword As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_entityID As long 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_entityTypeID As long 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_title As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_firstName As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_middleName As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_lastName As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_address1 As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_address2 As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_city As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_state As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_postCode As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_country As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_telephone As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_fax As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_mailAddress1 As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_mailAddress2 As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_mailCity As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_mailState As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_mailPostCode As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_mailCountry As String 
''' <summary>
''' This Long is separate from _jobTitleID further down. Each has its own reader column, dictionary
''' key, property, event name and Items entry. Setting JobTitle never touches JobTitleID or the
''' reverse, so code that needs them to agree has to set both.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_jobTitle As long 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_rank As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_status As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_user_Email As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_mobile As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_dateOfBirth As Datetime 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_iDNumber As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_employeeID As long 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_pOSIDName As String 
''' <summary>
''' Boolean fields have no sentinel. The reader constructor, the dictionary constructor and Empty
''' all use False when a value is absent, so False cannot tell "not supplied" from a stored false.
''' The same holds for _hasHandHeldAccess.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_isSplashHidden As Boolean 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_pOSPswd As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_since As Datetime 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_type As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_divisionID As long 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_departmentID As long 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_jobTitleID As long 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_teamID As long 
''' <summary>
''' Kept as free text, unlike the Long _employeeID above. Any characters survive here, while the ID
''' holds only a number. Nothing in this class links the two values or keeps them in step.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_employeeNumber As String 
''' <summary>
''' LanguageId, TimeZoneOffsetHours and WebSiteID are Integer, not Long, so their missing marker is
''' Integer.MinValue. Comparing them to Long.MinValue never matches.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_languageId As Integer 
''' <summary>
''' Both date format strings are stored exactly as loaded or set. No code here checks that they are
''' valid format patterns, so a bad pattern only shows up when something formats a date with it.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_longDateFormat As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_shortDateFormat As String 
''' <summary>
''' Holds whole hours only, so a half-hour offset cannot be stored. The Integer.MinValue marker must
''' be filtered out before use. For example, DateTime.AddHours(Integer.MinValue) is about -245,000
''' years and throws ArgumentOutOfRangeException.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_timeZoneOffsetHours As Integer 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_emergencyContact As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_emergencyRelationship As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_emergencyPhone As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_emergencyMobile As String 
''' <summary>
''' CultureID is a Long whose marker is Long.MinValue, while LanguageId is an Integer whose marker
''' is Integer.MinValue. The two identifier fields therefore need different "missing" tests.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_cultureID As long 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_webSiteID As Integer 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_badgeNo As String 
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_hasHandHeldAccess As Boolean 
''' <summary>
''' The declaration order runs through every list in the class: the positional parameters and their
''' assignments, both loading constructors, the properties, Items, Empty and PropertyInformation. A
''' new field has to be added to each of those lists, or it will be absent from some of them.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private 	_pOSClockId As String 
''' <summary>
''' Lazily built cache behind Items. Every setter that changes a value sets it back to Nothing so
''' the next read of Items rebuilds it from the fields.
''' </summary>
Private 	_items As Dictionary(Of String, Object)
#End Region

#Region "Constructors"

	''' <summary>
	''' Leaves every field at its .NET default: 0, Nothing, False, and DateTime's default of
	''' 1/1/0001. These are not the sentinels that Empty and the loading constructors use, so a user
	''' made this way does not test as "missing".
	''' </summary>
	Public Sub New()
		' Only this constructor names MyBase.New explicitly. The positional, two-argument reader
		' and dictionary constructors start with a field assignment, so VB inserts the same
		' parameterless base call before their first line. The one-argument reader constructor
		' reaches it through Me.New.
		MyBase.New()
	End Sub


    ''' <summary>
    ''' Assigns fields directly, so no change notifications are raised and no value is checked.
    ''' Callers pass 54 arguments by position, so adding or reordering a field must keep this list,
    ''' the assignments and every caller in the same order.
    ''' </summary>
    Public Sub New(userID As long, _
		userName As String, _
		userPassword As String, _
		entityID As long, _
		entityTypeID As long, _
		title As String, _
		firstName As String, _
		middleName As String, _
		lastName As String, _
		address1 As String, _
		address2 As String, _
		city As String, _
		state As String, _
		postCode As String, _
		country As String, _
		telephone As String, _
		fax As String, _
		mailAddress1 As String, _
		mailAddress2 As String, _
		mailCity As String, _
		mailState As String, _
		mailPostCode As String, _
		mailCountry As String, _
		jobTitle As long, _
		rank As String, _
		status As String, _
		user_Email As String, _
		mobile As String, _
		dateOfBirth As Datetime, _
		iDNumber As String, _
		employeeID As long, _
		pOSIDName As String, _
		isSplashHidden As Boolean, _
		pOSPswd As String, _
		since As Datetime, _
		type As String, _
		divisionID As long, _
		departmentID As long, _
		jobTitleID As long, _
		teamID As long, _
		employeeNumber As String, _
		languageId As Integer, _
		longDateFormat As String, _
		shortDateFormat As String, _
		timeZoneOffsetHours As Integer, _
		emergencyContact As String, _
		emergencyRelationship As String, _
		emergencyPhone As String, _
		emergencyMobile As String, _
		cultureID As long, _
		webSiteID As Integer, _
		badgeNo As String, _
		hasHandHeldAccess As Boolean, _
		pOSClockId As String)

    ' Every value is stored as given, with no sentinel substitution. A caller with a missing
    ' number must pass the marker itself, for example Long.MinValue for userID or
    ' MxConstants.DATETIME_NULL for a date. Passing 0 stores 0, which is then indistinguishable
    ' from a genuine zero. _items is still Nothing here, so the first Items read builds its map
    ' from these assignments.
    _userID = userID
    _userName = userName
    _userPassword = userPassword
    _entityID = entityID
    _entityTypeID = entityTypeID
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
    _employeeID = employeeID
    _pOSIDName = pOSIDName
    _isSplashHidden = isSplashHidden
    _pOSPswd = pOSPswd
    _since = since
    _type = type
    _divisionID = divisionID
    _departmentID = departmentID
    _jobTitleID = jobTitleID
    _teamID = teamID
    _employeeNumber = employeeNumber
    ' languageId, timeZoneOffsetHours and webSiteID are Integer parameters. A Long held by the
    ' caller has to be narrowed first, and under Option Strict On that means an explicit CInt,
    ' which throws OverflowException for values outside the Integer range.
    _languageId = languageId
    _longDateFormat = longDateFormat
    _shortDateFormat = shortDateFormat
    _timeZoneOffsetHours = timeZoneOffsetHours
    _emergencyContact = emergencyContact
    _emergencyRelationship = emergencyRelationship
    _emergencyPhone = emergencyPhone
    _emergencyMobile = emergencyMobile
    _cultureID = cultureID
    _webSiteID = webSiteID
    _badgeNo = badgeNo
    _hasHandHeldAccess = hasHandHeldAccess
    _pOSClockId = pOSClockId

End Sub

    ''' <summary>
    ''' Closes the reader once the fields are read. This form suits a reader that yields a single
    ''' row only.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        ' Passing True means this form always closes the reader. Any change to the column mapping
        ' belongs in the two-argument constructor, which does all the reading for both forms.
        Me.New(reader, True)
    End Sub

    ''' <summary>
    ''' Reads the current row by column name and never calls Read itself. Each column name matches
    ''' the property name.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)

    ' A column missing from the row falls back to the sentinel. Missing strings become Nothing
    ' here but String.Empty in the dictionary constructor, so the same data can load differently
    ' depending on its source.
    _userID = DataHelper.TryGetValueFromReader(Of long)(reader, "UserID", long.MinValue)
    _userName = DataHelper.TryGetValueFromReader(Of String)(reader, "UserName", Nothing)
    _userPassword = DataHelper.TryGetValueFromReader(Of String)(reader, "UserPassword", Nothing)
    _entityID = DataHelper.TryGetValueFromReader(Of long)(reader, "EntityID", long.MinValue)
    _entityTypeID = DataHelper.TryGetValueFromReader(Of long)(reader, "EntityTypeID", long.MinValue)
    _title = DataHelper.TryGetValueFromReader(Of String)(reader, "Title", Nothing)
    _firstName = DataHelper.TryGetValueFromReader(Of String)(reader, "FirstName", Nothing)
    _middleName = DataHelper.TryGetValueFromReader(Of String)(reader, "MiddleName", Nothing)
    _lastName = DataHelper.TryGetValueFromReader(Of String)(reader, "LastName", Nothing)
    _address1 = DataHelper.TryGetValueFromReader(Of String)(reader, "Address1", Nothing)
    _address2 = DataHelper.TryGetValueFromReader(Of String)(reader, "Address2", Nothing)
    _city = DataHelper.TryGetValueFromReader(Of String)(reader, "City", Nothing)
    _state = DataHelper.TryGetValueFromReader(Of String)(reader, "State", Nothing)
    _postCode = DataHelper.TryGetValueFromReader(Of String)(reader, "PostCode", Nothing)
    _country = DataHelper.TryGetValueFromReader(Of String)(reader, "Country", Nothing)
    _telephone = DataHelper.TryGetValueFromReader(Of String)(reader, "Telephone", Nothing)
    _fax = DataHelper.TryGetValueFromReader(Of String)(reader, "Fax", Nothing)
    _mailAddress1 = DataHelper.TryGetValueFromReader(Of String)(reader, "MailAddress1", Nothing)
    _mailAddress2 = DataHelper.TryGetValueFromReader(Of String)(reader, "MailAddress2", Nothing)
    _mailCity = DataHelper.TryGetValueFromReader(Of String)(reader, "MailCity", Nothing)
    _mailState = DataHelper.TryGetValueFromReader(Of String)(reader, "MailState", Nothing)
    _mailPostCode = DataHelper.TryGetValueFromReader(Of String)(reader, "MailPostCode", Nothing)
    _mailCountry = DataHelper.TryGetValueFromReader(Of String)(reader, "MailCountry", Nothing)
    ' The JobTitle column is read here as a Long, and the JobTitleID column is read separately
    ' further down. A row may supply either column, both or neither, and each missing one falls
    ' back to Long.MinValue on its own.
    _jobTitle = DataHelper.TryGetValueFromReader(Of long)(reader, "JobTitle", long.MinValue)
    _rank = DataHelper.TryGetValueFromReader(Of String)(reader, "Rank", Nothing)
    _status = DataHelper.TryGetValueFromReader(Of String)(reader, "Status", Nothing)
    _user_Email = DataHelper.TryGetValueFromReader(Of String)(reader, "User_Email", Nothing)
    _mobile = DataHelper.TryGetValueFromReader(Of String)(reader, "Mobile", Nothing)
    ' Dates fall back to MxConstants.DATETIME_NULL, the same marker Empty assigns. On the date
    ' fields, a reader-loaded user with no birth date therefore matches Empty, even though its
    ' missing strings are Nothing where Empty's are String.Empty.
    _dateOfBirth = DataHelper.TryGetValueFromReader(Of Datetime)(reader, "DateOfBirth", RENVATEC.Utilities.MxConstants.DATETIME_NULL)
    _iDNumber = DataHelper.TryGetValueFromReader(Of String)(reader, "IDNumber", Nothing)
    _employeeID = DataHelper.TryGetValueFromReader(Of long)(reader, "EmployeeID", long.MinValue)
    _pOSIDName = DataHelper.TryGetValueFromReader(Of String)(reader, "POSIDName", Nothing)
    _isSplashHidden = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "IsSplashHidden", False)
    _pOSPswd = DataHelper.TryGetValueFromReader(Of String)(reader, "POSPswd", Nothing)
    _since = DataHelper.TryGetValueFromReader(Of Datetime)(reader, "Since", RENVATEC.Utilities.MxConstants.DATETIME_NULL)
    _type = DataHelper.TryGetValueFromReader(Of String)(reader, "Type", Nothing)
    _divisionID = DataHelper.TryGetValueFromReader(Of long)(reader, "DivisionID", long.MinValue)
    _departmentID = DataHelper.TryGetValueFromReader(Of long)(reader, "DepartmentID", long.MinValue)
    _jobTitleID = DataHelper.TryGetValueFromReader(Of long)(reader, "JobTitleID", long.MinValue)
    _teamID = DataHelper.TryGetValueFromReader(Of long)(reader, "TeamID", long.MinValue)
    _employeeNumber = DataHelper.TryGetValueFromReader(Of String)(reader, "EmployeeNumber", Nothing)
    ' The three Integer columns fall back to Integer.MinValue. That way the reader, the dictionary
    ' constructor and Empty all use the same marker for each of those fields.
    _languageId = DataHelper.TryGetValueFromReader(Of Integer)(reader, "LanguageId", Integer.MinValue)
    _longDateFormat = DataHelper.TryGetValueFromReader(Of String)(reader, "LongDateFormat", Nothing)
    _shortDateFormat = DataHelper.TryGetValueFromReader(Of String)(reader, "ShortDateFormat", Nothing)
    _timeZoneOffsetHours = DataHelper.TryGetValueFromReader(Of Integer)(reader, "TimeZoneOffsetHours", Integer.MinValue)
    _emergencyContact = DataHelper.TryGetValueFromReader(Of String)(reader, "EmergencyContact", Nothing)
    _emergencyRelationship = DataHelper.TryGetValueFromReader(Of String)(reader, "EmergencyRelationship", Nothing)
    _emergencyPhone = DataHelper.TryGetValueFromReader(Of String)(reader, "EmergencyPhone", Nothing)
    _emergencyMobile = DataHelper.TryGetValueFromReader(Of String)(reader, "EmergencyMobile", Nothing)
    _cultureID = DataHelper.TryGetValueFromReader(Of long)(reader, "CultureID", long.MinValue)
    _webSiteID = DataHelper.TryGetValueFromReader(Of Integer)(reader, "WebSiteID", Integer.MinValue)
    _badgeNo = DataHelper.TryGetValueFromReader(Of String)(reader, "BadgeNo", Nothing)
    _hasHandHeldAccess = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "HasHandHeldAccess", False)
    ' This is the last column read. The reader therefore stays open and on the same row for every
    ' line above. A column added to the class must be read before the Close below, or it would be
    ' read from a closed reader.
    _pOSClockId = DataHelper.TryGetValueFromReader(Of String)(reader, "POSClockId", Nothing)

		' The reader is closed only after every field has been taken. Callers looping over several
		' rows must pass False, or the first row closes the reader and ends the loop.
		If closeAfterRead Then
			' Closing an IDataReader ends its result set. It does not close the underlying
			' connection unless the reader was opened with CommandBehavior.CloseConnection. If any
			' read above throws, this line is never reached and the reader stays open for the
			' caller to release.
			reader.Close()
		End If

	End Sub

    ''' <summary>
    ''' Keys are the property names, the same keys Items produces, so an Items map can be passed
    ''' straight in. Missing keys give String.Empty for strings, unlike the Nothing the reader
    ''' constructor uses.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)

    ' A Dictionary(Of String, Object), which Items returns, also implements the non-generic
    ' IDictionary, which is why it fits this parameter. Values are looked up through that
    ' dictionary's own comparer. With the default comparer Items uses, a key spelled "userid"
    ' would not match "UserID".
    _userID = DataHelper.TryGetValueFromDictionary(Of long)(dictionary, "UserID", long.MinValue)
    _userName = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "UserName", String.Empty)
    _userPassword = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "UserPassword", String.Empty)
    _entityID = DataHelper.TryGetValueFromDictionary(Of long)(dictionary, "EntityID", long.MinValue)
    _entityTypeID = DataHelper.TryGetValueFromDictionary(Of long)(dictionary, "EntityTypeID", long.MinValue)
    _title = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "Title", String.Empty)
    _firstName = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "FirstName", String.Empty)
    _middleName = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "MiddleName", String.Empty)
    _lastName = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "LastName", String.Empty)
    _address1 = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "Address1", String.Empty)
    _address2 = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "Address2", String.Empty)
    _city = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "City", String.Empty)
    _state = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "State", String.Empty)
    _postCode = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "PostCode", String.Empty)
    _country = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "Country", String.Empty)
    _telephone = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "Telephone", String.Empty)
    _fax = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "Fax", String.Empty)
    _mailAddress1 = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "MailAddress1", String.Empty)
    _mailAddress2 = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "MailAddress2", String.Empty)
    _mailCity = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "MailCity", String.Empty)
    _mailState = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "MailState", String.Empty)
    _mailPostCode = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "MailPostCode", String.Empty)
    _mailCountry = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "MailCountry", String.Empty)
    _jobTitle = DataHelper.TryGetValueFromDictionary(Of long)(dictionary, "JobTitle", long.MinValue)
    _rank = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "Rank", String.Empty)
    _status = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "Status", String.Empty)
    _user_Email = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "User_Email", String.Empty)
    _mobile = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "Mobile", String.Empty)
    _dateOfBirth = DataHelper.TryGetValueFromDictionary(Of Datetime)(dictionary, "DateOfBirth", RENVATEC.Utilities.MxConstants.DATETIME_NULL)
    _iDNumber = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "IDNumber", String.Empty)
    _employeeID = DataHelper.TryGetValueFromDictionary(Of long)(dictionary, "EmployeeID", long.MinValue)
    _pOSIDName = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "POSIDName", String.Empty)
    _isSplashHidden = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "IsSplashHidden", False)
    _pOSPswd = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "POSPswd", String.Empty)
    _since = DataHelper.TryGetValueFromDictionary(Of Datetime)(dictionary, "Since", RENVATEC.Utilities.MxConstants.DATETIME_NULL)
    _type = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "Type", String.Empty)
    _divisionID = DataHelper.TryGetValueFromDictionary(Of long)(dictionary, "DivisionID", long.MinValue)
    _departmentID = DataHelper.TryGetValueFromDictionary(Of long)(dictionary, "DepartmentID", long.MinValue)
    _jobTitleID = DataHelper.TryGetValueFromDictionary(Of long)(dictionary, "JobTitleID", long.MinValue)
    _teamID = DataHelper.TryGetValueFromDictionary(Of long)(dictionary, "TeamID", long.MinValue)
    _employeeNumber = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "EmployeeNumber", String.Empty)
    ' Items boxes LanguageId as an Integer, which matches the Integer type requested here. A round
    ' trip through Items and this constructor therefore needs no widening or narrowing for this
    ' key.
    _languageId = DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "LanguageId", Integer.MinValue)
    _longDateFormat = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "LongDateFormat", String.Empty)
    _shortDateFormat = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "ShortDateFormat", String.Empty)
    _timeZoneOffsetHours = DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "TimeZoneOffsetHours", Integer.MinValue)
    _emergencyContact = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "EmergencyContact", String.Empty)
    _emergencyRelationship = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "EmergencyRelationship", String.Empty)
    _emergencyPhone = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "EmergencyPhone", String.Empty)
    _emergencyMobile = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "EmergencyMobile", String.Empty)
    _cultureID = DataHelper.TryGetValueFromDictionary(Of long)(dictionary, "CultureID", long.MinValue)
    _webSiteID = DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "WebSiteID", Integer.MinValue)
    _badgeNo = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "BadgeNo", String.Empty)
    _hasHandHeldAccess = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "HasHandHeldAccess", False)
    ' Unlike the positional constructor, this one has no fixed order: each value is found by key.
    ' A map with keys in any order loads the same way. Keys this class does not ask for are never
    ' read.
    _pOSClockId = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "POSClockId", String.Empty)

	End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Every property is Overridable. A subclass override that does not call MyBase's setter skips
    ''' both OnPropertyChanged and the reset of _items. Items would then keep returning the value
    ''' from before the change.
    ''' </summary>
    Public Overridable Property UserID() As long
		Get
            ' Getters return the raw field with no sentinel translation. When the UserID column
            ' was absent, callers see Long.MinValue itself, -9,223,372,036,854,775,808, and must
            ' test for it.
            Return _userID
        End Get
        Set(ByVal value As long)
            ' Numeric and Boolean setters compare by value. Assigning the current value raises no
            ' event and keeps the cache. Assigning a sentinel counts as a real change.
            If _userID <> value Then
                _userID = value
                ' The event name is a string literal that has to match the property name exactly.
                ' If the property is renamed and the literal is not, listeners keyed on the
                ' property name stop hearing changes.
                OnPropertyChanged("UserID")
                ' Any single change discards the whole map, so the next Items read rebuilds all 54
                ' entries, not only the one that changed.
                _items = Nothing
            End If
        End Set
	End Property

    ''' <summary>
    ''' String "&lt;&gt;" follows the project's Option Compare setting. Under Option Compare Binary,
    ''' a case-only change such as "ann" to "Ann" is seen as a change and raises UserName. Under
    ''' Option Compare Text the two compare equal, and the Is Nothing test alone cannot catch it.
    ''' </summary>
    Public Overridable Property UserName() As String
		Get
            Return _userName
        End Get
        Set(ByVal value As String)
            ' VB's string "<>" treats Nothing and "" as equal, so the first test alone would
            ' ignore a change between them. The Is Nothing test catches that case, e.g. Nothing to
            ' "" raises UserName. Every string setter below uses the same pair of tests.
            If _userName <> value OrElse (_userName Is Nothing) <> (value Is Nothing) Then
                ' The field is stored before notifying, so handlers read the new value through the
                ' property. _items is cleared only after OnPropertyChanged returns, so a handler
                ' that reads Items during the notification gets the map built before this change,
                ' if one existed.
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
            If _userPassword <> value OrElse (_userPassword Is Nothing) <> (value Is Nothing) Then
                _userPassword = value
                OnPropertyChanged("UserPassword")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property EntityID() As long
		Get
            Return _entityID
        End Get
        Set(ByVal value As long)
            If _entityID <> value Then
                _entityID = value
                OnPropertyChanged("EntityID")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property EntityTypeID() As long
		Get
            Return _entityTypeID
        End Get
        Set(ByVal value As long)
            If _entityTypeID <> value Then
                _entityTypeID = value
                OnPropertyChanged("EntityTypeID")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property Title() As String
		Get
            Return _title
        End Get
        Set(ByVal value As String)
            ' Trace for "Mr" to Nothing: "Mr" <> Nothing treats Nothing as "", so the result is
            ' True and the event fires. Trace for Nothing to Nothing: "" <> "" is False, and both
            ' sides are Nothing, so nothing is stored or raised.
            If _title <> value OrElse (_title Is Nothing) <> (value Is Nothing) Then
                _title = value
                OnPropertyChanged("Title")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property FirstName() As String
		Get
            Return _firstName
        End Get
        Set(ByVal value As String)
            If _firstName <> value OrElse (_firstName Is Nothing) <> (value Is Nothing) Then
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
            If _middleName <> value OrElse (_middleName Is Nothing) <> (value Is Nothing) Then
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
            If _lastName <> value OrElse (_lastName Is Nothing) <> (value Is Nothing) Then
                _lastName = value
                OnPropertyChanged("LastName")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property Address1() As String
		Get
            Return _address1
        End Get
        Set(ByVal value As String)
            If _address1 <> value OrElse (_address1 Is Nothing) <> (value Is Nothing) Then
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
            If _address2 <> value OrElse (_address2 Is Nothing) <> (value Is Nothing) Then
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
            If _city <> value OrElse (_city Is Nothing) <> (value Is Nothing) Then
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
            If _state <> value OrElse (_state Is Nothing) <> (value Is Nothing) Then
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
            If _postCode <> value OrElse (_postCode Is Nothing) <> (value Is Nothing) Then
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
            If _country <> value OrElse (_country Is Nothing) <> (value Is Nothing) Then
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
            If _telephone <> value OrElse (_telephone Is Nothing) <> (value Is Nothing) Then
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
            If _fax <> value OrElse (_fax Is Nothing) <> (value Is Nothing) Then
                _fax = value
                OnPropertyChanged("Fax")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property MailAddress1() As String
		Get
            Return _mailAddress1
        End Get
        Set(ByVal value As String)
            If _mailAddress1 <> value OrElse (_mailAddress1 Is Nothing) <> (value Is Nothing) Then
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
            If _mailAddress2 <> value OrElse (_mailAddress2 Is Nothing) <> (value Is Nothing) Then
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
            If _mailCity <> value OrElse (_mailCity Is Nothing) <> (value Is Nothing) Then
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
            If _mailState <> value OrElse (_mailState Is Nothing) <> (value Is Nothing) Then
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
            If _mailPostCode <> value OrElse (_mailPostCode Is Nothing) <> (value Is Nothing) Then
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
            If _mailCountry <> value OrElse (_mailCountry Is Nothing) <> (value Is Nothing) Then
                _mailCountry = value
                OnPropertyChanged("MailCountry")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property JobTitle() As long
		Get
            Return _jobTitle
        End Get
        Set(ByVal value As long)
            If _jobTitle <> value Then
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
            If _rank <> value OrElse (_rank Is Nothing) <> (value Is Nothing) Then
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
            If _status <> value OrElse (_status Is Nothing) <> (value Is Nothing) Then
                _status = value
                OnPropertyChanged("Status")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property User_Email() As String
		Get
            Return _user_Email
        End Get
        Set(ByVal value As String)
            If _user_Email <> value OrElse (_user_Email Is Nothing) <> (value Is Nothing) Then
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
            If _mobile <> value OrElse (_mobile Is Nothing) <> (value Is Nothing) Then
                _mobile = value
                OnPropertyChanged("Mobile")
                _items = Nothing
            End If
        End Set
	End Property

    ''' <summary>
    ''' Assigning MxConstants.DATETIME_NULL goes through the same tick test as any other date.
    ''' Clearing a birth date raises DateOfBirth only when the stored value had different ticks.
    ''' </summary>
    Public Overridable Property DateOfBirth() As Datetime
		Get
            Return _dateOfBirth
        End Get
        Set(ByVal value As Datetime)
            ' DateTime "<>" compares ticks only and ignores Kind, so changing only Kind (Utc to
            ' Local with the same ticks) raises no event and keeps the stored value.
            If _dateOfBirth <> value Then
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
            If _iDNumber <> value OrElse (_iDNumber Is Nothing) <> (value Is Nothing) Then
                _iDNumber = value
                OnPropertyChanged("IDNumber")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property EmployeeID() As long
		Get
            Return _employeeID
        End Get
        Set(ByVal value As long)
            If _employeeID <> value Then
                _employeeID = value
                OnPropertyChanged("EmployeeID")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property POSIDName() As String
		Get
            Return _pOSIDName
        End Get
        Set(ByVal value As String)
            If _pOSIDName <> value OrElse (_pOSIDName Is Nothing) <> (value Is Nothing) Then
                _pOSIDName = value
                OnPropertyChanged("POSIDName")
                _items = Nothing
            End If
        End Set
	End Property

    ''' <summary>
    ''' A plain value comparison: only a real flip from False to True, or back, raises
    ''' IsSplashHidden and clears the map.
    ''' </summary>
    Public Overridable Property IsSplashHidden() As Boolean
		Get
            Return _isSplashHidden
        End Get
        Set(ByVal value As Boolean)
            If _isSplashHidden <> value Then
                _isSplashHidden = value
                OnPropertyChanged("IsSplashHidden")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property POSPswd() As String
		Get
            Return _pOSPswd
        End Get
        Set(ByVal value As String)
            If _pOSPswd <> value OrElse (_pOSPswd Is Nothing) <> (value Is Nothing) Then
                _pOSPswd = value
                OnPropertyChanged("POSPswd")
                _items = Nothing
            End If
        End Set
	End Property

    ''' <summary>
    ''' Since uses the same tick-only comparison as DateOfBirth, so a change that touches only the
    ''' Kind is ignored here too.
    ''' </summary>
    Public Overridable Property Since() As Datetime
		Get
            Return _since
        End Get
        Set(ByVal value As Datetime)
            If _since <> value Then
                _since = value
                OnPropertyChanged("Since")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property Type() As String
		Get
            Return _type
        End Get
        Set(ByVal value As String)
            If _type <> value OrElse (_type Is Nothing) <> (value Is Nothing) Then
                _type = value
                OnPropertyChanged("Type")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property DivisionID() As long
		Get
            Return _divisionID
        End Get
        Set(ByVal value As long)
            If _divisionID <> value Then
                _divisionID = value
                OnPropertyChanged("DivisionID")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property DepartmentID() As long
		Get
            Return _departmentID
        End Get
        Set(ByVal value As long)
            If _departmentID <> value Then
                _departmentID = value
                OnPropertyChanged("DepartmentID")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property JobTitleID() As long
		Get
            Return _jobTitleID
        End Get
        Set(ByVal value As long)
            If _jobTitleID <> value Then
                _jobTitleID = value
                OnPropertyChanged("JobTitleID")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property TeamID() As long
		Get
            Return _teamID
        End Get
        Set(ByVal value As long)
            If _teamID <> value Then
                _teamID = value
                OnPropertyChanged("TeamID")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property EmployeeNumber() As String
		Get
            Return _employeeNumber
        End Get
        Set(ByVal value As String)
            If _employeeNumber <> value OrElse (_employeeNumber Is Nothing) <> (value Is Nothing) Then
                _employeeNumber = value
                OnPropertyChanged("EmployeeNumber")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property LanguageId() As Integer
		Get
            Return _languageId
        End Get
        Set(ByVal value As Integer)
            If _languageId <> value Then
                _languageId = value
                OnPropertyChanged("LanguageId")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property LongDateFormat() As String
		Get
            Return _longDateFormat
        End Get
        Set(ByVal value As String)
            If _longDateFormat <> value OrElse (_longDateFormat Is Nothing) <> (value Is Nothing) Then
                _longDateFormat = value
                OnPropertyChanged("LongDateFormat")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property ShortDateFormat() As String
		Get
            Return _shortDateFormat
        End Get
        Set(ByVal value As String)
            If _shortDateFormat <> value OrElse (_shortDateFormat Is Nothing) <> (value Is Nothing) Then
                _shortDateFormat = value
                OnPropertyChanged("ShortDateFormat")
                _items = Nothing
            End If
        End Set
	End Property

    ''' <summary>
    ''' With the field at 2, assigning 2 does nothing. Assigning -5 stores -5, raises
    ''' TimeZoneOffsetHours and clears the map. Assigning 40 or Integer.MinValue is accepted the
    ''' same way, because neither this setter nor the constructors enforce any bound.
    ''' </summary>
    Public Overridable Property TimeZoneOffsetHours() As Integer
		Get
            Return _timeZoneOffsetHours
        End Get
        Set(ByVal value As Integer)
            If _timeZoneOffsetHours <> value Then
                _timeZoneOffsetHours = value
                OnPropertyChanged("TimeZoneOffsetHours")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property EmergencyContact() As String
		Get
            Return _emergencyContact
        End Get
        Set(ByVal value As String)
            If _emergencyContact <> value OrElse (_emergencyContact Is Nothing) <> (value Is Nothing) Then
                _emergencyContact = value
                OnPropertyChanged("EmergencyContact")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property EmergencyRelationship() As String
		Get
            Return _emergencyRelationship
        End Get
        Set(ByVal value As String)
            If _emergencyRelationship <> value OrElse (_emergencyRelationship Is Nothing) <> (value Is Nothing) Then
                _emergencyRelationship = value
                OnPropertyChanged("EmergencyRelationship")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property EmergencyPhone() As String
		Get
            Return _emergencyPhone
        End Get
        Set(ByVal value As String)
            If _emergencyPhone <> value OrElse (_emergencyPhone Is Nothing) <> (value Is Nothing) Then
                _emergencyPhone = value
                OnPropertyChanged("EmergencyPhone")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property EmergencyMobile() As String
		Get
            Return _emergencyMobile
        End Get
        Set(ByVal value As String)
            If _emergencyMobile <> value OrElse (_emergencyMobile Is Nothing) <> (value Is Nothing) Then
                _emergencyMobile = value
                OnPropertyChanged("EmergencyMobile")
                _items = Nothing
            End If
        End Set
	End Property

    ''' <summary>
    ''' Compared as a Long, unlike LanguageId and WebSiteID. If Integer.MinValue (-2,147,483,648) is
    ''' assigned here, it widens to a Long that is not Long.MinValue, so it would not read as this
    ''' field's missing marker.
    ''' </summary>
    Public Overridable Property CultureID() As long
		Get
            Return _cultureID
        End Get
        Set(ByVal value As long)
            If _cultureID <> value Then
                _cultureID = value
                OnPropertyChanged("CultureID")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property WebSiteID() As Integer
		Get
            Return _webSiteID
        End Get
        Set(ByVal value As Integer)
            If _webSiteID <> value Then
                _webSiteID = value
                OnPropertyChanged("WebSiteID")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property BadgeNo() As String
		Get
            Return _badgeNo
        End Get
        Set(ByVal value As String)
            If _badgeNo <> value OrElse (_badgeNo Is Nothing) <> (value Is Nothing) Then
                _badgeNo = value
                OnPropertyChanged("BadgeNo")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property HasHandHeldAccess() As Boolean
		Get
            Return _hasHandHeldAccess
        End Get
        Set(ByVal value As Boolean)
            If _hasHandHeldAccess <> value Then
                _hasHandHeldAccess = value
                OnPropertyChanged("HasHandHeldAccess")
                _items = Nothing
            End If
        End Set
	End Property

    Public Overridable Property POSClockId() As String
		Get
            Return _pOSClockId
        End Get
        Set(ByVal value As String)
            If _pOSClockId <> value OrElse (_pOSClockId Is Nothing) <> (value Is Nothing) Then
                _pOSClockId = value
                OnPropertyChanged("POSClockId")
                _items = Nothing
            End If
        End Set
	End Property


#End Region

#Region "Read Only Properties"


#End Region

#Region "Methods"

    ''' <summary>
    ''' Excluded from XML serialization because XmlSerializer cannot serialize a Dictionary.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' Built only on first read after construction or after a setter cleared it. Value-type
            ' fields are boxed into the map, so the map reflects the values at build time.
            If _items Is Nothing Then
                ' Created with the default comparer, so keys are case-sensitive. Items("UserID")
                ' finds its entry, while Items("userID") throws KeyNotFoundException and
                ' TryGetValue returns False.
                _items = New Dictionary(Of String, Object)
                ' Each key must equal its property name, its reader column and its
                ' dictionary-constructor key. Add throws on a duplicate key, so each name may
                ' appear only once.
                _items.Add("UserID", _userID)
                ' Dictionary accepts Nothing as a value, so a string field that is Nothing still
                ' gets its key. ContainsKey("UserName") is True even when the stored value is
                ' Nothing.
                _items.Add("UserName", _userName)
                _items.Add("UserPassword", _userPassword)
                _items.Add("EntityID", _entityID)
                _items.Add("EntityTypeID", _entityTypeID)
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
                ' The DateTime is boxed together with its Kind. DirectCast(Items("DateOfBirth"),
                ' DateTime) therefore returns exactly the stored value.
                _items.Add("DateOfBirth", _dateOfBirth)
                _items.Add("IDNumber", _iDNumber)
                _items.Add("EmployeeID", _employeeID)
                _items.Add("POSIDName", _pOSIDName)
                _items.Add("IsSplashHidden", _isSplashHidden)
                _items.Add("POSPswd", _pOSPswd)
                _items.Add("Since", _since)
                _items.Add("Type", _type)
                _items.Add("DivisionID", _divisionID)
                _items.Add("DepartmentID", _departmentID)
                _items.Add("JobTitleID", _jobTitleID)
                _items.Add("TeamID", _teamID)
                _items.Add("EmployeeNumber", _employeeNumber)
                ' LanguageId, TimeZoneOffsetHours and WebSiteID box as Integer, and a boxed
                ' Integer unboxes only to Integer. DirectCast(Items("LanguageId"), Long) throws
                ' InvalidCastException, while CLng(Items("LanguageId")) converts and works.
                _items.Add("LanguageId", _languageId)
                _items.Add("LongDateFormat", _longDateFormat)
                _items.Add("ShortDateFormat", _shortDateFormat)
                _items.Add("TimeZoneOffsetHours", _timeZoneOffsetHours)
                _items.Add("EmergencyContact", _emergencyContact)
                _items.Add("EmergencyRelationship", _emergencyRelationship)
                _items.Add("EmergencyPhone", _emergencyPhone)
                _items.Add("EmergencyMobile", _emergencyMobile)
                _items.Add("CultureID", _cultureID)
                _items.Add("WebSiteID", _webSiteID)
                _items.Add("BadgeNo", _badgeNo)
                _items.Add("HasHandHeldAccess", _hasHandHeldAccess)
                ' The finished map holds 54 entries, one per field. Dictionary makes no promise
                ' about enumeration order, so consumers should read values by key rather than by
                ' position.
                _items.Add("POSClockId", _pOSClockId)
            End If
            ' The same map instance is returned until a setter clears it. Edits made to the
            ' returned map do not reach the fields, and they stay visible to other callers until
            ' the next change.
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' One shared instance for every caller of Empty.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private Shared _empty As FullUser
    ''' <summary>
    ''' Shared placeholder holding the sentinel value in every field. Since the same object is
    ''' returned each time, any property set through Empty changes it for all later callers.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As FullUser
        Get
            If _empty Is Nothing Then
                ' Built with the parameterless constructor, so before the assignments below every
                ' number is 0 and every string is Nothing. Example: UserID starts at 0, and 0 <>
                ' Long.MinValue, so the new value is stored and UserID is raised.
                _empty = New FullUser()
                With _empty                
						' Values go through the properties, not the fields, so overrides run and
						' OnPropertyChanged fires for each field that differs from its default.
						' The string setters' Is Nothing test is what turns each string from
						' Nothing into String.Empty here. With "<>" alone, every string would stay
						' Nothing.
						.UserID = long.MinValue
                        .UserName = String.Empty
                        .UserPassword = String.Empty
                        .EntityID = long.MinValue
                        .EntityTypeID = long.MinValue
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
                        .JobTitle = long.MinValue
                        .Rank = String.Empty
                        .Status = String.Empty
                        .User_Email = String.Empty
                        .Mobile = String.Empty
                        ' Raises DateOfBirth only if MxConstants.DATETIME_NULL has different ticks
                        ' from DateTime's default. Either way, the field ends up holding the
                        ' constant.
                        .DateOfBirth = RENVATEC.Utilities.MxConstants.DATETIME_NULL
                        .IDNumber = String.Empty
                        .EmployeeID = long.MinValue
                        .POSIDName = String.Empty
                        ' Equal to the field's default, so this assignment changes nothing and
                        ' raises no event. The same applies to HasHandHeldAccess below.
                        .IsSplashHidden = False
                        .POSPswd = String.Empty
                        .Since = RENVATEC.Utilities.MxConstants.DATETIME_NULL
                        .Type = String.Empty
                        .DivisionID = long.MinValue
                        .DepartmentID = long.MinValue
                        .JobTitleID = long.MinValue
                        .TeamID = long.MinValue
                        .EmployeeNumber = String.Empty
                        .LanguageId = Integer.MinValue
                        .LongDateFormat = String.Empty
                        .ShortDateFormat = String.Empty
                        .TimeZoneOffsetHours = Integer.MinValue
                        .EmergencyContact = String.Empty
                        .EmergencyRelationship = String.Empty
                        .EmergencyPhone = String.Empty
                        .EmergencyMobile = String.Empty
                        .CultureID = long.MinValue
                        .WebSiteID = Integer.MinValue
                        .BadgeNo = String.Empty
                        .HasHandHeldAccess = False
                        ' Each setter that fired above also cleared _items. Empty's first Items
                        ' read therefore builds a fresh map of the marker values rather than of
                        ' the defaults.
                        .POSClockId = String.Empty
                    End With
            End If
            ' Callers get this same instance every time. A user loaded from a row with every
            ' column missing carries similar markers but is a different object, with Nothing
            ' strings instead of String.Empty. "Is FullUser.Empty" recognises only this instance.
            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' Builds a new list of the entity's properties on every call, in the order listed. GetProperty
    ''' returns Nothing for a name that matches no public property, so these strings must be kept in
    ''' step with any property rename.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        ' A new collection is built and filled on each call. A caller may change the returned list
        ' without affecting later calls, but the reflection lookups are repeated every time.
        Dim p As New PropertyInfoCollection
        ' A Shared function has no Me, so the type is fixed as FullUser. Even when the function is
        ' called through a subclass name, the lookups run against FullUser and return its
        ' PropertyInfo objects.
        With GetType(FullUser)
            ' GetProperty with only a name matches public properties case-sensitively. Names here
            ' follow the field declaration order, so entry n describes the same value as the nth
            ' positional constructor argument.
            p.Add(.GetProperty("UserID"))
            p.Add(.GetProperty("UserName"))
            p.Add(.GetProperty("UserPassword"))
            p.Add(.GetProperty("EntityID"))
            p.Add(.GetProperty("EntityTypeID"))
            p.Add(.GetProperty("Title"))
            p.Add(.GetProperty("FirstName"))
            p.Add(.GetProperty("MiddleName"))
            p.Add(.GetProperty("LastName"))
            p.Add(.GetProperty("Address1"))
            p.Add(.GetProperty("Address2"))
            p.Add(.GetProperty("City"))
            p.Add(.GetProperty("State"))
            p.Add(.GetProperty("PostCode"))
            p.Add(.GetProperty("Country"))
            p.Add(.GetProperty("Telephone"))
            p.Add(.GetProperty("Fax"))
            p.Add(.GetProperty("MailAddress1"))
            p.Add(.GetProperty("MailAddress2"))
            p.Add(.GetProperty("MailCity"))
            p.Add(.GetProperty("MailState"))
            p.Add(.GetProperty("MailPostCode"))
            p.Add(.GetProperty("MailCountry"))
            p.Add(.GetProperty("JobTitle"))
            p.Add(.GetProperty("Rank"))
            p.Add(.GetProperty("Status"))
            p.Add(.GetProperty("User_Email"))
            p.Add(.GetProperty("Mobile"))
            p.Add(.GetProperty("DateOfBirth"))
            p.Add(.GetProperty("IDNumber"))
            p.Add(.GetProperty("EmployeeID"))
            p.Add(.GetProperty("POSIDName"))
            p.Add(.GetProperty("IsSplashHidden"))
            p.Add(.GetProperty("POSPswd"))
            p.Add(.GetProperty("Since"))
            p.Add(.GetProperty("Type"))
            p.Add(.GetProperty("DivisionID"))
            p.Add(.GetProperty("DepartmentID"))
            p.Add(.GetProperty("JobTitleID"))
            p.Add(.GetProperty("TeamID"))
            p.Add(.GetProperty("EmployeeNumber"))
            p.Add(.GetProperty("LanguageId"))
            p.Add(.GetProperty("LongDateFormat"))
            p.Add(.GetProperty("ShortDateFormat"))
            p.Add(.GetProperty("TimeZoneOffsetHours"))
            p.Add(.GetProperty("EmergencyContact"))
            p.Add(.GetProperty("EmergencyRelationship"))
            p.Add(.GetProperty("EmergencyPhone"))
            p.Add(.GetProperty("EmergencyMobile"))
            p.Add(.GetProperty("CultureID"))
            p.Add(.GetProperty("WebSiteID"))
            p.Add(.GetProperty("BadgeNo"))
            p.Add(.GetProperty("HasHandHeldAccess"))
            ' Items and Empty are public properties too but are not listed. Code walking this
            ' collection sees only the 54 data properties.
            p.Add(.GetProperty("POSClockId"))
        End With
        Return p
    End Function

    ''' <summary>
    ''' Reader columns share the property names, so the reader mapping is the same list as
    ''' PropertyInformation.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        ' Delegates to PropertyInformation, so each call also returns its own new collection. If
        ' reader column names ever differ from property names, this is the one place where the two
        ' lists can be separated.
        Return PropertyInformation()
        End Function

#End Region

End Class
