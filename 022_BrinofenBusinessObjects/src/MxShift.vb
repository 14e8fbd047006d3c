' Holds one shift record (its identifiers, open and close times, descriptive text, export state,
' register and clerk) and moves it between database rows, dictionaries and XML. Four constructors
' fill the fifteen fields: directly from arguments, from the current row of an IDataReader, from
' an IDictionary, or from the attributes of an XmlNode, all using the same key names. Items
' exposes the fields as a name-to-value dictionary that is built on first read and cached, and
' every property setter discards that cache so the next read shows the change. ToXmlNode writes
' the attribute names the XmlNode constructor reads back, and Empty supplies one shared record
' filled with sentinel values.
Imports System
Imports System.Globalization
Imports System.Collections.Generic
Imports RENVATEC.Utilities
Imports System.Xml
Imports System.Data
Imports System.Xml.Serialization

''' <summary>
''' Serializable covers every instance field, including the private _items cache declared further
''' down.
''' </summary>
<Serializable()> _
Public Class MxShift
	Inherits MxBusinessObject
	#Region " Declarations "

	''' <summary>
	''' Left unset, these hold .NET zero values (0, Nothing, DateTime.MinValue), while the data
	''' constructors and Empty fall back to MinValue-style sentinels instead.
	''' </summary>
	Dim _mXShiftID As Int64
    Dim _entityID As Int64
    Dim _shiftType As Byte
    Dim _shiftNumber As Int64
    Dim _shiftOpen As DateTime
    Dim _shiftClose As DateTime
    Dim _title As String
    Dim _description As String
    Dim _exportComplete As Byte
    Dim _accountsExportComplete As Byte
    Dim _source As String
    Dim _authorisedBy As String
    Dim _registerID As Int32
    Dim _clerkID As Int32
    Dim _clerkName As String

#End Region

#Region " Accessors "

    ''' <summary>
    ''' ShiftType below is a Byte, not this enum, so moving between them takes a cast; the two
    ''' defined values 0 and 1 both fit in a Byte.
    ''' </summary>
    Public Enum MxShiftType As Integer
        CashierShift = 0
        RegisterShift = 1
    End Enum

    ''' <summary>
    ''' Every setter in this region also sets _items to Nothing so Items rebuilds from current
    ''' fields; a new field must get the same treatment and be added to Items, ToXmlNode, Empty and
    ''' all four constructors.
    ''' </summary>
    Public Property MXShiftID() As Int64
        Get
            Return _mXShiftID
        End Get
        Set(ByVal value As Int64)
            _mXShiftID = value
            _items = Nothing
        End Set
    End Property

    Public Property EntityID() As Int64
        Get
            Return _entityID
        End Get
        Set(ByVal value As Int64)
            _entityID = value
            _items = Nothing
        End Set
    End Property

    Public Property ShiftType() As Byte
        Get
            Return _shiftType
        End Get
        Set(ByVal value As Byte)
            _shiftType = value
            _items = Nothing
        End Set
    End Property

    Public Property ShiftNumber() As Int64
        Get
            Return _shiftNumber
        End Get
        Set(ByVal value As Int64)
            _shiftNumber = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Nothing in this class checks that ShiftClose falls after ShiftOpen; both are stored as
    ''' given.
    ''' </summary>
    Public Property ShiftOpen() As DateTime
        Get
            Return _shiftOpen
        End Get
        Set(ByVal value As DateTime)
            _shiftOpen = value
            _items = Nothing
        End Set
    End Property

    Public Property ShiftClose() As DateTime
        Get
            Return _shiftClose
        End Get
        Set(ByVal value As DateTime)
            _shiftClose = value
            _items = Nothing
        End Set
    End Property

    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = value
            _items = Nothing
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = value
            _items = Nothing
        End Set
    End Property

    Public Property ExportComplete() As Byte
        Get
            Return _exportComplete
        End Get
        Set(ByVal value As Byte)
            _exportComplete = value
            _items = Nothing
        End Set
    End Property

    Public Property AccountsExportComplete() As Byte
        Get
            Return _accountsExportComplete
        End Get
        Set(ByVal value As Byte)
            _accountsExportComplete = value
            _items = Nothing
        End Set
    End Property

    Public Property Source() As String
        Get
            Return _source
        End Get
        Set(ByVal value As String)
            _source = value
            _items = Nothing
        End Set
    End Property

    Public Property AuthorisedBy() As String
        Get
            Return _authorisedBy
        End Get
        Set(ByVal value As String)
            _authorisedBy = value
            _items = Nothing
        End Set
    End Property

    Public Property RegisterID() As Int32
        Get
            Return _registerID
        End Get
        Set(ByVal value As Int32)
            _registerID = value
            _items = Nothing
        End Set
    End Property

    Public Property ClerkID() As Int32
        Get
            Return _clerkID
        End Get
        Set(ByVal value As Int32)
            _clerkID = value
            _items = Nothing
        End Set
    End Property

    Public Property ClerkName() As String
        Get
            Return _clerkName
        End Get
        Set(ByVal value As String)
            _clerkName = value
            _items = Nothing
        End Set
    End Property

#End Region

#Region " Constructors "

	''' <summary>
	''' Fields keep .NET zero values here, so MXShiftID is 0 after this constructor but
	''' Int64.MinValue in Empty.
	''' </summary>
	Public Sub New()
	End Sub

	''' <summary>
	''' Stores each argument unchanged without validation; _items stays Nothing, so the first read
	''' of Items reflects these values.
	''' </summary>
	Public Sub New(ByVal mXShiftID As Int64, ByVal entityID As Int64, ByVal shiftType As Byte, ByVal shiftNumber As Int64, ByVal shiftOpen As DateTime, _
			ByVal shiftClose As DateTime, ByVal title As String, ByVal description As String, ByVal exportComplete As Byte, ByVal accountsExportComplete As Byte, _
			ByVal source As String, ByVal authorisedBy As String, ByVal registerID As Int32, ByVal clerkID As Int32, ByVal clerkName As String)

		_mXShiftID = mXShiftID
		_entityID = entityID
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
    ''' Reads the named columns from the row the reader is on now, so a caller that loops over
    ''' several rows must pass closeAfterRead as False or the reader is closed after the first.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)

        ' The third argument is the fallback the helper returns when it cannot supply a value for
        ' the column.
        _mXShiftID = MxDataUtility.TryGetValueFromReader(reader, "MXShiftID", Int64.MinValue)
        _entityID = MxDataUtility.TryGetValueFromReader(reader, "EntityID", Int64.MinValue)
        _shiftType = MxDataUtility.TryGetValueFromReader(reader, "ShiftType", Byte.MinValue)
        _shiftNumber = MxDataUtility.TryGetValueFromReader(reader, "ShiftNumber", Int64.MinValue)
        _shiftOpen = MxDataUtility.TryGetValueFromReader(reader, "ShiftOpen", MxConstants.DATETIME_NULL)
        _shiftClose = MxDataUtility.TryGetValueFromReader(reader, "ShiftClose", MxConstants.DATETIME_NULL)
        ' The string lookups name the type explicitly because a bare Nothing gives the generic
        ' helper no type to infer.
        _title = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Title", Nothing)
        _description = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Description", Nothing)
        _exportComplete = MxDataUtility.TryGetValueFromReader(reader, "ExportComplete", Byte.MinValue)
        _accountsExportComplete = MxDataUtility.TryGetValueFromReader(reader, "AccountsExportComplete", Byte.MinValue)
        _source = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Source", Nothing)
        _authorisedBy = MxDataUtility.TryGetValueFromReader(Of String)(reader, "AuthorisedBy", Nothing)
        _registerID = MxDataUtility.TryGetValueFromReader(reader, "RegisterID", Int32.MinValue)
        _clerkID = MxDataUtility.TryGetValueFromReader(reader, "ClerkID", Int32.MinValue)
        _clerkName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "ClerkName", Nothing)

        ' Closing happens only after all fifteen reads, so every column is taken from the same
        ' row.
        If closeAfterRead Then
            reader.Close()
        End If

    End Sub

    ''' <summary>
    ''' Same keys as the reader constructor, but missing strings fall back to String.Empty rather
    ''' than Nothing, so a string field's empty value depends on which constructor built the object.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)

        _mXShiftID = MxDataUtility.TryGetValueFromDictionary(dictionary, "MXShiftID", Int64.MinValue)
        _entityID = MxDataUtility.TryGetValueFromDictionary(dictionary, "EntityID", Int64.MinValue)
        _shiftType = MxDataUtility.TryGetValueFromDictionary(dictionary, "ShiftType", Byte.MinValue)
        _shiftNumber = MxDataUtility.TryGetValueFromDictionary(dictionary, "ShiftNumber", Int64.MinValue)
        _shiftOpen = MxDataUtility.TryGetValueFromDictionary(dictionary, "ShiftOpen", MxConstants.DATETIME_NULL)
        _shiftClose = MxDataUtility.TryGetValueFromDictionary(dictionary, "ShiftClose", MxConstants.DATETIME_NULL)
        _title = MxDataUtility.TryGetValueFromDictionary(dictionary, "Title", String.Empty)
        _description = MxDataUtility.TryGetValueFromDictionary(dictionary, "Description", String.Empty)
        _exportComplete = MxDataUtility.TryGetValueFromDictionary(dictionary, "ExportComplete", Byte.MinValue)
        _accountsExportComplete = MxDataUtility.TryGetValueFromDictionary(dictionary, "AccountsExportComplete", Byte.MinValue)
        _source = MxDataUtility.TryGetValueFromDictionary(dictionary, "Source", String.Empty)
        _authorisedBy = MxDataUtility.TryGetValueFromDictionary(dictionary, "AuthorisedBy", String.Empty)
        _registerID = MxDataUtility.TryGetValueFromDictionary(dictionary, "RegisterID", Int32.MinValue)
        _clerkID = MxDataUtility.TryGetValueFromDictionary(dictionary, "ClerkID", Int32.MinValue)
        _clerkName = MxDataUtility.TryGetValueFromDictionary(dictionary, "ClerkName", String.Empty)

    End Sub

    ''' <summary>
    ''' Attributes("X") yields Nothing for an absent attribute and the type-specific helpers convert
    ''' the text; node must be an element, since other node kinds have no Attributes collection and
    ''' the first lookup would fail.
    ''' </summary>
    Public Sub New(ByVal node As XmlNode)

        _mXShiftID = MxDataUtility.TryGetLongFromAttribute(node.Attributes("MXShiftID"))
        _entityID = MxDataUtility.TryGetLongFromAttribute(node.Attributes("EntityID"))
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

#End Region
#Region " Items "

    ''' <summary>
    ''' Cache behind Items; Nothing means it must be rebuilt on the next read.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

    ''' <summary>
    ''' XmlIgnore keeps XmlSerializer from writing the dictionary. The values are boxed copies of
    ''' the fields at build time, and the cached dictionary itself is returned, so entries a caller
    ''' adds stay until the next setter clears it.
    ''' </summary>
    <XmlIgnore()> Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("MXShiftID", _mXShiftID)
                _items.Add("EntityID", _entityID)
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
#End Region

    ''' <summary>
    ''' Creates the element through the given document but does not append it, so the caller places
    ''' it in the tree. With the default "g" and the invariant culture, times are written to the
    ''' minute, so seconds are lost if the node is read back.
    ''' </summary>
    Public Function ToXmlNode(ByVal xml As XmlDocument, ByVal nodeName As String, Optional ByVal dateTimeFormat As String = "g") As XmlElement

        Dim newNode As XmlElement = xml.CreateElement(nodeName)

        newNode.Attributes.Append(XmlUtilities.CreateAttribute(xml, "MXShiftID", Me.MXShiftID.ToString))
        newNode.Attributes.Append(XmlUtilities.CreateAttribute(xml, "EntityID", Me.EntityID.ToString))
        newNode.Attributes.Append(XmlUtilities.CreateAttribute(xml, "ShiftType", Me.ShiftType.ToString))
        newNode.Attributes.Append(XmlUtilities.CreateAttribute(xml, "ShiftNumber", Me.ShiftNumber.ToString))
        ' The invariant culture makes the date text the same whatever the current thread culture
        ' is.
        newNode.Attributes.Append(XmlUtilities.CreateAttribute(xml, "ShiftOpen", Me.ShiftOpen.ToString(dateTimeFormat, CultureInfo.InvariantCulture)))
        newNode.Attributes.Append(XmlUtilities.CreateAttribute(xml, "ShiftClose", Me.ShiftClose.ToString(dateTimeFormat, CultureInfo.InvariantCulture)))
        newNode.Attributes.Append(XmlUtilities.CreateAttribute(xml, "Title", Me.Title))
        newNode.Attributes.Append(XmlUtilities.CreateAttribute(xml, "Description", Me.Description))
        newNode.Attributes.Append(XmlUtilities.CreateAttribute(xml, "ExportComplete", Me.ExportComplete.ToString))
        newNode.Attributes.Append(XmlUtilities.CreateAttribute(xml, "AccountsExportComplete", Me.AccountsExportComplete.ToString))
        newNode.Attributes.Append(XmlUtilities.CreateAttribute(xml, "Source", Me.Source))
        newNode.Attributes.Append(XmlUtilities.CreateAttribute(xml, "AuthorisedBy", Me.AuthorisedBy))
        newNode.Attributes.Append(XmlUtilities.CreateAttribute(xml, "RegisterID", Me.RegisterID.ToString))
        newNode.Attributes.Append(XmlUtilities.CreateAttribute(xml, "ClerkID", Me.ClerkID.ToString))
        newNode.Attributes.Append(XmlUtilities.CreateAttribute(xml, "ClerkName", Me.ClerkName))

        Return newNode

    End Function

#Region " Shared "

    ''' <summary>
    ''' Holds the single shared Empty instance once it has been created.
    ''' </summary>
    Private Shared _empty As MxShift

    Public Shared ReadOnly Property Empty() As MxShift
        Get
            ' Created on first access; every later call returns this same object, so a change made
            ' through its setters is seen by all callers.
            If _empty Is Nothing Then
                _empty = New MxShift
                With _empty
                    ' These go through the setters, each clearing _items, which has no effect here
                    ' because Items has not yet been read.
                    .MXShiftID = Int64.MinValue
                    .EntityID = Int64.MinValue
                    .ShiftType = Byte.MinValue
                    .ShiftNumber = Int64.MinValue
                    .ShiftOpen = MxConstants.DATETIME_NULL
                    .ShiftClose = MxConstants.DATETIME_NULL
                    .Title = String.Empty
                    .Description = String.Empty
                    .ExportComplete = Byte.MinValue
                    .AccountsExportComplete = Byte.MinValue
                    .Source = String.Empty
                    .AuthorisedBy = String.Empty
                    .RegisterID = Int32.MinValue
                    .ClerkID = Int32.MinValue
                    .ClerkName = String.Empty
                End With
            End If
            Return _empty
        End Get
    End Property

#End Region

End Class
