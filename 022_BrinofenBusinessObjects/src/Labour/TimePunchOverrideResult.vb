Namespace Labour

    ''' <summary>
    ''' The server's answer to a manager override of a time punch (compressed XML).
    ''' </summary>
    <Serializable()> _
    Public Class TimePunchOverrideResult

        ''' <summary>
        ''' An object whose ErrorType was never set holds the enum's zero value.
        ''' </summary>
        Private _errorType As TimePunchOverrideErrorType
        Private _errorMessage As String

        Public Property ErrorType() As TimePunchOverrideErrorType
            Get
                Return _errorType
            End Get
            Set(ByVal value As TimePunchOverrideErrorType)
                _errorType = value
            End Set
        End Property

        ''' <summary>
        ''' The message text for the error; Nothing until it is set.
        ''' </summary>
        Public Property ErrorMessage() As String
            Get
                Return _errorMessage
            End Get
            Set(ByVal value As String)
                _errorMessage = value
            End Set
        End Property

    End Class

End Namespace
