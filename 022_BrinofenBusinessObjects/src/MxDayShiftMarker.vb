' Defines a day-shift marker entity and a list of them, and moves the same eight fields between
' data rows, data readers, dictionaries, XML attributes and a cached name-to-value dictionary. The
' input constructors write the backing fields directly, so no change notification fires while
' loading. The property setters raise OnPropertyChanged only when the value differs, and they
' clear the Items cache so it is rebuilt from the current fields. The list class builds markers
' from a reader, table or node list, filters them by marker type, and exposes itself through a
' business-object data reader whose columns come from PropertyInformation.
Imports RENVATEC.Utilities
Imports System.Data
Imports System.Reflection
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Globalization
Imports System.Collections.Generic
Imports System.Linq
Imports Brinofen.Common
Imports Brinofen.Common.Domain

''' <summary>
''' Each field has a matching key in Items, an attribute in ToXmlNode, a column name in the row and
''' reader constructors and an entry in PropertyInformation, so adding a field means touching all
''' five places with the same spelling.
''' </summary>
<Serializable()> _
Public Class MxDayShiftMarker
    Inherits EntityBase

#Region "Properties"

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _mXDayShiftMarkerID As Long
    Public Overridable Property MXDayShiftMarkerID() As Long
        Get
            Return _mXDayShiftMarkerID
        End Get
        Set(value As Long)
            ' AndAlso binds tighter than OrElse, so this reads as three alternatives. For a value
            ' type the boxed CObj result is never Nothing, so only the Equals test decides, and
            ' assigning the current value raises no notification and keeps the cache.
            If CObj(_mXDayShiftMarkerID) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse _
                CObj(value) IsNot Nothing AndAlso Not _mXDayShiftMarkerID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_mXDayShiftMarkerID) IsNot Nothing Then
                _mXDayShiftMarkerID = value
                OnPropertyChanged("MXDayShiftMarkerID")
                ' Clearing the cache keeps Items in step with the field; without it Items would
                ' keep returning the old ID after this setter runs.
                _items = Nothing
            End If
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _markerType As Byte
    Public Overridable Property MarkerType() As Byte
        Get
            Return _markerType
        End Get
        Set(value As Byte)
            If CObj(_markerType) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse _
                CObj(value) IsNot Nothing AndAlso Not _markerType.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_markerType) IsNot Nothing Then
                _markerType = value
                OnPropertyChanged("MarkerType")
                _items = Nothing
            End If
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _entityID As Long
    Public Overridable Property EntityID() As Long
        Get
            Return _entityID
        End Get
        Set(value As Long)
            If CObj(_entityID) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse _
                CObj(value) IsNot Nothing AndAlso Not _entityID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_entityID) IsNot Nothing Then
                _entityID = value
                OnPropertyChanged("EntityID")
                _items = Nothing
            End If
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _description As String
    Public Overridable Property Description() As String
        Get
            Return _description
        End Get
        Set(value As String)
            ' Clause order matters: when the old text is Nothing and the new one is not, the first
            ' clause already succeeds, so the Equals call in the second clause never runs on a
            ' Nothing field. Assigning Nothing over Nothing changes nothing.
            If _description Is Nothing AndAlso value IsNot Nothing OrElse _
                value IsNot Nothing AndAlso Not _description.Equals(value) OrElse value Is Nothing AndAlso _description IsNot Nothing Then
                _description = value
                OnPropertyChanged("Description")
                _items = Nothing
            End If
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _markerDateTime As DateTime
    Public Overridable Property MarkerDateTime() As DateTime
        Get
            Return _markerDateTime
        End Get
        Set(value As DateTime)
            If CObj(_markerDateTime) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse _
                CObj(value) IsNot Nothing AndAlso Not _markerDateTime.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_markerDateTime) IsNot Nothing Then
                _markerDateTime = value
                OnPropertyChanged("MarkerDateTime")
                _items = Nothing
            End If
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _posCalendarDay As DateTime
    Public Overridable Property PosCalendarDay() As DateTime
        Get
            Return _posCalendarDay
        End Get
        Set(value As DateTime)
            If CObj(_posCalendarDay) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse _
                CObj(value) IsNot Nothing AndAlso Not _posCalendarDay.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_posCalendarDay) IsNot Nothing Then
                _posCalendarDay = value
                OnPropertyChanged("PosCalendarDay")
                _items = Nothing
            End If
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _source As String
    Public Overridable Property Source() As String
        Get
            Return _source
        End Get
        Set(value As String)
            If _source Is Nothing AndAlso value IsNot Nothing OrElse _
                value IsNot Nothing AndAlso Not _source.Equals(value) OrElse value Is Nothing AndAlso _source IsNot Nothing Then
                _source = value
                OnPropertyChanged("Source")
                _items = Nothing
            End If
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _registerID As Int32
    Public Overridable Property RegisterID() As Int32
        Get
            Return _registerID
        End Get
        Set(value As Int32)
            If CObj(_registerID) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse _
                CObj(value) IsNot Nothing AndAlso Not _registerID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_registerID) IsNot Nothing Then
                _registerID = value
                OnPropertyChanged("RegisterID")
                _items = Nothing
            End If
        End Set
    End Property

#End Region

#Region "Constructors"
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Assigns the fields directly and bypasses the setters, so no PropertyChanged is raised and
    ''' Items is built fresh on first read.
    ''' </summary>
    Public Sub New(mXDayShiftMarkerID As Long, markerType As Byte, entityID As Long, description As String, markerDateTime As DateTime, posCalendarDay As DateTime, source As String, registerID As System.Int32)
        _mXDayShiftMarkerID = mXDayShiftMarkerID
        _markerType = markerType
        _entityID = entityID
        _description = description
        _markerDateTime = markerDateTime
        _posCalendarDay = posCalendarDay
        _source = source
        _registerID = registerID
    End Sub
    Public Sub New(row As DataRow)
        ' The third argument is the default handed to the helper: Long.MinValue for ids, 0 for the
        ' type, Nothing for text and DATETIME_NULL for dates. A default type of 0 equals
        ' MxMarkerType.DayClose.
        _mXDayShiftMarkerID = MxDataUtility.TryGetValueFromRow(row, "MXDayShiftMarkerID", Long.MinValue)
        _markerType = MxDataUtility.TryGetValueFromRow(row, "MarkerType", Byte.MinValue)
        _entityID = MxDataUtility.TryGetValueFromRow(row, "EntityID", Long.MinValue)
        _description = MxDataUtility.TryGetValueFromRow(Of String)(row, "Description", Nothing)
        _markerDateTime = MxDataUtility.TryGetValueFromRow(row, "MarkerDateTime", MxConstants.DATETIME_NULL)
        _posCalendarDay = MxDataUtility.TryGetValueFromRow(row, "PosCalendarDay", MxConstants.DATETIME_NULL)
        _source = MxDataUtility.TryGetValueFromRow(Of String)(row, "Source", Nothing)
        _registerID = MxDataUtility.TryGetValueFromRow(row, "RegisterID", Int32.MinValue)

    End Sub
    ''' <summary>
    ''' Reads only the reader's current row, so the caller must already have advanced it with Read.
    ''' With the default closeAfterRead the reader is closed afterwards, which is why the list
    ''' constructor passes False.
    ''' </summary>
    Public Sub New(reader As IDataReader, Optional closeAfterRead As Boolean = True)
        _mXDayShiftMarkerID = MxDataUtility.TryGetValueFromReader(reader, "MXDayShiftMarkerID", Long.MinValue)
        _markerType = MxDataUtility.TryGetValueFromReader(reader, "MarkerType", Byte.MinValue)
        _entityID = MxDataUtility.TryGetValueFromReader(reader, "EntityID", Long.MinValue)
        _description = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Description", Nothing)
        _markerDateTime = MxDataUtility.TryGetValueFromReader(reader, "MarkerDateTime", MxConstants.DATETIME_NULL)
        _posCalendarDay = MxDataUtility.TryGetValueFromReader(reader, "PosCalendarDay", MxConstants.DATETIME_NULL)
        _source = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Source", Nothing)
        _registerID = MxDataUtility.TryGetValueFromReader(reader, "RegisterID", Int32.MinValue)

        If closeAfterRead Then
            reader.Close()
        End If
    End Sub
    Public Sub New(dictionary As IDictionary)
        _mXDayShiftMarkerID = MxDataUtility.TryGetValueFromDictionary(dictionary, "MXDayShiftMarkerID", Long.MinValue)
        _markerType = MxDataUtility.TryGetValueFromDictionary(dictionary, "MarkerType", Byte.MinValue)
        _entityID = MxDataUtility.TryGetValueFromDictionary(dictionary, "EntityID", Long.MinValue)
        ' Unlike the row and reader constructors, the text fields default to String.Empty here,
        ' which matches Empty rather than Nothing.
        _description = MxDataUtility.TryGetValueFromDictionary(dictionary, "Description", String.Empty)
        _markerDateTime = MxDataUtility.TryGetValueFromDictionary(dictionary, "MarkerDateTime", MxConstants.DATETIME_NULL)
        _posCalendarDay = MxDataUtility.TryGetValueFromDictionary(dictionary, "PosCalendarDay", MxConstants.DATETIME_NULL)
        _source = MxDataUtility.TryGetValueFromDictionary(dictionary, "Source", String.Empty)
        _registerID = MxDataUtility.TryGetValueFromDictionary(dictionary, "RegisterID", Int32.MinValue)
    End Sub
    Public Sub New(node As XmlNode)
        ' The XmlAttributeCollection indexer yields Nothing for an absent attribute, so the Try
        ' helpers receive Nothing when a name is missing. The names must match those written by
        ' ToXmlNode.
        _mXDayShiftMarkerID = MxDataUtility.TryGetLongFromAttribute(node.Attributes("MXDayShiftMarkerID"))
        _markerType = MxDataUtility.TryGetByteFromAttribute(node.Attributes("MarkerType"))
        _entityID = MxDataUtility.TryGetLongFromAttribute(node.Attributes("EntityID"))
        _description = MxDataUtility.TryGetStringFromAttribute(node.Attributes("Description"))
        _markerDateTime = MxDataUtility.TryGetDateTimeFromAttribute(node.Attributes("MarkerDateTime"))
        _posCalendarDay = MxDataUtility.TryGetDateTimeFromAttribute(node.Attributes("PosCalendarDay"))
        _source = MxDataUtility.TryGetStringFromAttribute(node.Attributes("Source"))
        _registerID = MxDataUtility.TryGetIntegerFromAttribute(node.Attributes("RegisterID"))
    End Sub
#End Region

#Region "Items Property"
    ''' <summary>
    ''' Lazily built snapshot of the fields, keyed by the same names used as columns; every setter
    ''' sets it back to Nothing.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' Built only on the first access after a change, so repeated reads return the same
            ' dictionary instance, and entries that callers add to it persist until the next
            ' setter runs.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("MXDayShiftMarkerID", _mXDayShiftMarkerID)
                _items.Add("MarkerType", _markerType)
                _items.Add("EntityID", _entityID)
                _items.Add("Description", _description)
                _items.Add("MarkerDateTime", _markerDateTime)
                _items.Add("PosCalendarDay", _posCalendarDay)
                _items.Add("Source", _source)
                _items.Add("RegisterID", _registerID)
            End If
            Return _items
        End Get
    End Property
#End Region

#Region "Xml Serialization"
    ''' <summary>
    ''' Writes each field as an attribute on a new element, which the caller must append itself
    ''' because CreateElement does not attach it to the document. Dates use the given format with
    ''' the invariant culture; the default "g" gives month/day/year with hours and minutes only, so
    ''' seconds are not written.
    ''' </summary>
    Public Function ToXmlNode(xml As XmlDocument, nodeName As String, Optional dateTimeFormat As String = "g") As XmlElement
        Dim node As XmlElement = xml.CreateElement(nodeName)
        node.Attributes.Append(XmlUtilities.CreateAttribute(xml, "MXDayShiftMarkerID", MXDayShiftMarkerID.ToString))
        node.Attributes.Append(XmlUtilities.CreateAttribute(xml, "MarkerType", MarkerType.ToString))
        node.Attributes.Append(XmlUtilities.CreateAttribute(xml, "EntityID", EntityID.ToString))
        node.Attributes.Append(XmlUtilities.CreateAttribute(xml, "Description", Description))
        node.Attributes.Append(XmlUtilities.CreateAttribute(xml, "MarkerDateTime", MarkerDateTime.ToString(dateTimeFormat, CultureInfo.InvariantCulture)))
        node.Attributes.Append(XmlUtilities.CreateAttribute(xml, "PosCalendarDay", PosCalendarDay.ToString(dateTimeFormat, CultureInfo.InvariantCulture)))
        node.Attributes.Append(XmlUtilities.CreateAttribute(xml, "Source", Source))
        node.Attributes.Append(XmlUtilities.CreateAttribute(xml, "RegisterID", RegisterID.ToString))
        Return node
    End Function
#End Region

#Region "Empty Property"
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private Shared _empty As MxDayShiftMarker
    ''' <summary>
    ''' Shared, lazily created placeholder built through the setters, so each assignment raises
    ''' OnPropertyChanged on the new instance. Callers share one object, so changing its properties
    ''' changes Empty for all of them.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As MxDayShiftMarker
        Get
            If _empty Is Nothing Then
                _empty = New MxDayShiftMarker()
                With _empty
                    .MXDayShiftMarkerID = Long.MinValue
                    ' 0 is the byte value of MxMarkerType.DayClose.
                    .MarkerType = 0
                    .EntityID = Long.MinValue
                    .Description = String.Empty
                    .MarkerDateTime = MxConstants.DATETIME_NULL
                    .PosCalendarDay = MxConstants.DATETIME_NULL
                    .Source = String.Empty
                    .RegisterID = Int32.MinValue

                End With
            End If
            Return _empty
        End Get
    End Property
#End Region

#Region "PropertyInformation"
    ''' <summary>
    ''' Returns reflection data for the eight properties in declaration order. GetProperty returns
    ''' Nothing for a name that does not exist, so a renamed property must be renamed here too.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim returnList As New PropertyInfoCollection
        Dim objectType As Type = GetType(MxDayShiftMarker)
        returnList.Add(objectType.GetProperty("MXDayShiftMarkerID"))
        returnList.Add(objectType.GetProperty("MarkerType"))
        returnList.Add(objectType.GetProperty("EntityID"))
        returnList.Add(objectType.GetProperty("Description"))
        returnList.Add(objectType.GetProperty("MarkerDateTime"))
        returnList.Add(objectType.GetProperty("PosCalendarDay"))
        returnList.Add(objectType.GetProperty("Source"))
        returnList.Add(objectType.GetProperty("RegisterID"))

        Return returnList
    End Function
    ''' <summary>
    ''' Supplies the property set that CreateReader hands to MxBusinessObjectDataReader; it is the
    ''' same list as PropertyInformation.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        Return PropertyInformation()
    End Function
#End Region

    ''' <summary>
    ''' Byte-backed so its values can be compared directly with the Byte MarkerType property, as
    ''' FindByType does.
    ''' </summary>
    Public Enum MxMarkerType As Byte
        DayClose = 0
        DayShift = 1
        DayShiftEnd = 2
        DayOpen = 3
        DayOpenInfoOnly = 4
        DayCloseInfoOnly = 5
    End Enum

    Public Enum MxMarkerSource
        Generated
        POS
        WorkFlow
    End Enum

End Class

''' <summary>
''' Collection of markers that adds filtering, bulk construction and conversion to the base entity
''' type.
''' </summary>
<Serializable()> _
Public Class MxDayShiftMarkerList
    Inherits List(Of MxDayShiftMarker)

    ''' <summary>
    ''' Keeps each marker whose type equals any of the given types, in list order, and returns the
    ''' same instances. With DayOpen and DayOpenInfoOnly, markers of type 3 or 4 are kept. With no
    ''' arguments the result is empty. Repeating a type does not duplicate a marker, because the
    ''' inner loop stops at the first match.
    ''' </summary>
    Public Function FindByType(ParamArray types() As MxDayShiftMarker.MxMarkerType) As MxDayShiftMarkerList
        Dim result As New MxDayShiftMarkerList
        For Each marker In Me
            Dim add As Boolean = False
            For Each mType In types
                If marker.MarkerType = mType Then
                    add = True
                    Exit For
                End If
            Next
            If add Then result.Add(marker)
        Next
        Return result
    End Function

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Each row is read with closeAfterRead False so the reader stays open between Read calls. It
    ''' is closed at the end only when it is still open and closeAfterRead is True.
    ''' </summary>
    Public Sub New(reader As IDataReader, Optional closeAfterRead As Boolean = True)
        Do While reader.Read()
            Me.Add(New MxDayShiftMarker(reader, False))
        Loop
        If Not reader.IsClosed Then
            If closeAfterRead Then
                reader.Close()
            End If
        End If
    End Sub
    Public Sub New(table As DataTable)
        For Each dr As DataRow In table.Rows
            Me.Add(New MxDayShiftMarker(dr))
        Next
    End Sub
    Public Sub New(nodes As XmlNodeList)
        For Each node As XmlNode In nodes
            Me.Add(New MxDayShiftMarker(node))
        Next
    End Sub
#End Region

#Region "ToBaseList"
    ''' <summary>
    ''' Copies the references into a new list typed as the base class, for code that takes
    ''' EntityBase lists; the new list is separate from this one.
    ''' </summary>
    Public Function ToBaseList() As List(Of EntityBase)
        Return New List(Of EntityBase)(Me.ToArray())
    End Function
#End Region

#Region "CreateReader"
    ''' <summary>
    ''' Wraps this list in a data reader whose property set is taken from ReaderPropertyInformation.
    ''' </summary>
    Public Function CreateReader() As MxBusinessObjectDataReader(Of MxDayShiftMarker)
        Return New MxBusinessObjectDataReader(Of MxDayShiftMarker)(Me, MxDayShiftMarker.ReaderPropertyInformation)
    End Function
#End Region

End Class
