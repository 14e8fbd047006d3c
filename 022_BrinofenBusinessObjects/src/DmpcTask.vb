' Wraps a delegate as a named, timed job whose fields also feed a key/value view of the object. A
' caller passes the current time to RunIfDue, which hands off to Run once RunInterval seconds have
' passed since LastRun. Run stamps LastRun, falls back to DefaultParameters when given no
' arguments, and invokes the delegate late-bound. Sequence orders tasks through CompareTo, and
' every property setter drops the cached Items dictionary so the next read rebuilds it.
Imports System.Xml.Serialization

<Serializable()> _
Public Class DmpcTask : Inherits Brinofen.BusinessObjects.MxBusinessObject _
    : Implements IComparable(Of DmpcTask)

    ''' <summary>
    ''' Held as an untyped Delegate, so argument count and types are checked only when DynamicInvoke
    ''' runs.
    ''' </summary>
    Private _taskProcessor As [Delegate]

    ''' <summary>
    ''' Used by Run whenever it is called with no arguments; the list is exposed directly, so
    ''' callers fill it in place.
    ''' </summary>
    Private _defaultParameters As New List(Of Object)

    Public ReadOnly Property DefaultParameters() As List(Of Object)
        Get
            Return _defaultParameters
        End Get
    End Property

    ''' <summary>
    ''' Example: LastRun 10:00:00 with RunInterval 300 makes the task due for any currentTime from
    ''' 10:05:00 on; a disabled task never runs.
    ''' </summary>
    Public Sub RunIfDue(ByVal currentTime As DateTime, ByVal ParamArray args() As Object)
        If Enabled Then
            If LastRun.AddSeconds(RunInterval) <= currentTime Then
                Run(currentTime, args)
            End If
        End If
    End Sub

    Public Overloads Sub Run(ByVal currentTime As DateTime, ByVal ParamArray args() As Object)
        If Enabled Then
            If LogExecution Then
                RENVATEC.Utilities.MxClientLogger.LogInfo("(DmpcTask) - Started - " & ToString)
            End If
            ' LastRun is stamped before the delegate runs, so a throwing delegate still counts as
            ' run, and the next interval counts from currentTime rather than from completion.
            LastRun = currentTime
            ' Defaults apply only when no arguments are passed; passing even one argument means
            ' none of the defaults are used.
            If args.Length = 0 And Me.DefaultParameters.Count > 0 Then
                args = Me.DefaultParameters.ToArray
            End If
            ' The argument array must match the delegate's parameters in count and type, or
            ' DynamicInvoke throws.
            TaskProcessor.DynamicInvoke(args)
            If LogExecution Then
                RENVATEC.Utilities.MxClientLogger.LogInfo("(DmpcTask) - Completed - " & ToString)
            End If
        End If
    End Sub
    Public Overrides Function ToString() As String
        ' "F" is the current culture's full date/time pattern, so the logged text varies with the
        ' thread culture.
        Return String.Format("DmpcTask: Name={0}, RunInterval={1}s, LastRun={2}", Name, RunInterval.ToString, LastRun.ToString("F"))
    End Function


    Public Property TaskProcessor() As [Delegate]
        Get
            Return _taskProcessor
        End Get
        Set(ByVal value As [Delegate])
            _taskProcessor = value
        End Set
    End Property

    ''' <summary>
    ''' Orders by ascending Sequence only, which DmpcTaskCollection.SortBySequence relies on through
    ''' List.Sort; tasks with equal Sequence keep no guaranteed relative order.
    ''' </summary>
    Public Function CompareTo(ByVal other As BusinessObjects.DmpcTask) As Integer Implements System.IComparable(Of BusinessObjects.DmpcTask).CompareTo
        Return Me.Sequence.CompareTo(other.Sequence)
    End Function

#Region " Properties "

    Private _name As String
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
            ' Every setter clears _items like this, so Items rebuilds with the new value on its
            ' next read.
            _items = Nothing
        End Set
    End Property
    Private _sequence As Integer
    Public Property Sequence() As Integer
        Get
            Return _sequence
        End Get
        Set(ByVal value As Integer)
            _sequence = value
            _items = Nothing
        End Set
    End Property
    Private _enabled As Boolean
    Public Property Enabled() As Boolean
        Get
            Return _enabled
        End Get
        Set(ByVal value As Boolean)
            _enabled = value
            _items = Nothing
        End Set
    End Property
    Private _logExecution As Boolean
    Public Property LogExecution() As Boolean
        Get
            Return _logExecution
        End Get
        Set(ByVal value As Boolean)
            _logExecution = value
            _items = Nothing
        End Set
    End Property
    Private _lastRun As Date
    Public Property LastRun() As Date
        Get
            Return _lastRun
        End Get
        Set(ByVal value As Date)
            _lastRun = value
            _items = Nothing
        End Set
    End Property
    Private _runInterval As Integer
    Public Property RunInterval() As Integer
        Get
            Return _runInterval
        End Get
        Set(ByVal value As Integer)
            _runInterval = value
            _items = Nothing
        End Set
    End Property
    Private _oneOff As Boolean
    Public Property OneOff() As Boolean
        Get
            Return _oneOff
        End Get
        Set(ByVal value As Boolean)
            _oneOff = value
            _items = Nothing
        End Set
    End Property

#End Region

#Region " Constructors "
    Public Sub New()
    End Sub
    Public Sub New(ByVal name As String, ByVal sequence As Integer, ByVal enabled As Boolean, ByVal logExecution As Boolean, ByVal lastRun As DateTime, ByVal runInterval As Integer, ByVal oneOff As Boolean)
        _name = name
        _sequence = sequence
        _enabled = enabled
        _logExecution = logExecution
        _lastRun = lastRun
        _runInterval = runInterval
        _oneOff = oneOff
    End Sub
    ''' <summary>
    ''' Missing keys fall back to the placeholders Empty uses, e.g. Integer.MinValue for Sequence
    ''' and RunInterval; the key names are those Items writes.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        ' get the values from the dictionary
        _name = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "Name", String.Empty)
        _sequence = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "Sequence", Integer.MinValue)
        _enabled = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "Enabled", False)
        _logExecution = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "LogExecution", False)
        _lastRun = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "LastRun", RENVATEC.Utilities.MxConstants.DATETIME_NULL)
        _runInterval = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "RunInterval", Integer.MinValue)
        _oneOff = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "OneOff", False)

    End Sub
    ''' <summary>
    ''' Copies only the seven data properties, so the new task starts with no TaskProcessor and an
    ''' empty DefaultParameters list.
    ''' </summary>
    Public Sub New(ByVal source As BusinessObjects.DmpcTask)
        Me.Name = source.Name
        Me.Sequence = source.Sequence
        Me.Enabled = source.Enabled
        Me.LogExecution = source.LogExecution
        Me.LastRun = source.LastRun
        Me.RunInterval = source.RunInterval
        Me.OneOff = source.OneOff
    End Sub
#End Region

    Private _items As Dictionary(Of String, Object)
    ''' <summary>
    ''' Built lazily from the backing fields and discarded by every setter; XmlIgnore keeps this
    ''' derived view out of XML serialization.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("Name", _name)
                _items.Add("Sequence", _sequence)
                _items.Add("Enabled", _enabled)
                _items.Add("LogExecution", _logExecution)
                _items.Add("LastRun", _lastRun)
                _items.Add("RunInterval", _runInterval)
                _items.Add("OneOff", _oneOff)
            End If
            Return _items
        End Get
    End Property

    Private Shared _empty As DmpcTask
    ''' <summary>
    ''' One shared instance created on first read; it is an ordinary DmpcTask, so changing a
    ''' property on it changes it for every caller.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As DmpcTask
        Get
            If _empty Is Nothing Then
                ' create and populate an empty instance. 
                _empty = New DmpcTask
                With _empty
                    .Name = String.Empty
                    .Sequence = Integer.MinValue
                    .Enabled = False
                    .LogExecution = False
                    .LastRun = RENVATEC.Utilities.MxConstants.DATETIME_NULL
                    .RunInterval = Integer.MinValue
                    .OneOff = False
                End With
            End If
            Return _empty
        End Get
    End Property

End Class
