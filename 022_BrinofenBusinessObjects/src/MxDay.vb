' Holds a record of fourteen values as a validatable entity: three ids and numbers, three dates,
' four strings, a flag and three bytes. It can be built from explicit values, a DataRow, the
' current IDataReader row, a dictionary or an XML element's attributes, and written back out as an
' XML element. Constructors set the fields directly, while the property setters raise a change
' notification only on a real change and then drop the cached Items dictionary. Items is rebuilt
' on demand from the fields and feeds ToString, and PropertyInformation lists the same fourteen
' properties through reflection in the same order.
Imports System.Globalization
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports RENVATEC.Utilities


<Serializable()>
Public Class MxDay
    Inherits Common.Domain.ValidatableEntityBase

#Region "Fields"
    ''' <summary>
    ''' Each backing field is hidden from debugger variable windows, so inspecting an instance shows
    ''' the public properties instead.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _activeDay As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _mXDayID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _dayNumber As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _entityID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _dayOpen As Date
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _dayClose As Date
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _calendarDay As Date
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _title As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _description As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _status As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _exportComplete As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _accountsExportComplete As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _source As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _authorisedBy As String
    ''' <summary>
    ''' Single shared instance created on the first read of Empty and returned to every later
    ''' caller.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private Shared _empty As MxDay
    ''' <summary>
    ''' Cache of the field values keyed by property name. Nothing means stale, and each setter that
    ''' changes a value resets it so the next Items read rebuilds it.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)
#End Region

#Region "Properties"
    Public Overridable Property ActiveDay() As Boolean
        Get
            Return _activeDay
        End Get
        Set(ByVal value As Boolean)
            ' Boxing a Boolean with CObj never yields Nothing, so the first and third clauses are
            ' always false and the test reduces to Not _activeDay.Equals(value). Assigning the
            ' value it already has neither raises a notification nor clears the cache, and the
            ' same holds for every value-typed setter below.
            If (CObj(_activeDay) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _activeDay.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_activeDay) IsNot Nothing)) Then
                _activeDay = value
                ' The field is assigned before the notification, so a handler that reads ActiveDay
                ' already sees the new value.
                Me.OnPropertyChanged("ActiveDay")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property MXDayID() As Long
        Get
            Return _mXDayID
        End Get
        Set(ByVal value As Long)
            ' Example: with MXDayID already 7, assigning 7 skips the block; assigning 8 stores it,
            ' raises the change for MXDayID and clears the cached Items.
            If (CObj(_mXDayID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _mXDayID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_mXDayID) IsNot Nothing)) Then
                _mXDayID = value
                Me.OnPropertyChanged("MXDayID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property DayNumber() As Long
        Get
            Return _dayNumber
        End Get
        Set(ByVal value As Long)
            If (CObj(_dayNumber) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _dayNumber.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_dayNumber) IsNot Nothing)) Then
                _dayNumber = value
                Me.OnPropertyChanged("DayNumber")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property EntityID() As Long
        Get
            Return _entityID
        End Get
        Set(ByVal value As Long)
            If (CObj(_entityID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _entityID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_entityID) IsNot Nothing)) Then
                _entityID = value
                Me.OnPropertyChanged("EntityID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property DayOpen() As Date
        Get
            Return _dayOpen
        End Get
        Set(ByVal value As Date)
            ' Date.Equals compares ticks only, so assigning an equal moment that differs only in
            ' Kind does not count as a change and is not stored.
            If (CObj(_dayOpen) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _dayOpen.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_dayOpen) IsNot Nothing)) Then
                _dayOpen = value
                Me.OnPropertyChanged("DayOpen")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property DayClose() As Date
        Get
            Return _dayClose
        End Get
        Set(ByVal value As Date)
            If (CObj(_dayClose) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _dayClose.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_dayClose) IsNot Nothing)) Then
                _dayClose = value
                Me.OnPropertyChanged("DayClose")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CalendarDay() As Date
        Get
            Return _calendarDay
        End Get
        Set(ByVal value As Date)
            If (CObj(_calendarDay) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _calendarDay.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_calendarDay) IsNot Nothing)) Then
                _calendarDay = value
                Me.OnPropertyChanged("CalendarDay")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            ' For strings all three clauses matter: Nothing to text, text to different text, and
            ' text to Nothing each count as a change, while Nothing to Nothing does not. Testing
            ' _title Is Nothing first means Equals is only reached when the field holds a string.
            ' The comparison is ordinal and case-sensitive, so "abc" to "ABC" fires, and
            ' String.Empty and Nothing count as different.
            If (_title Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _title.Equals(value)) OrElse (value Is Nothing AndAlso _title IsNot Nothing)) Then
                _title = value
                Me.OnPropertyChanged("Title")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            If (_description Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _description.Equals(value)) OrElse (value Is Nothing AndAlso _description IsNot Nothing)) Then
                _description = value
                Me.OnPropertyChanged("Description")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Status and the two export fields are Bytes, so values run from 0 to 255; the row, reader and
    ''' dictionary constructors pass 0 as their fallback.
    ''' </summary>
    Public Overridable Property Status() As Byte
        Get
            Return _status
        End Get
        Set(ByVal value As Byte)
            If (CObj(_status) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _status.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_status) IsNot Nothing)) Then
                _status = value
                Me.OnPropertyChanged("Status")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ExportComplete() As Byte
        Get
            Return _exportComplete
        End Get
        Set(ByVal value As Byte)
            If (CObj(_exportComplete) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _exportComplete.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_exportComplete) IsNot Nothing)) Then
                _exportComplete = value
                Me.OnPropertyChanged("ExportComplete")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property AccountsExportComplete() As Byte
        Get
            Return _accountsExportComplete
        End Get
        Set(ByVal value As Byte)
            If (CObj(_accountsExportComplete) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _accountsExportComplete.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_accountsExportComplete) IsNot Nothing)) Then
                _accountsExportComplete = value
                Me.OnPropertyChanged("AccountsExportComplete")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Source() As String
        Get
            Return _source
        End Get
        Set(ByVal value As String)
            If (_source Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _source.Equals(value)) OrElse (value Is Nothing AndAlso _source IsNot Nothing)) Then
                _source = value
                Me.OnPropertyChanged("Source")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property AuthorisedBy() As String
        Get
            Return _authorisedBy
        End Get
        Set(ByVal value As String)
            If (_authorisedBy Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _authorisedBy.Equals(value)) OrElse (value Is Nothing AndAlso _authorisedBy IsNot Nothing)) Then
                _authorisedBy = value
                Me.OnPropertyChanged("AuthorisedBy")
                _items = Nothing
            End If
        End Set
    End Property
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Leaves every field at its .NET default, so ids are 0 rather than the Long.MinValue fallback
    ''' used by the loading constructors and Empty, and strings are Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Assigns fields directly rather than through the properties, so no change notifications are
    ''' raised and the Items cache, still Nothing, is built on first read.
    ''' </summary>
    Public Sub New(ByVal activeDay As Boolean, ByVal mXDayID As Long, ByVal dayNumber As Long, ByVal entityID As Long, ByVal dayOpen As Date, ByVal dayClose As Date, ByVal calendarDay As Date, ByVal title As String, ByVal description As String, ByVal status As Byte, ByVal exportComplete As Byte, ByVal accountsExportComplete As Byte, ByVal source As String, ByVal authorisedBy As String)
        MyBase.New()

        _activeDay = activeDay
        _mXDayID = mXDayID
        _dayNumber = dayNumber
        _entityID = entityID
        _dayOpen = dayOpen
        _dayClose = dayClose
        _calendarDay = calendarDay
        _title = title
        _description = description
        _status = status
        _exportComplete = exportComplete
        _accountsExportComplete = accountsExportComplete
        _source = source
        _authorisedBy = authorisedBy

    End Sub

    ''' <summary>
    ''' Each column is looked up by its property name, and the helper is given a fallback of False,
    ''' Long.MinValue for the ids, MxConstants.DATETIME_NULL for dates, 0 for bytes and Nothing for
    ''' strings.
    ''' </summary>
    Public Sub New(ByVal row As DataRow)
        MyBase.New()

        _activeDay = MxDataUtility.TryGetValueFromRow(row, "ActiveDay", False)
        _mXDayID = MxDataUtility.TryGetValueFromRow(row, "MXDayID", Long.MinValue)
        _dayNumber = MxDataUtility.TryGetValueFromRow(row, "DayNumber", Long.MinValue)
        _entityID = MxDataUtility.TryGetValueFromRow(row, "EntityID", Long.MinValue)
        _dayOpen = MxDataUtility.TryGetValueFromRow(row, "DayOpen", MxConstants.DATETIME_NULL)
        _dayClose = MxDataUtility.TryGetValueFromRow(row, "DayClose", MxConstants.DATETIME_NULL)
        _calendarDay = MxDataUtility.TryGetValueFromRow(row, "CalendarDay", MxConstants.DATETIME_NULL)
        ' The type argument is written out because a bare Nothing as the fallback gives the
        ' compiler nothing to infer String from.
        _title = MxDataUtility.TryGetValueFromRow(Of String)(row, "Title", Nothing)
        _description = MxDataUtility.TryGetValueFromRow(Of String)(row, "Description", Nothing)
        _status = MxDataUtility.TryGetValueFromRow(row, "Status", CByte(0))
        _exportComplete = MxDataUtility.TryGetValueFromRow(row, "ExportComplete", CByte(0))
        _accountsExportComplete = MxDataUtility.TryGetValueFromRow(row, "AccountsExportComplete", CByte(0))
        _source = MxDataUtility.TryGetValueFromRow(Of String)(row, "Source", Nothing)
        _authorisedBy = MxDataUtility.TryGetValueFromRow(Of String)(row, "AuthorisedBy", Nothing)

    End Sub

    ''' <summary>
    ''' Reads only the row the reader is already positioned on and never calls Read, so the caller
    ''' must have advanced it first; the fallbacks match the DataRow constructor.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        MyBase.New()

        _activeDay = MxDataUtility.TryGetValueFromReader(reader, "ActiveDay", False)
        _mXDayID = MxDataUtility.TryGetValueFromReader(reader, "MXDayID", Long.MinValue)
        _dayNumber = MxDataUtility.TryGetValueFromReader(reader, "DayNumber", Long.MinValue)
        _entityID = MxDataUtility.TryGetValueFromReader(reader, "EntityID", Long.MinValue)
        _dayOpen = MxDataUtility.TryGetValueFromReader(reader, "DayOpen", MxConstants.DATETIME_NULL)
        _dayClose = MxDataUtility.TryGetValueFromReader(reader, "DayClose", MxConstants.DATETIME_NULL)
        _calendarDay = MxDataUtility.TryGetValueFromReader(reader, "CalendarDay", MxConstants.DATETIME_NULL)
        _title = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Title", Nothing)
        _description = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Description", Nothing)
        _status = MxDataUtility.TryGetValueFromReader(reader, "Status", CByte(0))
        _exportComplete = MxDataUtility.TryGetValueFromReader(reader, "ExportComplete", CByte(0))
        _accountsExportComplete = MxDataUtility.TryGetValueFromReader(reader, "AccountsExportComplete", CByte(0))
        _source = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Source", Nothing)
        _authorisedBy = MxDataUtility.TryGetValueFromReader(Of String)(reader, "AuthorisedBy", Nothing)
        ' With the default closeAfterRead of True the reader is closed after this single row. A
        ' caller looping over many rows must pass False and close the reader itself, as
        ' MenuStyleList does for MenuStyle.
        If closeAfterRead Then reader.Close()
    End Sub

    ''' <summary>
    ''' Unlike the row and reader constructors, the string fallbacks here are String.Empty rather
    ''' than Nothing, so ToString shows '' instead of 'null' when those entries are used.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        MyBase.New()

        _activeDay = MxDataUtility.TryGetValueFromDictionary(dictionary, "ActiveDay", False)
        _mXDayID = MxDataUtility.TryGetValueFromDictionary(dictionary, "MXDayID", Long.MinValue)
        _dayNumber = MxDataUtility.TryGetValueFromDictionary(dictionary, "DayNumber", Long.MinValue)
        _entityID = MxDataUtility.TryGetValueFromDictionary(dictionary, "EntityID", Long.MinValue)
        _dayOpen = MxDataUtility.TryGetValueFromDictionary(dictionary, "DayOpen", MxConstants.DATETIME_NULL)
        _dayClose = MxDataUtility.TryGetValueFromDictionary(dictionary, "DayClose", MxConstants.DATETIME_NULL)
        _calendarDay = MxDataUtility.TryGetValueFromDictionary(dictionary, "CalendarDay", MxConstants.DATETIME_NULL)
        _title = MxDataUtility.TryGetValueFromDictionary(dictionary, "Title", String.Empty)
        _description = MxDataUtility.TryGetValueFromDictionary(dictionary, "Description", String.Empty)
        _status = MxDataUtility.TryGetValueFromDictionary(dictionary, "Status", CByte(0))
        _exportComplete = MxDataUtility.TryGetValueFromDictionary(dictionary, "ExportComplete", CByte(0))
        _accountsExportComplete = MxDataUtility.TryGetValueFromDictionary(dictionary, "AccountsExportComplete", CByte(0))
        _source = MxDataUtility.TryGetValueFromDictionary(dictionary, "Source", String.Empty)
        _authorisedBy = MxDataUtility.TryGetValueFromDictionary(dictionary, "AuthorisedBy", String.Empty)
    End Sub

    ''' <summary>
    ''' Reads the attributes ToXmlNode writes, under the same names. node must be an element, since
    ''' Attributes is Nothing for other node kinds, and an absent attribute reaches the helper as
    ''' Nothing because the collection's indexer returns Nothing for an unknown name.
    ''' </summary>
    Public Sub New(node As XmlNode)
        MyBase.New()

        _activeDay = MxDataUtility.TryGetBooleanFromAttribute(node.Attributes("ActiveDay"))
        _mXDayID = MxDataUtility.TryGetLongFromAttribute(node.Attributes("MXDayID"))
        _dayNumber = MxDataUtility.TryGetLongFromAttribute(node.Attributes("DayNumber"))
        _entityID = MxDataUtility.TryGetLongFromAttribute(node.Attributes("EntityID"))
        _dayOpen = MxDataUtility.TryGetDateTimeFromAttribute(node.Attributes("DayOpen"))
        _dayClose = MxDataUtility.TryGetDateTimeFromAttribute(node.Attributes("DayClose"))
        _calendarDay = MxDataUtility.TryGetDateTimeFromAttribute(node.Attributes("CalendarDay"))
        _title = MxDataUtility.TryGetStringFromAttribute(node.Attributes("Title"))
        _description = MxDataUtility.TryGetStringFromAttribute(node.Attributes("Description"))
        _status = MxDataUtility.TryGetByteFromAttribute(node.Attributes("Status"))
        _exportComplete = MxDataUtility.TryGetByteFromAttribute(node.Attributes("ExportComplete"))
        _accountsExportComplete = MxDataUtility.TryGetByteFromAttribute(node.Attributes("AccountsExportComplete"))
        _source = MxDataUtility.TryGetStringFromAttribute(node.Attributes("Source"))
        _authorisedBy = MxDataUtility.TryGetStringFromAttribute(node.Attributes("AuthorisedBy"))
    End Sub
#End Region

#Region "Local Properties"
    ''' <summary>
    ''' Built lazily and kept until a setter changes a value. The value-type entries are boxed
    ''' copies, so a dictionary handed out earlier keeps the old values while the next read returns
    ''' a fresh one. Keys match the property names used by the constructors and ToXmlNode.
    ''' </summary>
    <XmlIgnore()>
    Public Overrides ReadOnly Property Items As Dictionary(Of String, Object)
        Get
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("ActiveDay", _activeDay)
                _items.Add("MXDayID", _mXDayID)
                _items.Add("DayNumber", _dayNumber)
                _items.Add("EntityID", _entityID)
                _items.Add("DayOpen", _dayOpen)
                _items.Add("DayClose", _dayClose)
                _items.Add("CalendarDay", _calendarDay)
                _items.Add("Title", _title)
                _items.Add("Description", _description)
                _items.Add("Status", _status)
                _items.Add("ExportComplete", _exportComplete)
                _items.Add("AccountsExportComplete", _accountsExportComplete)
                _items.Add("Source", _source)
                _items.Add("AuthorisedBy", _authorisedBy)
            End If
            Return _items
        End Get
    End Property
#End Region

#Region "Serialization"
    ''' <summary>
    ''' Creates the element in xml without attaching it, so the caller must append the returned
    ''' element to place it in the document. Each of the fourteen properties becomes one attribute
    ''' of the same name.
    ''' </summary>
    Public Function ToXmlNode(ByVal xml As XmlDocument, ByVal nodeName As String, Optional ByVal dateTimeFormat As String = "g") As XmlElement
        Dim xmlNode As XmlElement = xml.CreateElement(nodeName)
        xmlNode.Attributes.Append(RENVATEC.Utilities.XmlUtilities.CreateAttribute(xml, "ActiveDay", Me.ActiveDay.ToString))
        xmlNode.Attributes.Append(RENVATEC.Utilities.XmlUtilities.CreateAttribute(xml, "MXDayID", Me.MXDayID.ToString))
        xmlNode.Attributes.Append(RENVATEC.Utilities.XmlUtilities.CreateAttribute(xml, "DayNumber", Me.DayNumber.ToString))
        xmlNode.Attributes.Append(RENVATEC.Utilities.XmlUtilities.CreateAttribute(xml, "EntityID", Me.EntityID.ToString))
        ' Dates use dateTimeFormat under the invariant culture. The default "g" writes
        ' month/day/year with hours and minutes only, so seconds and smaller parts are not
        ' written. Integers and bytes use plain ToString, and ActiveDay becomes "True" or "False".
        xmlNode.Attributes.Append(RENVATEC.Utilities.XmlUtilities.CreateAttribute(xml, "DayOpen", Me.DayOpen.ToString(dateTimeFormat, CultureInfo.InvariantCulture)))
        xmlNode.Attributes.Append(RENVATEC.Utilities.XmlUtilities.CreateAttribute(xml, "DayClose", Me.DayClose.ToString(dateTimeFormat, CultureInfo.InvariantCulture)))
        xmlNode.Attributes.Append(RENVATEC.Utilities.XmlUtilities.CreateAttribute(xml, "CalendarDay", Me.CalendarDay.ToString(dateTimeFormat, CultureInfo.InvariantCulture)))
        xmlNode.Attributes.Append(RENVATEC.Utilities.XmlUtilities.CreateAttribute(xml, "Title", Me.Title))
        xmlNode.Attributes.Append(RENVATEC.Utilities.XmlUtilities.CreateAttribute(xml, "Description", Me.Description))
        xmlNode.Attributes.Append(RENVATEC.Utilities.XmlUtilities.CreateAttribute(xml, "Status", Me.Status.ToString))
        xmlNode.Attributes.Append(RENVATEC.Utilities.XmlUtilities.CreateAttribute(xml, "ExportComplete", Me.ExportComplete.ToString))
        xmlNode.Attributes.Append(RENVATEC.Utilities.XmlUtilities.CreateAttribute(xml, "AccountsExportComplete", Me.AccountsExportComplete.ToString))
        xmlNode.Attributes.Append(RENVATEC.Utilities.XmlUtilities.CreateAttribute(xml, "Source", Me.Source))
        xmlNode.Attributes.Append(RENVATEC.Utilities.XmlUtilities.CreateAttribute(xml, "AuthorisedBy", Me.AuthorisedBy))
        Return xmlNode
    End Function
#End Region

#Region "Shared Items"
    ''' <summary>
    ''' Built through the property setters, so some assignments fire change notifications on the new
    ''' instance. ActiveDay = False matches the default and is skipped, while MXDayID moving from 0
    ''' to Long.MinValue and Title moving from Nothing to String.Empty both fire. Every caller
    ''' receives this same instance, so changing a property on it changes Empty for all later
    ''' callers.
    ''' </summary>
    Public Shared ReadOnly Property Empty As MxDay
        Get
            If _empty Is Nothing Then
                _empty = New MxDay()
                With _empty
                    .ActiveDay = False
                    .MXDayID = Long.MinValue
                    .DayNumber = Long.MinValue
                    .EntityID = Long.MinValue
                    .DayOpen = MxConstants.DATETIME_NULL
                    .DayClose = MxConstants.DATETIME_NULL
                    .CalendarDay = MxConstants.DATETIME_NULL
                    .Title = String.Empty
                    .Description = String.Empty
                    .Status = 0
                    .ExportComplete = 0
                    .AccountsExportComplete = 0
                    .Source = String.Empty
                    .AuthorisedBy = String.Empty
                End With
            End If
            Return _empty
        End Get
    End Property
#End Region

#Region "Public Functions"
    ''' <summary>
    ''' Reads through Items, so calling it builds the cache if needed. Boxed value types are never
    ''' Nothing, so only the string entries can print as null. For example, a reader row without a
    ''' Title yields "... Title='null' ..."; dates are formatted with the current culture's
    ''' defaults.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s As New StringBuilder
        s.Append("[MxDay:")
        s.AppendFormat(" {0}='{1:}'", "ActiveDay", If(Items("ActiveDay"), "null"))
        s.AppendFormat(" {0}='{1:}'", "MXDayID", If(Items("MXDayID"), "null"))
        s.AppendFormat(" {0}='{1:}'", "DayNumber", If(Items("DayNumber"), "null"))
        s.AppendFormat(" {0}='{1:}'", "EntityID", If(Items("EntityID"), "null"))
        s.AppendFormat(" {0}='{1:}'", "DayOpen", If(Items("DayOpen"), "null"))
        s.AppendFormat(" {0}='{1:}'", "DayClose", If(Items("DayClose"), "null"))
        s.AppendFormat(" {0}='{1:}'", "CalendarDay", If(Items("CalendarDay"), "null"))
        s.AppendFormat(" {0}='{1:}'", "Title", If(Items("Title"), "null"))
        s.AppendFormat(" {0}='{1:}'", "Description", If(Items("Description"), "null"))
        s.AppendFormat(" {0}='{1:}'", "Status", If(Items("Status"), "null"))
        s.AppendFormat(" {0}='{1:}'", "ExportComplete", If(Items("ExportComplete"), "null"))
        s.AppendFormat(" {0}='{1:}'", "AccountsExportComplete", If(Items("AccountsExportComplete"), "null"))
        s.AppendFormat(" {0}='{1:}'", "Source", If(Items("Source"), "null"))
        s.AppendFormat(" {0}='{1:}'", "AuthorisedBy", If(Items("AuthorisedBy"), "null"))
        s.Append("]")
        Return s.ToString()
    End Function

    ''' <summary>
    ''' Builds a new collection on each call, listing the properties in the same order as Items and
    ''' ToXmlNode. Type.GetProperty returns Nothing for a name with no matching public property, so
    ''' these strings must follow any renaming; GetType(MxDay) is fixed, so subclasses get the same
    ''' list.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim properties As New PropertyInfoCollection
        Dim objectType As Type = GetType(MxDay)
        properties.Add(objectType.GetProperty("ActiveDay"))
        properties.Add(objectType.GetProperty("MXDayID"))
        properties.Add(objectType.GetProperty("DayNumber"))
        properties.Add(objectType.GetProperty("EntityID"))
        properties.Add(objectType.GetProperty("DayOpen"))
        properties.Add(objectType.GetProperty("DayClose"))
        properties.Add(objectType.GetProperty("CalendarDay"))
        properties.Add(objectType.GetProperty("Title"))
        properties.Add(objectType.GetProperty("Description"))
        properties.Add(objectType.GetProperty("Status"))
        properties.Add(objectType.GetProperty("ExportComplete"))
        properties.Add(objectType.GetProperty("AccountsExportComplete"))
        properties.Add(objectType.GetProperty("Source"))
        properties.Add(objectType.GetProperty("AuthorisedBy"))
        Return properties
    End Function

    ''' <summary>
    ''' Returns exactly what PropertyInformation builds, a fresh collection for each call.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        Return PropertyInformation()
    End Function
#End Region

End Class
