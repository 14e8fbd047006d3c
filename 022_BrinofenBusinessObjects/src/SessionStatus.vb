' Holds one session status record: a PollPosId, a message queue number, default and current
' System.Messaging message priorities, and a MessageWaiting count. It can be built from explicit
' values, from the current row of a data reader or from a dictionary, and it exposes its fields as
' a name-keyed Items dictionary that every setter invalidates. The reader constructor, the
' dictionary constructor and Empty all fall back to the same values as the field initializers:
' queue number 1, both priorities Normal and MessageWaiting 0. A missing column therefore gives
' the same result as the parameterless constructor, except for PollPosId, which falls back to
' Int64.MinValue instead of 0.
Imports System.Collections.Generic
Imports RENVATEC.Utilities
Imports System.Xml.Serialization
Imports System.Data
Imports System.Data.SqlClient
Imports Brinofen.Configuration
Imports Brinofen.BusinessObjects.Interface
Imports System.Messaging

<Serializable()> Partial Public Class SessionStatus
    Inherits MxBusinessObject

#Region " Member Variables & Public Properties "
    Private _pollPosId As Int64
    ''' <summary>
    ''' These initializers give a parameterless instance queue 1 and Normal priorities. They must
    ''' stay equal to the constructor fallbacks below so that both paths agree.
    ''' </summary>
    Private _messageQueueNumber As Integer = 1
    Private _defaultPriority As MessagePriority = MessagePriority.Normal
    Private _currentPriority As MessagePriority = MessagePriority.Normal
    Private _messageWaiting As Integer = 0

    Public Property PollPosId() As Int64
        Get
            Return _pollPosId
        End Get
        Set(ByVal value As Int64)
            _pollPosId = value
            ' Clears the Items cache, as all five setters do, so Items reflects the current
            ' fields.
            _items = Nothing
        End Set
    End Property
    Public Property MessageQueueNumber() As Integer
        Get
            Return _messageQueueNumber
        End Get
        Set(ByVal value As Integer)
            _messageQueueNumber = value
            _items = Nothing
        End Set
    End Property
    Public Property DefaultPriority() As MessagePriority
        Get
            Return _defaultPriority
        End Get
        Set(ByVal value As MessagePriority)
            _defaultPriority = value
            _items = Nothing
        End Set
    End Property
    Public Property CurrentPriority() As MessagePriority
        Get
            Return _currentPriority
        End Get
        Set(ByVal value As MessagePriority)
            _currentPriority = value
            _items = Nothing
        End Set
    End Property
    Public Property MessageWaiting() As Integer
        Get
            Return _messageWaiting
        End Get
        Set(ByVal value As Integer)
            _messageWaiting = value
            _items = Nothing
        End Set
    End Property
#End Region

#Region " Constructors "
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal pollPosId As Int64, ByVal messageQueueNumber As Integer, ByVal defaultPriority As MessagePriority, ByVal currentPriority As MessagePriority, ByVal messageWaiting As Integer)
        MyBase.New()
        With Me
            ._pollPosId = pollPosId
            ._messageQueueNumber = messageQueueNumber
            ._defaultPriority = defaultPriority
            ._currentPriority = currentPriority
            ._messageWaiting = messageWaiting
        End With
    End Sub

    ''' <summary>
    ''' Reads only the reader's current row. The priority columns are requested as MessagePriority
    ''' and fall back to Normal. The reader is closed afterwards unless closeAfterRead is False, as
    ''' SessionStatusList passes.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        MyBase.New()
        With Me
            ._pollPosId = MxDataUtility.TryGetValueFromReader(of Int64)(reader, "PollPosId", Int64.MinValue)
            ._messageQueueNumber = MxDataUtility.TryGetValueFromReader(of Integer)(reader, "MessageQueueNumber", 1)
            ._defaultPriority = MxDataUtility.TryGetValueFromReader(of MessagePriority)(reader, "DefaultPriority", MessagePriority.Normal)
            ._currentPriority = MxDataUtility.TryGetValueFromReader(of MessagePriority)(reader, "CurrentPriority", MessagePriority.Normal)
            ._messageWaiting = MxDataUtility.TryGetValueFromReader(of Integer)(reader, "MessageWaiting", 0)
        End With
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

    Public Sub New(ByVal dictionary As IDictionary)
        MyBase.New()
        With Me
            ' Uses the same fallbacks as the reader constructor. This class has no string fields,
            ' so the Nothing versus String.Empty split seen in the other business objects does not
            ' arise.
            ._pollPosId = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "PollPosId", Int64.MinValue)
            ._messageQueueNumber = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "MessageQueueNumber", 1)
            ._defaultPriority = MxDataUtility.TryGetValueFromDictionary(Of MessagePriority)(dictionary, "DefaultPriority", MessagePriority.Normal)
            ._currentPriority = MxDataUtility.TryGetValueFromDictionary(Of MessagePriority)(dictionary, "CurrentPriority", MessagePriority.Normal)
            ._messageWaiting = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "MessageWaiting", 0)
        End With
    End Sub
#End Region

#Region " Shared Methods "
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            ' Built lazily and reused until a setter sets it back to Nothing.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("PollPosId", _pollPosId)
                _items.Add("MessageQueueNumber", _messageQueueNumber)
                _items.Add("DefaultPriority", _defaultPriority)
                _items.Add("CurrentPriority", _currentPriority)
                _items.Add("MessageWaiting", _messageWaiting)
            End If
            Return _items
        End Get
    End Property


#End Region

#Region " Shared Members "
    Private Shared _empty As SessionStatus
    Public Shared ReadOnly Property Empty() As SessionStatus
        Get
            ' One shared instance is created on first use. Every caller receives the same object,
            ' so changes made through it are seen by all of them.
            If (_empty Is Nothing) Then
                _empty = New SessionStatus()
                With _empty
                    .PollPosId = Int64.MinValue
                    .MessageQueueNumber = 1
                    .DefaultPriority = MessagePriority.Normal
                    .CurrentPriority = MessagePriority.Normal
                    .MessageWaiting = 0
                End With
            End If
            Return _empty
        End Get
    End Property

#End Region

#Region " Private Members "
    Private _items As Dictionary(Of String, Object)
#End Region



End Class
