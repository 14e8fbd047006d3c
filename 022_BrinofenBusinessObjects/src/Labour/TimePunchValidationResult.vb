Imports System.Xml.Serialization
Imports RENVATEC.Utilities

Namespace Labour

    ''' <summary>
    ''' One labour rule that a time punch breaks, as the server's time punch validation returns
    ''' it (a compressed XML array of these).
    ''' </summary>
    <Serializable()> _
    Public Class TimePunchValidationResult
        Inherits MxBusinessObject

        ''' <summary>
        ''' Backing fields for the four properties; every setter below also clears _items so that
        ''' Items is rebuilt from the new values.
        ''' </summary>
        Private _errorType As TimePunchValidationErrorType
        Private _errorMessage As String
        Private _managerCanOverride As Boolean
        Private _shiftStartTime As DateTime

        Public Property ErrorType() As TimePunchValidationErrorType
            Get
                Return _errorType
            End Get
            Set(ByVal value As TimePunchValidationErrorType)
                _errorType = value
                ' Without this reset, Items would keep returning the old error type after a
                ' change.
                _items = Nothing
            End Set
        End Property

        Public Property ErrorMessage() As String
            Get
                Return _errorMessage
            End Get
            Set(ByVal value As String)
                _errorMessage = value
                _items = Nothing
            End Set
        End Property

        Public Property ManagerCanOverride() As Boolean
            Get
                Return _managerCanOverride
            End Get
            Set(ByVal value As Boolean)
                _managerCanOverride = value
                _items = Nothing
            End Set
        End Property

        ''' <summary>
        ''' The start of the rostered shift the punch was checked against.
        ''' </summary>
        Public Property ShiftStartTime() As DateTime
            Get
                Return _shiftStartTime
            End Get
            Set(ByVal value As DateTime)
                _shiftStartTime = value
                _items = Nothing
            End Set
        End Property

        ''' <summary>
        ''' Public parameterless constructor, which XML deserialization needs before it sets the
        ''' properties one by one.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Copies through the setters, so the copy starts with no cached Items; a Nothing source
        ''' throws NullReferenceException.
        ''' </summary>
        Public Sub New(ByVal source As TimePunchValidationResult)
            ErrorType = source.ErrorType
            ErrorMessage = source.ErrorMessage
            ManagerCanOverride = source.ManagerCanOverride
            ShiftStartTime = source.ShiftStartTime
        End Sub

        ''' <summary>
        ''' Name-to-value view of the four fields, built lazily; Nothing means it is not built yet
        ''' or a setter has made it stale.
        ''' </summary>
        Private _items As Dictionary(Of String, Object)

        <XmlIgnore()> _
        Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
            Get
                ' Built on the first read after construction or after any setter. The values are
                ' snapshots: a later setter leaves a dictionary already handed out unchanged, and
                ' the next read builds a new one.
                If _items Is Nothing Then
                    _items = New Dictionary(Of String, Object)
                    _items.Add("ErrorType", _errorType)
                    _items.Add("ErrorMessage", _errorMessage)
                    _items.Add("ManagerCanOverride", _managerCanOverride)
                    _items.Add("ShiftStartTime", _shiftStartTime)
                End If
                Return _items
            End Get
        End Property

        ''' <summary>
        ''' Reflects the same four properties in the same order as Items. GetProperty returns
        ''' Nothing for a name that matches no property, so these strings must match the property
        ''' names.
        ''' </summary>
        Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
            Dim info As New PropertyInfoCollection
            Dim objType As Type = GetType(TimePunchValidationResult)
            info.Add(objType.GetProperty("ErrorType"))
            info.Add(objType.GetProperty("ErrorMessage"))
            info.Add(objType.GetProperty("ManagerCanOverride"))
            info.Add(objType.GetProperty("ShiftStartTime"))
            Return info
        End Function

    End Class

End Namespace
