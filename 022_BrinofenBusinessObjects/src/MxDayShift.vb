' Holds one shift record of a day as a change-notifying entity. It can be built from a DataRow, an
' IDataReader, an IDictionary or an XML element, and written back out as XML attributes.
' Constructors fill the private fields directly, so loading raises no change events. Each setter
' raises OnPropertyChanged only when the value really changes, and then drops the cached Items
' dictionary; the Items getter rebuilds it from the fields on its next read. PropertyInformation
' lists the fifteen properties in a fixed order, and ReaderPropertyInformation hands that list to
' MxDayShiftList.CreateReader.
Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities
Imports System.Collections.Generic
Imports System.Diagnostics.CodeAnalysis

<Serializable()> _
Public Class MxDayShift
    Inherits EntityBase

    ''' <summary>
    ''' Convenience constructor for a new shift. The record ID and ShiftType are 0, and the title is
    ''' used for both Title and Description. Both export flags and the register and clerk IDs are 0,
    ''' and Source, AuthorisedBy and ClerkName are empty strings. For example, New(7, 2, open,
    ''' close, "Late") gives MXDayID 7, ShiftNumber 2, and "Late" as both Title and Description.
    ''' </summary>
    Public Sub New(mXDayID As Long, shiftNumber As Long, shiftOpen As DateTime, shiftClose As DateTime, title As String)
        Me.New(0, mXDayID, 0, shiftNumber, shiftOpen, shiftClose, title, title, 0, 0, String.Empty, String.Empty, 0, 0, String.Empty)
    End Sub

    ''' <summary>
    ''' Backing fields are hidden from the debugger so only the properties show there; constructors
    ''' write them directly so no change event fires while loading.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _mXDayShiftID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _mXDayID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _shiftType As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _shiftNumber As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _shiftOpen As DateTime
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _shiftClose As DateTime
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _title As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _description As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _exportComplete As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _accountsExportComplete As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _source As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _authorisedBy As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _registerID As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _clerkID As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _clerkName As String

    ''' <summary>
    ''' Identity of the shift record; the row, reader and dictionary constructors and Empty all use
    ''' Long.MinValue as its fallback.
    ''' </summary>
    Public Overridable Property MXDayShiftID() As Long
        Get
            Return _mXDayShiftID
        End Get
        Set(value As Long)
            ' Long is a value type, so CObj boxes it and the result is never Nothing; the whole
            ' test reduces to Not _mXDayShiftID.Equals(value). Setting 5 over 5 does nothing,
            ' while setting 6 over 5 stores the value, raises the event and clears the Items
            ' cache. The same reduction holds for every numeric, Byte and DateTime setter below.
            If CObj(_mXDayShiftID) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse (CObj(value) IsNot Nothing AndAlso Not _mXDayShiftID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_mXDayShiftID) IsNot Nothing) Then
                _mXDayShiftID = value
                OnPropertyChanged("MXDayShiftID")
                ' Items holds the field values as they were when it was built, so it must be
                ' discarded here or it would keep reporting the old value.
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property MXDayID() As Long
        Get
            Return _mXDayID
        End Get
        Set(value As Long)
            ' MxDayShiftList.FindByDayId filters on this value, so changing it moves the shift
            ' into a different day's result.
            If CObj(_mXDayID) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse (CObj(value) IsNot Nothing AndAlso Not _mXDayID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_mXDayID) IsNot Nothing) Then
                _mXDayID = value
                OnPropertyChanged("MXDayID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShiftType() As Byte
        Get
            Return _shiftType
        End Get
        Set(value As Byte)
            If CObj(_shiftType) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse (CObj(value) IsNot Nothing AndAlso Not _shiftType.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_shiftType) IsNot Nothing) Then
                _shiftType = value
                OnPropertyChanged("ShiftType")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShiftNumber() As Long
        Get
            Return _shiftNumber
        End Get
        Set(value As Long)
            If CObj(_shiftNumber) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse (CObj(value) IsNot Nothing AndAlso Not _shiftNumber.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_shiftNumber) IsNot Nothing) Then
                _shiftNumber = value
                OnPropertyChanged("ShiftNumber")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShiftOpen() As DateTime
        Get
            Return _shiftOpen
        End Get
        Set(value As DateTime)
            ' DateTime.Equals compares ticks only, so two values with the same ticks but a
            ' different Kind count as equal and raise no event.
            If CObj(_shiftOpen) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse (CObj(value) IsNot Nothing AndAlso Not _shiftOpen.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_shiftOpen) IsNot Nothing) Then
                _shiftOpen = value
                OnPropertyChanged("ShiftOpen")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShiftClose() As DateTime
        Get
            Return _shiftClose
        End Get
        Set(value As DateTime)
            If CObj(_shiftClose) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse (CObj(value) IsNot Nothing AndAlso Not _shiftClose.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_shiftClose) IsNot Nothing) Then
                _shiftClose = value
                OnPropertyChanged("ShiftClose")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Title() As String
        Get
            Return _title
        End Get
        Set(value As String)
            ' For strings the test is a real null check: Nothing to "A", "A" to Nothing and "A" to
            ' "B" all count as changes, while "A" to "A" does not. String.Equals is ordinal and
            ' case-sensitive, so "a" over "A" is a change.
            If _title Is Nothing AndAlso value IsNot Nothing OrElse (value IsNot Nothing AndAlso Not _title.Equals(value) OrElse value Is Nothing AndAlso _title IsNot Nothing) Then
                _title = value
                OnPropertyChanged("Title")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Description() As String
        Get
            Return _description
        End Get
        Set(value As String)
            If _description Is Nothing AndAlso value IsNot Nothing OrElse (value IsNot Nothing AndAlso Not _description.Equals(value) OrElse value Is Nothing AndAlso _description IsNot Nothing) Then
                _description = value
                OnPropertyChanged("Description")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ExportComplete() As Byte
        Get
            Return _exportComplete
        End Get
        Set(value As Byte)
            If CObj(_exportComplete) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse (CObj(value) IsNot Nothing AndAlso Not _exportComplete.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_exportComplete) IsNot Nothing) Then
                _exportComplete = value
                OnPropertyChanged("ExportComplete")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property AccountsExportComplete() As Byte
        Get
            Return _accountsExportComplete
        End Get
        Set(value As Byte)
            If CObj(_accountsExportComplete) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse (CObj(value) IsNot Nothing AndAlso Not _accountsExportComplete.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_accountsExportComplete) IsNot Nothing) Then
                _accountsExportComplete = value
                OnPropertyChanged("AccountsExportComplete")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Source() As String
        Get
            Return _source
        End Get
        Set(value As String)
            If _source Is Nothing AndAlso value IsNot Nothing OrElse (value IsNot Nothing AndAlso Not _source.Equals(value) OrElse value Is Nothing AndAlso _source IsNot Nothing) Then
                _source = value
                OnPropertyChanged("Source")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property AuthorisedBy() As String
        Get
            Return _authorisedBy
        End Get
        Set(value As String)
            If _authorisedBy Is Nothing AndAlso value IsNot Nothing OrElse (value IsNot Nothing AndAlso Not _authorisedBy.Equals(value) OrElse value Is Nothing AndAlso _authorisedBy IsNot Nothing) Then
                _authorisedBy = value
                OnPropertyChanged("AuthorisedBy")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property RegisterID() As Integer
        Get
            Return _registerID
        End Get
        Set(value As Integer)
            If CObj(_registerID) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse (CObj(value) IsNot Nothing AndAlso Not _registerID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_registerID) IsNot Nothing) Then
                _registerID = value
                OnPropertyChanged("RegisterID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ClerkID() As Integer
        Get
            Return _clerkID
        End Get
        Set(value As Integer)
            If CObj(_clerkID) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse (CObj(value) IsNot Nothing AndAlso Not _clerkID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_clerkID) IsNot Nothing) Then
                _clerkID = value
                OnPropertyChanged("ClerkID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ClerkName() As String
        Get
            Return _clerkName
        End Get
        Set(value As String)
            If _clerkName Is Nothing AndAlso value IsNot Nothing OrElse (value IsNot Nothing AndAlso Not _clerkName.Equals(value) OrElse value Is Nothing AndAlso _clerkName IsNot Nothing) Then
                _clerkName = value
                OnPropertyChanged("ClerkName")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Leaves every field at its type default (0, Nothing or the default DateTime); Empty starts
    ''' from this before its setters run.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Assigns every field exactly as given, with no checks and no change events. The parameter
    ''' order matches the property order in PropertyInformation.
    ''' </summary>
    Public Sub New(mXDayShiftID As Long, mXDayID As Long, shiftType As Byte, shiftNumber As Long, shiftOpen As DateTime, shiftClose As DateTime, title As String, description As String, exportComplete As Byte, accountsExportComplete As Byte, source As String, authorisedBy As String, registerID As Integer, clerkID As Integer, clerkName As String)
        _mXDayShiftID = mXDayShiftID
        _mXDayID = mXDayID
        _shiftType = shiftType
        _shiftNumber = shiftNumber
        _shiftOpen = shiftOpen
        _shiftClose = shiftClose
        _title = title
        _description = description
        _exportComplete = exportComplete
        _accountsExportComplete = accountsExportComplete
        _source = source
        _authorisedBy = authorisedBy
        _registerID = registerID
        _clerkID = clerkID
        _clerkName = clerkName
    End Sub

    ''' <summary>
    ''' Each column is looked up by name through MxDataUtility with a per-column fallback: MinValue
    ''' for numbers, MxConstants.DATETIME_NULL for dates and Nothing for strings.
    ''' </summary>
    Public Sub New(row As DataRow)
        _mXDayShiftID = MxDataUtility.TryGetValueFromRow(row, "MXDayShiftID", Long.MinValue)
        _mXDayID = MxDataUtility.TryGetValueFromRow(row, "MXDayID", Long.MinValue)
        _shiftType = MxDataUtility.TryGetValueFromRow(row, "ShiftType", Byte.MinValue)
        _shiftNumber = MxDataUtility.TryGetValueFromRow(row, "ShiftNumber", Long.MinValue)
        ' Dates use MxConstants.DATETIME_NULL as their fallback rather than a MinValue, the same
        ' value Empty gives ShiftOpen and ShiftClose.
        _shiftOpen = MxDataUtility.TryGetValueFromRow(row, "ShiftOpen", MxConstants.DATETIME_NULL)
        _shiftClose = MxDataUtility.TryGetValueFromRow(row, "ShiftClose", MxConstants.DATETIME_NULL)
        _title = MxDataUtility.TryGetValueFromRow(Of String)(row, "Title", Nothing)
        _description = MxDataUtility.TryGetValueFromRow(Of String)(row, "Description", Nothing)
        _exportComplete = MxDataUtility.TryGetValueFromRow(row, "ExportComplete", Byte.MinValue)
        _accountsExportComplete = MxDataUtility.TryGetValueFromRow(row, "AccountsExportComplete", Byte.MinValue)
        _source = MxDataUtility.TryGetValueFromRow(Of String)(row, "Source", Nothing)
        _authorisedBy = MxDataUtility.TryGetValueFromRow(Of String)(row, "AuthorisedBy", Nothing)
        ' Integer columns fall back to Integer.MinValue, the same value Empty uses for RegisterID
        ' and ClerkID.
        _registerID = MxDataUtility.TryGetValueFromRow(row, "RegisterID", Integer.MinValue)
        _clerkID = MxDataUtility.TryGetValueFromRow(row, "ClerkID", Integer.MinValue)
        _clerkName = MxDataUtility.TryGetValueFromRow(Of String)(row, "ClerkName", Nothing)
    End Sub

    ''' <summary>
    ''' Reads only the row the reader is positioned on, so the caller must already have called Read.
    ''' With the default closeAfterRead of True the reader is closed afterwards; MxDayShiftList
    ''' passes False so its loop can keep reading.
    ''' </summary>
    Public Sub New(reader As IDataReader, Optional closeAfterRead As Boolean = True)
        _mXDayShiftID = MxDataUtility.TryGetValueFromReader(reader, "MXDayShiftID", Long.MinValue)
        _mXDayID = MxDataUtility.TryGetValueFromReader(reader, "MXDayID", Long.MinValue)
        _shiftType = MxDataUtility.TryGetValueFromReader(reader, "ShiftType", Byte.MinValue)
        _shiftNumber = MxDataUtility.TryGetValueFromReader(reader, "ShiftNumber", Long.MinValue)
        _shiftOpen = MxDataUtility.TryGetValueFromReader(reader, "ShiftOpen", MxConstants.DATETIME_NULL)
        _shiftClose = MxDataUtility.TryGetValueFromReader(reader, "ShiftClose", MxConstants.DATETIME_NULL)
        _title = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Title", Nothing)
        _description = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Description", Nothing)
        _exportComplete = MxDataUtility.TryGetValueFromReader(reader, "ExportComplete", Byte.MinValue)
        _accountsExportComplete = MxDataUtility.TryGetValueFromReader(reader, "AccountsExportComplete", Byte.MinValue)
        _source = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Source", Nothing)
        _authorisedBy = MxDataUtility.TryGetValueFromReader(Of String)(reader, "AuthorisedBy", Nothing)
        _registerID = MxDataUtility.TryGetValueFromReader(reader, "RegisterID", Integer.MinValue)
        _clerkID = MxDataUtility.TryGetValueFromReader(reader, "ClerkID", Integer.MinValue)
        _clerkName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "ClerkName", Nothing)

        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same fallbacks as the DataRow constructor except for strings. Here they fall back
    ''' to String.Empty instead of Nothing, so a dictionary without a Title key gives Title "" where
    ''' the row and reader constructors would give Nothing.
    ''' </summary>
    Public Sub New(dictionary As IDictionary)
        _mXDayShiftID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "MXDayShiftID", Long.MinValue)
        _mXDayID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "MXDayID", Long.MinValue)
        _shiftType = MxDataUtility.TryGetValueFromDictionary(Of Byte)(dictionary, "ShiftType", Byte.MinValue)
        _shiftNumber = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "ShiftNumber", Long.MinValue)
        _shiftOpen = MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "ShiftOpen", MxConstants.DATETIME_NULL)
        _shiftClose = MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "ShiftClose", MxConstants.DATETIME_NULL)
        _title = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Title", String.Empty)
        _description = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Description", String.Empty)
        _exportComplete = MxDataUtility.TryGetValueFromDictionary(Of Byte)(dictionary, "ExportComplete", Byte.MinValue)
        _accountsExportComplete = MxDataUtility.TryGetValueFromDictionary(Of Byte)(dictionary, "AccountsExportComplete", Byte.MinValue)
        _source = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Source", String.Empty)
        _authorisedBy = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "AuthorisedBy", String.Empty)
        _registerID = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "RegisterID", Integer.MinValue)
        _clerkID = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "ClerkID", Integer.MinValue)
        _clerkName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "ClerkName", String.Empty)

    End Sub

    ''' <summary>
    ''' Reads each value from an attribute of the node with a type-specific helper; the attribute
    ''' names are the ones ToXmlNode writes.
    ''' </summary>
    Public Sub New(node As Xml.XmlNode)
        ' Only element nodes have an Attributes collection; for other node kinds node.Attributes
        ' is Nothing and this indexing throws, so node must be an element.
        _mXDayShiftID = MxDataUtility.TryGetLongFromAttribute(node.Attributes("MXDayShiftID"))
        _mXDayID = MxDataUtility.TryGetLongFromAttribute(node.Attributes("MXDayID"))
        _shiftType = MxDataUtility.TryGetByteFromAttribute(node.Attributes("ShiftType"))
        _shiftNumber = MxDataUtility.TryGetLongFromAttribute(node.Attributes("ShiftNumber"))
        _shiftOpen = MxDataUtility.TryGetDateTimeFromAttribute(node.Attributes("ShiftOpen"))
        _shiftClose = MxDataUtility.TryGetDateTimeFromAttribute(node.Attributes("ShiftClose"))
        _title = MxDataUtility.TryGetStringFromAttribute(node.Attributes("Title"))
        _description = MxDataUtility.TryGetStringFromAttribute(node.Attributes("Description"))
        _exportComplete = MxDataUtility.TryGetByteFromAttribute(node.Attributes("ExportComplete"))
        _accountsExportComplete = MxDataUtility.TryGetByteFromAttribute(node.Attributes("AccountsExportComplete"))
        _source = MxDataUtility.TryGetStringFromAttribute(node.Attributes("Source"))
        _authorisedBy = MxDataUtility.TryGetStringFromAttribute(node.Attributes("AuthorisedBy"))
        _registerID = MxDataUtility.TryGetIntegerFromAttribute(node.Attributes("RegisterID"))
        _clerkID = MxDataUtility.TryGetIntegerFromAttribute(node.Attributes("ClerkID"))
        _clerkName = MxDataUtility.TryGetStringFromAttribute(node.Attributes("ClerkName"))
    End Sub

    ''' <summary>
    ''' Lazily built snapshot mapping property names to field values; every setter resets it to
    ''' Nothing when its value changes.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)
    <Xml.Serialization.XmlIgnore()>
    Public Overrides ReadOnly Property Items As Dictionary(Of String, Object)
        Get
            ' Built once and reused until a setter clears it; keys are added in the same order as
            ' PropertyInformation lists the properties.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("MXDayShiftID", _mXDayShiftID)
                _items.Add("MXDayID", _mXDayID)
                _items.Add("ShiftType", _shiftType)
                _items.Add("ShiftNumber", _shiftNumber)
                _items.Add("ShiftOpen", _shiftOpen)
                _items.Add("ShiftClose", _shiftClose)
                _items.Add("Title", _title)
                _items.Add("Description", _description)
                _items.Add("ExportComplete", _exportComplete)
                _items.Add("AccountsExportComplete", _accountsExportComplete)
                _items.Add("Source", _source)
                _items.Add("AuthorisedBy", _authorisedBy)
                _items.Add("RegisterID", _registerID)
                _items.Add("ClerkID", _clerkID)
                _items.Add("ClerkName", _clerkName)
            End If
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' Adds one attribute per property, read through the properties rather than the fields. Numbers
    ''' use ToString, and strings are passed as they are. The two dates use dateTimeFormat with the
    ''' invariant culture, so the default "g" writes month/day/year and hours:minutes without
    ''' seconds. The element is created by xml but not inserted into it; the caller must append it.
    ''' </summary>
    Public Function ToXmlNode(xml As Xml.XmlDocument, nodeName As String, Optional dateTimeFormat As String = "g") As Xml.XmlElement
        Dim n As Xml.XmlElement = xml.CreateElement(nodeName)

        n.Attributes.Append(XmlUtilities.CreateAttribute(xml, "MXDayShiftID", MXDayShiftID.ToString))
        n.Attributes.Append(XmlUtilities.CreateAttribute(xml, "MXDayID", MXDayID.ToString))
        n.Attributes.Append(XmlUtilities.CreateAttribute(xml, "ShiftType", ShiftType.ToString))
        n.Attributes.Append(XmlUtilities.CreateAttribute(xml, "ShiftNumber", ShiftNumber.ToString))
        n.Attributes.Append(XmlUtilities.CreateAttribute(xml, "ShiftOpen", ShiftOpen.ToString(dateTimeFormat, Globalization.CultureInfo.InvariantCulture)))
        n.Attributes.Append(XmlUtilities.CreateAttribute(xml, "ShiftClose", ShiftClose.ToString(dateTimeFormat, Globalization.CultureInfo.InvariantCulture)))
        n.Attributes.Append(XmlUtilities.CreateAttribute(xml, "Title", Title))
        n.Attributes.Append(XmlUtilities.CreateAttribute(xml, "Description", Description))
        n.Attributes.Append(XmlUtilities.CreateAttribute(xml, "ExportComplete", ExportComplete.ToString))
        n.Attributes.Append(XmlUtilities.CreateAttribute(xml, "AccountsExportComplete", AccountsExportComplete.ToString))
        n.Attributes.Append(XmlUtilities.CreateAttribute(xml, "Source", Source))
        n.Attributes.Append(XmlUtilities.CreateAttribute(xml, "AuthorisedBy", AuthorisedBy))
        n.Attributes.Append(XmlUtilities.CreateAttribute(xml, "RegisterID", RegisterID.ToString))
        n.Attributes.Append(XmlUtilities.CreateAttribute(xml, "ClerkID", ClerkID.ToString))
        n.Attributes.Append(XmlUtilities.CreateAttribute(xml, "ClerkName", ClerkName))

        Return n
    End Function

    ''' <summary>
    ''' Shared backing for Empty, created on first access and kept for the life of the process.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private Shared _empty As MxDayShift
    Public Shared ReadOnly Property Empty As MxDayShift
        Get
            ' Filled through the property setters, so each assignment that differs from the
            ' default raises OnPropertyChanged on the new object. ShiftType and both export flags
            ' already equal 0 and raise nothing. Every caller receives this same object, so
            ' changing one of its properties changes what later callers of Empty see.
            If _empty Is Nothing Then
                _empty = New MxDayShift()
                With _empty
                    .MXDayShiftID = Long.MinValue
                    .MXDayID = Long.MinValue
                    .ShiftType = 0
                    .ShiftNumber = Long.MinValue
                    .ShiftOpen = MxConstants.DATETIME_NULL
                    .ShiftClose = MxConstants.DATETIME_NULL
                    .Title = String.Empty
                    .Description = String.Empty
                    .ExportComplete = 0
                    .AccountsExportComplete = 0
                    .Source = String.Empty
                    .AuthorisedBy = String.Empty
                    .RegisterID = Integer.MinValue
                    .ClerkID = Integer.MinValue
                    .ClerkName = String.Empty
                End With
            End If
            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' Shadows hides any inherited member of this name. A new collection is built on each call,
    ''' holding the fifteen PropertyInfo objects in declaration order.
    ''' </summary>
    Public Shared Shadows Function PropertyInformation() As PropertyInfoCollection
        Dim dict As New PropertyInfoCollection
        Dim t As Type = GetType(MxDayShift)

        dict.Add(t.GetProperty("MXDayShiftID"))
        dict.Add(t.GetProperty("MXDayID"))
        dict.Add(t.GetProperty("ShiftType"))
        dict.Add(t.GetProperty("ShiftNumber"))
        dict.Add(t.GetProperty("ShiftOpen"))
        dict.Add(t.GetProperty("ShiftClose"))
        dict.Add(t.GetProperty("Title"))
        dict.Add(t.GetProperty("Description"))
        dict.Add(t.GetProperty("ExportComplete"))
        dict.Add(t.GetProperty("AccountsExportComplete"))
        dict.Add(t.GetProperty("Source"))
        dict.Add(t.GetProperty("AuthorisedBy"))
        dict.Add(t.GetProperty("RegisterID"))
        dict.Add(t.GetProperty("ClerkID"))
        dict.Add(t.GetProperty("ClerkName"))

        Return dict
    End Function

    ''' <summary>
    ''' Returns exactly the PropertyInformation list; MxDayShiftList.CreateReader passes it to
    ''' MxBusinessObjectDataReader.
    ''' </summary>
    Public Shared Shadows Function ReaderPropertyInformation() As PropertyInfoCollection
        Return PropertyInformation()
    End Function

End Class
