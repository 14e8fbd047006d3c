' Holds an action name and its semicolon-delimited alarm names as a serializable business object.
' It can be built empty, from values, from the current row of a data reader, or from a dictionary.
' Items exposes the two values as a name/value dictionary that is built on demand and discarded
' whenever either property setter runs. Empty returns one shared instance whose two values are
' empty strings.
Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities
Imports System.Collections.Generic
Imports Brinofen.Common.Data
#If Not SILVER Then
Imports CN = Brinofen.Common.MxNamingConventions
#End If
Imports System.Xml.Serialization

<Serializable()> _
Partial Public Class AlarmActionSetting
    Inherits Brinofen.BusinessObjects.MxBusinessObject

#Region "Fields"
    Private _action As String
    Private _alarmsDelimited As String
    Private Shared _empty As AlarmActionSetting
    Private _items As Dictionary(Of String, Object)
#End Region 'Fields

#Region "Properties"
    Public Property Action() As String
        Get
            Return Me._action
        End Get
        Set(ByVal value As String)
            Me._action = value
            ' Dropping the cache forces Items to rebuild with the new value on its next read.
            Me._items = Nothing
        End Set
    End Property

    Public Property AlarmsDelimited() As String
        Get
            Return Me._alarmsDelimited
        End Get
        Set(ByVal value As String)
            Me._alarmsDelimited = value
            Me._items = Nothing
        End Set
    End Property
#End Region 'Properties

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Sets the fields directly, so the Alarms list of the partial class stays empty until
    ''' ParseAlarms is called.
    ''' </summary>
    Public Sub New(ByVal action As String, ByVal alarmsDelimited As String)
        MyBase.New()
        Me._action = action
        Me._alarmsDelimited = alarmsDelimited
    End Sub
    ''' <summary>
    ''' Reads only the current row and closes the reader unless closeAfterRead is False. This
    ''' constructor passes vbNullString as the fallback, whereas the dictionary constructor passes
    ''' String.Empty, so absent values arrive differently depending on the source.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        MyBase.New()
        Me._action = MxDataUtility.TryGetValueFromReader(reader, "Action", vbNullString)
        Me._alarmsDelimited = MxDataUtility.TryGetValueFromReader(reader, "AlarmsDelimited", vbNullString)
        If closeAfterRead Then reader.Close()
    End Sub
    Public Sub New(ByVal dictionary As IDictionary)
        MyBase.New()
        Me._action = MxDataUtility.TryGetValueFromDictionary(dictionary, "Action", String.Empty)
        Me._alarmsDelimited = MxDataUtility.TryGetValueFromDictionary(dictionary, "AlarmsDelimited", String.Empty)
    End Sub
#End Region 'Constructors

#Region "Accessors"
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            If Me._items Is Nothing Then
                Me._items = New Dictionary(Of String, Object)
                Me._items.Add("Action", Me._action)
                Me._items.Add("AlarmsDelimited", Me._alarmsDelimited)
            End If
            Return Me._items
        End Get
    End Property

    ''' <summary>
    ''' Created once and then reused; its properties are publicly settable, so a change made through
    ''' it is seen by every later caller.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As AlarmActionSetting
        Get
            If _empty Is Nothing Then
                _empty = New AlarmActionSetting
                With _empty
                    .Action = String.Empty
                    .AlarmsDelimited = String.Empty
                End With
            End If
            Return _empty
        End Get
    End Property
#End Region 'Accessors

End Class
