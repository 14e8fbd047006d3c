' Holds one staff record, covering login, POS security, clocking, labour and personal fields, and
' builds it from positional arguments, from the current row of an IDataReader, or from a
' dictionary. The eight POS permission flags have two forms: separate Boolean properties, and the
' PosSecurity string with one "Y"/"N" character per flag in PosSecurityIndex order.
' SetPosSecurityDetailFields reads the string into the flags, and CalculatePosSecurity writes the
' flags into the string. Nothing keeps the two in step, so after changing one side a caller must
' call the matching method. Each property setter clears the cached Items dictionary so that the
' next read rebuilds it from the current fields.
Imports Brinofen.Common.Serialization
Imports RENVATEC.Utilities

Namespace BaseSystem.Polling.iPOS

''' <summary>
''' Serializable business object whose public read/write properties make up the record. The packing
''' helpers in the security region sit beside the plain properties and the loaders, and the Items,
''' Empty and PropertyInformation members all list the same 37 fields in the same order.
''' </summary>
<Serializable> _
Public Class Staff
    Inherits MxBusinessObject

#Region "Security Fields Numeric Index on Params"
    ''' <summary>
    ''' Produces a byte array by XML-serialising this instance through SerializationHelper, typed as
    ''' Staff. Items is marked XmlIgnore, so the output carries the public properties and not the
    ''' cached dictionary. Both PosSecurity and the eight flag properties are public, so both go
    ''' into the output as they stand, even when they disagree.
    ''' </summary>
    Public Function Serialise() as Byte()
        Return SerializationHelper.XmlSerialise(Of Staff)(Me).ToArray()
    End Function

    ''' <summary>
    ''' Gives each permission the zero-based position of its character in the PosSecurity string.
    ''' The values run 0 to 7, which is why GetPosSecurityDetail pads to eight characters.
    ''' CalculatePosSecurity appends in this same order, and it must keep doing so or a flag would
    ''' round-trip into the wrong permission.
    ''' </summary>
    Private Enum PosSecurityIndex As Integer
        [Operator] = 0
        Driver = 1
        Manager = 2
        Reports = 3
        UpdateDockets = 4
        CancelDockets = 5
        PayDockets = 6
        ReassignDockets = 7
    End Enum

    ''' <summary>
    ''' Unpacks PosSecurity into the eight flag properties and overwrites any flag values loaded
    ''' from separate columns or dictionary keys. For example, "YNY" pads to "YNYNNNNN", which sets
    ''' Operator and Manager to True and the other six to False. A Nothing, empty or whitespace-only
    ''' string sets all eight to False. Each assignment goes through a setter, so the Items cache is
    ''' cleared.
    ''' </summary>
    Public Sub SetPosSecurityDetailFields()
        Me.PosSecurityOperator = Me.GetPosSecurityDetail(PosSecurityIndex.Operator)
        Me.PosSecurityDriver = Me.GetPosSecurityDetail(PosSecurityIndex.Driver)
        Me.PosSecurityManager = Me.GetPosSecurityDetail(PosSecurityIndex.Manager)
        Me.PosSecurityReports = Me.GetPosSecurityDetail(PosSecurityIndex.Reports)
        Me.PosSecurityUpdateDockets = Me.GetPosSecurityDetail(PosSecurityIndex.UpdateDockets)
        Me.PosSecurityCancelDockets = Me.GetPosSecurityDetail(PosSecurityIndex.CancelDockets)
        Me.PosSecurityPayDockets = Me.GetPosSecurityDetail(PosSecurityIndex.PayDockets)
        Me.PosSecurityReassignDockets = Me.GetPosSecurityDetail(PosSecurityIndex.ReassignDockets)
    End Sub

    ''' <summary>
    ''' Packs the eight flags into a new PosSecurity string of exactly eight "Y"/"N" characters, in
    ''' PosSecurityIndex order. For example, with only Operator and PayDockets set, the result is
    ''' "YNNNNNYN". Any characters beyond the eighth in the old string are dropped, because the
    ''' string is rebuilt from scratch rather than edited.
    ''' </summary>
    Public Sub CalculatePosSecurity()
        ' The builder collects one character per flag, so the finished length is always eight.
        Dim builder = New Text.StringBuilder()
        builder.Append(Me.GetPosSecurityStringValue(Me.PosSecurityOperator))
        builder.Append(Me.GetPosSecurityStringValue(Me.PosSecurityDriver))
        builder.Append(Me.GetPosSecurityStringValue(Me.PosSecurityManager))
        builder.Append(Me.GetPosSecurityStringValue(Me.PosSecurityReports))
        builder.Append(Me.GetPosSecurityStringValue(Me.PosSecurityUpdateDockets))
        builder.Append(Me.GetPosSecurityStringValue(Me.PosSecurityCancelDockets))
        builder.Append(Me.GetPosSecurityStringValue(Me.PosSecurityPayDockets))
        builder.Append(Me.GetPosSecurityStringValue(Me.PosSecurityReassignDockets))
        ' Assigning through the property, not the field, also clears the Items cache.
        Me.PosSecurity = builder.ToString()
    End Sub

    ''' <summary>
    ''' Returns whether the character at position idx of PosSecurity is an uppercase "Y". Callers
    ''' pass PosSecurityIndex values, which widen to Integer, so idx stays within 0 to 7 for every
    ''' call in this class.
    ''' </summary>
    Private Function GetPosSecurityDetail(ByVal idx As Integer) As Boolean
        ' In Visual Basic, comparing a String to Nothing with = treats Nothing as an empty string,
        ' so this catches both Nothing and "". OrElse stops Trim from running on a Nothing
        ' reference. A blank string reads as no permissions at all.
        If Me.PosSecurity = Nothing OrElse Me.PosSecurity.Trim() = "" Then
            Return False
        End If
        ' Padding with "N" lets a short stored string be indexed up to position 7 without going
        ' out of range, and the missing positions count as not granted. The untrimmed string is
        ' indexed, so a leading space moves every flag one place. The comparison is
        ' case-sensitive, so a lowercase "y" reads as False.
        Return Me.PosSecurity.PadRight(8, "N"c)(idx) = "Y"c
    End Function

    ''' <summary>
    ''' Maps a flag to the single character CalculatePosSecurity appends: "Y" for True and "N" for
    ''' False. This is the inverse of the test in GetPosSecurityDetail.
    ''' </summary>
    Private Function GetPosSecurityStringValue(ByVal value As Boolean) As String
        If Not value Then
            Return "N"
        End If
        Return "Y"
    End Function

#End Region

#Region " Auto Generated Properites "

    ''' <summary>
    ''' Backing fields for the public properties, one per record column, each hidden from debugger
    ''' variable windows by DebuggerBrowsable Never so that the debugger shows the properties
    ''' instead. The constructors write these fields directly, bypassing the setters.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _userID As Int64
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _staffKey As Int16
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _staffLogin As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _staffName As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _active As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _administrator As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _posPassword As String
    ''' <summary>
    ''' Packed permission string that GetPosSecurityDetail reads and CalculatePosSecurity writes. It
    ''' is kept separately from the eight Boolean fields below, which hold the unpacked form.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _posSecurity As String
    ''' <summary>
    ''' The first of the eight unpacked permission flags. Their string positions are given by
    ''' PosSecurityIndex, not by the order these fields are declared in.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _posSecurityOperator As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _posSecurityManager As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _posSecurityUpdateDockets As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _posSecurityPayDockets As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _posSecurityDriver As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _posSecurityReports As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _posSecurityCancelDockets As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _posSecurityReassignDockets As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _backOfficePassword As String
    ''' <summary>
    ''' The loaders and Empty default this field and _dateOfBirth to MxConstants.DATETIME_NULL,
    ''' while the parameterless constructor leaves them at the DateTime default.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _backOfficePasswordExpires As DateTime
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _clockOperator As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _clockPassword As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _clockState As Boolean
    ''' <summary>
    ''' The reader and dictionary loaders and Empty default this, _labourSalary, _commissionRate and
    ''' _labourDeptKey to the MinValue of their type, whereas a plain New leaves them at zero.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _labourRate As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _labourSalary As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _labourDeptKey As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _address As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _phone1 As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _phone2 As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _dateOfBirth As DateTime
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _driversLicence As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _eagleDriver As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _tFN As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _availabilityLunch As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _availabilityDinner As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _notes As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _commissionRate As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _availabilityBreakfast As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _isSystemUser As Boolean

    ''' <summary>
    ''' Lazily built snapshot of all 37 fields, keyed by property name. It is Nothing until Items is
    ''' first read and is set back to Nothing by every setter.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)


    ''' <summary>
    ''' Each property below follows the same pattern: the getter returns the field, and the setter
    ''' stores the value and discards the Items cache so that the next Items read reflects the
    ''' change. Overridable lets a derived class intercept reads and writes.
    ''' </summary>
    Public Overridable Property UserID() As Int64
        Get
            Return _userID
        End Get
        Set(ByVal Value As Int64)
            _userID = Value
            ' Clearing the cache here is what stops Items from returning stale values. Any new
            ' setter must do the same.
            _items = Nothing
        End Set
    End Property
    Public Overridable Property StaffKey() As Int16
        Get
            Return _staffKey
        End Get
        Set(ByVal Value As Int16)
            _staffKey = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property StaffLogin() As String
        Get
            Return _staffLogin
        End Get
        Set(ByVal Value As String)
            _staffLogin = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property StaffName() As String
        Get
            Return _staffName
        End Get
        Set(ByVal Value As String)
            _staffName = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal Value As Boolean)
            _active = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property Administrator() As Boolean
        Get
            Return _administrator
        End Get
        Set(ByVal Value As Boolean)
            _administrator = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property PosPassword() As String
        Get
            Return _posPassword
        End Get
        Set(ByVal Value As String)
            _posPassword = Value
            _items = Nothing
        End Set
    End Property
    ''' <summary>
    ''' Setting this string leaves the eight flag properties unchanged. Call
    ''' SetPosSecurityDetailFields afterwards if the flags need to match.
    ''' </summary>
    Public Overridable Property PosSecurity() As String
        Get
            Return _posSecurity
        End Get
        Set(ByVal Value As String)
            _posSecurity = Value
            _items = Nothing
        End Set
    End Property
    ''' <summary>
    ''' Setting any of the eight flag properties leaves PosSecurity unchanged. Call
    ''' CalculatePosSecurity afterwards to store the flags in the string.
    ''' </summary>
    Public Overridable Property PosSecurityOperator() As Boolean
        Get
            Return _posSecurityOperator
        End Get
        Set(ByVal Value As Boolean)
            _posSecurityOperator = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property PosSecurityManager() As Boolean
        Get
            Return _posSecurityManager
        End Get
        Set(ByVal Value As Boolean)
            _posSecurityManager = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property PosSecurityUpdateDockets() As Boolean
        Get
            Return _posSecurityUpdateDockets
        End Get
        Set(ByVal Value As Boolean)
            _posSecurityUpdateDockets = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property PosSecurityPayDockets() As Boolean
        Get
            Return _posSecurityPayDockets
        End Get
        Set(ByVal Value As Boolean)
            _posSecurityPayDockets = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property PosSecurityDriver() As Boolean
        Get
            Return _posSecurityDriver
        End Get
        Set(ByVal Value As Boolean)
            _posSecurityDriver = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property PosSecurityReports() As Boolean
        Get
            Return _posSecurityReports
        End Get
        Set(ByVal Value As Boolean)
            _posSecurityReports = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property PosSecurityCancelDockets() As Boolean
        Get
            Return _posSecurityCancelDockets
        End Get
        Set(ByVal Value As Boolean)
            _posSecurityCancelDockets = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property PosSecurityReassignDockets() As Boolean
        Get
            Return _posSecurityReassignDockets
        End Get
        Set(ByVal Value As Boolean)
            _posSecurityReassignDockets = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property BackOfficePassword() As String
        Get
            Return _backOfficePassword
        End Get
        Set(ByVal Value As String)
            _backOfficePassword = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property BackOfficePasswordExpires() As DateTime
        Get
            Return _backOfficePasswordExpires
        End Get
        Set(ByVal Value As DateTime)
            _backOfficePasswordExpires = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property ClockOperator() As Boolean
        Get
            Return _clockOperator
        End Get
        Set(ByVal Value As Boolean)
            _clockOperator = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property ClockPassword() As String
        Get
            Return _clockPassword
        End Get
        Set(ByVal Value As String)
            _clockPassword = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property ClockState() As Boolean
        Get
            Return _clockState
        End Get
        Set(ByVal Value As Boolean)
            _clockState = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property LabourRate() As Decimal
        Get
            Return _labourRate
        End Get
        Set(ByVal Value As Decimal)
            _labourRate = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property LabourSalary() As Decimal
        Get
            Return _labourSalary
        End Get
        Set(ByVal Value As Decimal)
            _labourSalary = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property LabourDeptKey() As Int32
        Get
            Return _labourDeptKey
        End Get
        Set(ByVal Value As Int32)
            _labourDeptKey = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property Address() As String
        Get
            Return _address
        End Get
        Set(ByVal Value As String)
            _address = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property Phone1() As String
        Get
            Return _phone1
        End Get
        Set(ByVal Value As String)
            _phone1 = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property Phone2() As String
        Get
            Return _phone2
        End Get
        Set(ByVal Value As String)
            _phone2 = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property DateOfBirth() As DateTime
        Get
            Return _dateOfBirth
        End Get
        Set(ByVal Value As DateTime)
            _dateOfBirth = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property DriversLicence() As String
        Get
            Return _driversLicence
        End Get
        Set(ByVal Value As String)
            _driversLicence = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property EagleDriver() As Boolean
        Get
            Return _eagleDriver
        End Get
        Set(ByVal Value As Boolean)
            _eagleDriver = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property TFN() As String
        Get
            Return _tFN
        End Get
        Set(ByVal Value As String)
            _tFN = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property AvailabilityLunch() As String
        Get
            Return _availabilityLunch
        End Get
        Set(ByVal Value As String)
            _availabilityLunch = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property AvailabilityDinner() As String
        Get
            Return _availabilityDinner
        End Get
        Set(ByVal Value As String)
            _availabilityDinner = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property Notes() As String
        Get
            Return _notes
        End Get
        Set(ByVal Value As String)
            _notes = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property CommissionRate() As Decimal
        Get
            Return _commissionRate
        End Get
        Set(ByVal Value As Decimal)
            _commissionRate = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property AvailabilityBreakfast() As String
        Get
            Return _availabilityBreakfast
        End Get
        Set(ByVal Value As String)
            _availabilityBreakfast = Value
            _items = Nothing
        End Set
    End Property
    Public Overridable Property IsSystemUser() As Boolean
        Get
            Return _isSystemUser
        End Get
        Set(ByVal Value As Boolean)
            _isSystemUser = Value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Leaves every field at its language default, meaning zero, Nothing, False and
    ''' DateTime.MinValue, not the sentinel values the loaders and Empty use. XML deserialisation
    ''' needs a public parameterless constructor.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies every argument straight into its field without going through the setters or checking
    ''' anything. PosSecurity and the eight flags are taken as given and are not reconciled with
    ''' each other, so call one of the packing methods if they may disagree.
    ''' </summary>
    Public Sub New(ByVal userID As Int64, ByVal staffKey As Int16, ByVal staffLogin As String, ByVal staffName As String, ByVal active As Boolean, ByVal administrator As Boolean, ByVal posPassword As String, ByVal posSecurity As String, ByVal posSecurityOperator As Boolean, ByVal posSecurityManager As Boolean, ByVal posSecurityUpdateDockets As Boolean, ByVal posSecurityPayDockets As Boolean, ByVal posSecurityDriver As Boolean, ByVal posSecurityReports As Boolean, ByVal posSecurityCancelDockets As Boolean, ByVal posSecurityReassignDockets As Boolean, ByVal backOfficePassword As String, ByVal backOfficePasswordExpires As DateTime, ByVal clockOperator As Boolean, ByVal clockPassword As String, ByVal clockState As Boolean, ByVal labourRate As Decimal, ByVal labourSalary As Decimal, ByVal labourDeptKey As Int32, ByVal address As String, ByVal phone1 As String, ByVal phone2 As String, ByVal dateOfBirth As DateTime, ByVal driversLicence As String, ByVal eagleDriver As Boolean, ByVal tFN As String, ByVal availabilityLunch As String, ByVal availabilityDinner As String, ByVal notes As String, ByVal commissionRate As Decimal, ByVal availabilityBreakfast As String, ByVal isSystemUser As Boolean)
        _userID = userID
        _staffKey = staffKey
        _staffLogin = staffLogin
        _staffName = staffName
        _active = active
        _administrator = administrator
        _posPassword = posPassword
        _posSecurity = posSecurity
        _posSecurityOperator = posSecurityOperator
        _posSecurityManager = posSecurityManager
        _posSecurityUpdateDockets = posSecurityUpdateDockets
        _posSecurityPayDockets = posSecurityPayDockets
        _posSecurityDriver = posSecurityDriver
        _posSecurityReports = posSecurityReports
        _posSecurityCancelDockets = posSecurityCancelDockets
        _posSecurityReassignDockets = posSecurityReassignDockets
        _backOfficePassword = backOfficePassword
        _backOfficePasswordExpires = backOfficePasswordExpires
        _clockOperator = clockOperator
        _clockPassword = clockPassword
        _clockState = clockState
        _labourRate = labourRate
        _labourSalary = labourSalary
        _labourDeptKey = labourDeptKey
        _address = address
        _phone1 = phone1
        _phone2 = phone2
        _dateOfBirth = dateOfBirth
        _driversLicence = driversLicence
        _eagleDriver = eagleDriver
        _tFN = tFN
        _availabilityLunch = availabilityLunch
        _availabilityDinner = availabilityDinner
        _notes = notes
        _commissionRate = commissionRate
        _availabilityBreakfast = availabilityBreakfast
        _isSystemUser = isSystemUser
    End Sub

    ''' <summary>
    ''' Fills every field from the reader's current row, looking up each column by its property
    ''' name. The reader must already be positioned on a row, since this constructor never advances
    ''' it. The default passed for a missing value differs by type: Nothing for strings, False for
    ''' Booleans, MinValue for numbers, and MxConstants.DATETIME_NULL for dates.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _userID = MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "UserID", Int64.MinValue)
        _staffKey = MxDataUtility.TryGetValueFromReader(Of Int16)(reader, "StaffKey", Int16.MinValue)
        _staffLogin = MxDataUtility.TryGetValueFromReader(Of String)(reader, "StaffLogin", Nothing)
        _staffName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "StaffName", Nothing)
        _active = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "Active", False)
        _administrator = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "Administrator", False)
        _posPassword = MxDataUtility.TryGetValueFromReader(Of String)(reader, "PosPassword", Nothing)
        ' PosSecurity and the separate flag columns are read independently, so a row can load
        ' flags that disagree with the string until one of the packing methods is called.
        _posSecurity = MxDataUtility.TryGetValueFromReader(Of String)(reader, "PosSecurity", Nothing)
        _posSecurityOperator = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "PosSecurityOperator", False)
        _posSecurityManager = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "PosSecurityManager", False)
        _posSecurityUpdateDockets = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "PosSecurityUpdateDockets", False)
        _posSecurityPayDockets = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "PosSecurityPayDockets", False)
        _posSecurityDriver = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "PosSecurityDriver", False)
        _posSecurityReports = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "PosSecurityReports", False)
        _posSecurityCancelDockets = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "PosSecurityCancelDockets", False)
        _posSecurityReassignDockets = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "PosSecurityReassignDockets", False)
        _backOfficePassword = MxDataUtility.TryGetValueFromReader(Of String)(reader, "BackOfficePassword", Nothing)
        _backOfficePasswordExpires = MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "BackOfficePasswordExpires", MxConstants.DATETIME_NULL)
        _clockOperator = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "ClockOperator", False)
        _clockPassword = MxDataUtility.TryGetValueFromReader(Of String)(reader, "ClockPassword", Nothing)
        _clockState = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "ClockState", False)
        _labourRate = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "LabourRate", CDec(Decimal.MinValue))
        _labourSalary = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "LabourSalary", CDec(Decimal.MinValue))
        _labourDeptKey = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "LabourDeptKey", CInt(Integer.MinValue))
        _address = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Address", Nothing)
        _phone1 = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Phone1", Nothing)
        _phone2 = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Phone2", Nothing)
        _dateOfBirth = MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "DateOfBirth", MxConstants.DATETIME_NULL)
        _driversLicence = MxDataUtility.TryGetValueFromReader(Of String)(reader, "DriversLicence", Nothing)
        _eagleDriver = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "EagleDriver", False)
        _tFN = MxDataUtility.TryGetValueFromReader(Of String)(reader, "TFN", Nothing)
        _availabilityLunch = MxDataUtility.TryGetValueFromReader(Of String)(reader, "AvailabilityLunch", Nothing)
        _availabilityDinner = MxDataUtility.TryGetValueFromReader(Of String)(reader, "AvailabilityDinner", Nothing)
        _notes = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Notes", Nothing)
        _commissionRate = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "CommissionRate", CDec(Decimal.MinValue))
        _availabilityBreakfast = MxDataUtility.TryGetValueFromReader(Of String)(reader, "AvailabilityBreakfast", Nothing)
        _isSystemUser = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "IsSystemUser", False)
        ' The reader is closed by default. A caller building one Staff per row must pass False, or
        ' the next Read on the closed reader will fail.
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Fills every field from dictionary entries keyed by property name, using the same numeric,
    ''' Boolean and date defaults as the reader constructor. The one difference is that missing
    ''' strings default to String.Empty rather than Nothing, so string fields can be empty or
    ''' Nothing depending on which loader built the object.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        _userID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "UserID", Int64.MinValue)
        _staffKey = MxDataUtility.TryGetValueFromDictionary(Of Int16)(dictionary, "StaffKey", CShort(Int16.MinValue))
        _staffLogin = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "StaffLogin", String.Empty)
        _staffName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "StaffName", String.Empty)
        _active = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "Active", False)
        _administrator = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "Administrator", False)
        _posPassword = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "PosPassword", String.Empty)
        _posSecurity = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "PosSecurity", String.Empty)
        _posSecurityOperator = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "PosSecurityOperator", False)
        _posSecurityManager = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "PosSecurityManager", False)
        _posSecurityUpdateDockets = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "PosSecurityUpdateDockets", False)
        _posSecurityPayDockets = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "PosSecurityPayDockets", False)
        _posSecurityDriver = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "PosSecurityDriver", False)
        _posSecurityReports = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "PosSecurityReports", False)
        _posSecurityCancelDockets = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "PosSecurityCancelDockets", False)
        _posSecurityReassignDockets = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "PosSecurityReassignDockets", False)
        _backOfficePassword = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "BackOfficePassword", String.Empty)
        _backOfficePasswordExpires = MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "BackOfficePasswordExpires", MxConstants.DATETIME_NULL)
        _clockOperator = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "ClockOperator", False)
        _clockPassword = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "ClockPassword", String.Empty)
        _clockState = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "ClockState", False)
        _labourRate = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "LabourRate", CDec(Decimal.MinValue))
        _labourSalary = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "LabourSalary", CDec(Decimal.MinValue))
        _labourDeptKey = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "LabourDeptKey", CInt(Integer.MinValue))
        _address = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Address", String.Empty)
        _phone1 = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Phone1", String.Empty)
        _phone2 = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Phone2", String.Empty)
        _dateOfBirth = MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "DateOfBirth", MxConstants.DATETIME_NULL)
        _driversLicence = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "DriversLicence", String.Empty)
        _eagleDriver = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "EagleDriver", False)
        _tFN = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "TFN", String.Empty)
        _availabilityLunch = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "AvailabilityLunch", String.Empty)
        _availabilityDinner = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "AvailabilityDinner", String.Empty)
        _notes = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Notes", String.Empty)
        _commissionRate = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "CommissionRate", CDec(Decimal.MinValue))
        _availabilityBreakfast = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "AvailabilityBreakfast", String.Empty)
        _isSystemUser = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "IsSystemUser", False)
    End Sub

    ''' <summary>
    ''' Exposes the record as a name-to-value dictionary that overrides the base class member and is
    ''' kept out of XML by XmlIgnore. It is built on first read and reused until any setter clears
    ''' it. The same instance is returned each time, so edits made to it by a caller never reach the
    ''' fields, and they are lost once a setter discards the cache.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            ' The rebuild runs only when a setter, or a fresh object, has left the cache empty.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                ' Dictionary.Add throws on a repeated key, so each name must appear only once.
                ' Value-type fields are boxed as they stand at this moment, so later field changes
                ' are seen only after a rebuild.
                _items.Add("UserID", _userID)
                _items.Add("StaffKey", _staffKey)
                _items.Add("StaffLogin", _staffLogin)
                _items.Add("StaffName", _staffName)
                _items.Add("Active", _active)
                _items.Add("Administrator", _administrator)
                _items.Add("PosPassword", _posPassword)
                _items.Add("PosSecurity", _posSecurity)
                _items.Add("PosSecurityOperator", _posSecurityOperator)
                _items.Add("PosSecurityManager", _posSecurityManager)
                _items.Add("PosSecurityUpdateDockets", _posSecurityUpdateDockets)
                _items.Add("PosSecurityPayDockets", _posSecurityPayDockets)
                _items.Add("PosSecurityDriver", _posSecurityDriver)
                _items.Add("PosSecurityReports", _posSecurityReports)
                _items.Add("PosSecurityCancelDockets", _posSecurityCancelDockets)
                _items.Add("PosSecurityReassignDockets", _posSecurityReassignDockets)
                _items.Add("BackOfficePassword", _backOfficePassword)
                _items.Add("BackOfficePasswordExpires", _backOfficePasswordExpires)
                _items.Add("ClockOperator", _clockOperator)
                _items.Add("ClockPassword", _clockPassword)
                _items.Add("ClockState", _clockState)
                _items.Add("LabourRate", _labourRate)
                _items.Add("LabourSalary", _labourSalary)
                _items.Add("LabourDeptKey", _labourDeptKey)
                _items.Add("Address", _address)
                _items.Add("Phone1", _phone1)
                _items.Add("Phone2", _phone2)
                _items.Add("DateOfBirth", _dateOfBirth)
                _items.Add("DriversLicence", _driversLicence)
                _items.Add("EagleDriver", _eagleDriver)
                _items.Add("TFN", _tFN)
                _items.Add("AvailabilityLunch", _availabilityLunch)
                _items.Add("AvailabilityDinner", _availabilityDinner)
                _items.Add("Notes", _notes)
                _items.Add("CommissionRate", _commissionRate)
                _items.Add("AvailabilityBreakfast", _availabilityBreakfast)
                _items.Add("IsSystemUser", _isSystemUser)
            End If
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' Backing store for the shared Empty instance, created on first access and then reused for the
    ''' lifetime of the application domain.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private Shared _empty As Brinofen.BusinessObjects.BaseSystem.Polling.iPOS.Staff
    ''' <summary>
    ''' Returns one shared Staff whose fields hold the same sentinel values the dictionary
    ''' constructor uses for missing entries. Every caller gets the same object, so setting a
    ''' property on it changes what all later callers of Empty see.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As Brinofen.BusinessObjects.BaseSystem.Polling.iPOS.Staff
        Get
            ' Only the first access builds the instance. Later accesses return it unchanged.
            If _empty Is Nothing Then
                _empty = New Brinofen.BusinessObjects.BaseSystem.Polling.iPOS.Staff
                ' These assignments go through the setters, so each one also clears the new
                ' instance's Items cache. Its Items is therefore built on first read from these
                ' values.
                _empty.UserID = Int64.MinValue
                _empty.StaffKey = Int16.MinValue
                _empty.StaffLogin = String.Empty
                _empty.StaffName = String.Empty
                _empty.Active = False
                _empty.Administrator = False
                _empty.PosPassword = String.Empty
                _empty.PosSecurity = String.Empty
                _empty.PosSecurityOperator = False
                _empty.PosSecurityManager = False
                _empty.PosSecurityUpdateDockets = False
                _empty.PosSecurityPayDockets = False
                _empty.PosSecurityDriver = False
                _empty.PosSecurityReports = False
                _empty.PosSecurityCancelDockets = False
                _empty.PosSecurityReassignDockets = False
                _empty.BackOfficePassword = String.Empty
                ' The DATETIME_NULL dates and MinValue numbers here match the loader defaults, so
                ' a comparison against Empty treats a missing value and an Empty field the same
                ' way.
                _empty.BackOfficePasswordExpires = MxConstants.DATETIME_NULL
                _empty.ClockOperator = False
                _empty.ClockPassword = String.Empty
                _empty.ClockState = False
                _empty.LabourRate = Decimal.MinValue
                _empty.LabourSalary = Decimal.MinValue
                _empty.LabourDeptKey = Integer.MinValue
                _empty.Address = String.Empty
                _empty.Phone1 = String.Empty
                _empty.Phone2 = String.Empty
                _empty.DateOfBirth = MxConstants.DATETIME_NULL
                _empty.DriversLicence = String.Empty
                _empty.EagleDriver = False
                _empty.TFN = String.Empty
                _empty.AvailabilityLunch = String.Empty
                _empty.AvailabilityDinner = String.Empty
                _empty.Notes = String.Empty
                _empty.CommissionRate = Decimal.MinValue
                _empty.AvailabilityBreakfast = String.Empty
                _empty.IsSystemUser = False
            End If
            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' Builds a new collection of the reflected properties, in the same order as Items and the
    ''' constructors. Type.GetProperty returns Nothing for a name that matches no public property,
    ''' so each string here must be updated when a property is renamed. Adding a field means
    ''' updating this list, Items, Empty, both loaders and the positional constructor.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim infoCollection As PropertyInfoCollection = New PropertyInfoCollection
        ' Only public properties declared on Staff are looked up by name. Properties of the base
        ' class are not listed.
        Dim type As Type = GetType(Brinofen.BusinessObjects.BaseSystem.Polling.iPOS.Staff)
        infoCollection.Add(type.GetProperty("UserID"))
        infoCollection.Add(type.GetProperty("StaffKey"))
        infoCollection.Add(type.GetProperty("StaffLogin"))
        infoCollection.Add(type.GetProperty("StaffName"))
        infoCollection.Add(type.GetProperty("Active"))
        infoCollection.Add(type.GetProperty("Administrator"))
        infoCollection.Add(type.GetProperty("PosPassword"))
        infoCollection.Add(type.GetProperty("PosSecurity"))
        infoCollection.Add(type.GetProperty("PosSecurityOperator"))
        infoCollection.Add(type.GetProperty("PosSecurityManager"))
        infoCollection.Add(type.GetProperty("PosSecurityUpdateDockets"))
        infoCollection.Add(type.GetProperty("PosSecurityPayDockets"))
        infoCollection.Add(type.GetProperty("PosSecurityDriver"))
        infoCollection.Add(type.GetProperty("PosSecurityReports"))
        infoCollection.Add(type.GetProperty("PosSecurityCancelDockets"))
        infoCollection.Add(type.GetProperty("PosSecurityReassignDockets"))
        infoCollection.Add(type.GetProperty("BackOfficePassword"))
        infoCollection.Add(type.GetProperty("BackOfficePasswordExpires"))
        infoCollection.Add(type.GetProperty("ClockOperator"))
        infoCollection.Add(type.GetProperty("ClockPassword"))
        infoCollection.Add(type.GetProperty("ClockState"))
        infoCollection.Add(type.GetProperty("LabourRate"))
        infoCollection.Add(type.GetProperty("LabourSalary"))
        infoCollection.Add(type.GetProperty("LabourDeptKey"))
        infoCollection.Add(type.GetProperty("Address"))
        infoCollection.Add(type.GetProperty("Phone1"))
        infoCollection.Add(type.GetProperty("Phone2"))
        infoCollection.Add(type.GetProperty("DateOfBirth"))
        infoCollection.Add(type.GetProperty("DriversLicence"))
        infoCollection.Add(type.GetProperty("EagleDriver"))
        infoCollection.Add(type.GetProperty("TFN"))
        infoCollection.Add(type.GetProperty("AvailabilityLunch"))
        infoCollection.Add(type.GetProperty("AvailabilityDinner"))
        infoCollection.Add(type.GetProperty("Notes"))
        infoCollection.Add(type.GetProperty("CommissionRate"))
        infoCollection.Add(type.GetProperty("AvailabilityBreakfast"))
        infoCollection.Add(type.GetProperty("IsSystemUser"))
        Return infoCollection
    End Function

    ''' <summary>
    ''' Returns the same property list as PropertyInformation, so the set of reader columns is taken
    ''' to be exactly the property set. That matches the column names the reader constructor asks
    ''' for, one per property.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        Return PropertyInformation()
    End Function

#End Region

End Class

End Namespace
