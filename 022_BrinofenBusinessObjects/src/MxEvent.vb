' Defines a log, warning or error message with a display prefix for each kind and a lazily cached
' Items dictionary, loadable from a reader, a dictionary or another event.
Imports System.Collections.Generic
Imports RENVATEC.Utilities
Imports System.Xml.Serialization
Imports System.Data



Public Class MxEvent
    Inherits MxBusinessObject
#Region "Properties"
    ''' <summary>
    ''' Maps each type to a label; the three spaces before Event line its text up with the
    ''' two-character markers of the others. A type outside the three members, such as the 0 default
    ''' used by the loaders, gives an empty string.
    ''' </summary>
    Public ReadOnly Property EventTypePrefix() As String
        Get
            Dim result As String = String.Empty
            Select Case Type
                Case EventType.LogEvent
                    result = "   Event"
                Case EventType.WarningEvent
                    result = "-- Warning"
                Case EventType.ErrorEvent
                    result = "** Error"
            End Select
            Return result
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _type As EventType
    Public Property Type() As EventType
        Get
            Return _type
        End Get
        Set(value As EventType)
            ' No change notification is raised here, unlike the marker entity; only the Items
            ' cache is cleared so it reflects the new value.
            _type = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _text As String
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(value As String)
            _text = value
            _items = Nothing
        End Set
    End Property

    <Serializable()>
    Public Enum EventType As Byte
        <EnumDescription("LogEvent")> LogEvent = 1
        <EnumDescription("Error")> ErrorEvent = 2
        <EnumDescription("Warning")> WarningEvent = 3
    End Enum
#End Region

#Region "Constructors"
    Public Sub New()
    End Sub
    Public Sub New(type As EventType, text As String)
        _type = type
        _text = text
    End Sub
    Public Sub New(reader As IDataReader, Optional closeAfterRead As Boolean = True)
        ' 0 is not a defined EventType member, so if the helper falls back to this default,
        ' EventTypePrefix returns an empty string.
        _type = MxDataUtility.TryGetValueFromReader(reader, "Type", CType(0, EventType))
        _text = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Text", Nothing)
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub
    Public Sub New(dictionary As IDictionary)
        _type = MxDataUtility.TryGetValueFromDictionary(dictionary, "Type", CType(0, EventType))
        _text = MxDataUtility.TryGetValueFromDictionary(dictionary, "Text", String.Empty)
    End Sub
    ''' <summary>
    ''' Goes through the setters, so the copy starts with no cached Items; the text string reference
    ''' is shared.
    ''' </summary>
    Public Sub New(source As MxEvent)
        Me.Type = source.Type
        Me.Text = source.Text
    End Sub
#End Region

#Region "Items Property"
    Private _items As Dictionary(Of String, Object)
    <XmlIgnore()>
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("Type", _type)
                _items.Add("Text", _text)
            End If
            Return _items
        End Get
    End Property
#End Region

#Region "Empty Field"
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private Shared _empty As MxEvent
#End Region

End Class
