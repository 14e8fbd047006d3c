''' <summary>
''' Exception for period-close failures that carries a category from ExceptionType. The type-based
''' constructors build the message from the text EnumUtils returns for the category, followed by a
''' space and the detail message when one is given. The message-only and parameterless constructors
''' leave the category at General.
''' </summary>
Public Class MxPeriodCloseException
    Inherits MxException

    Public Enum ExceptionType
        <EnumDescription("Period Close Exception.")>
        General
        <EnumDescription("Period module open record is missing.")>
        MissingPeriodOpenRecord
        <EnumDescription("Period Close dependent module is still open.")>
        DependentModuleOpen
        <EnumDescription("Undefined Period Close Type.")>
        UndefinedCloseType
        <EnumDescription("Period Close Validation Failure.")>
        PeriodCloseValidationFailure
        <EnumDescription("Initialize Period Open Error.")>
        InitializePeriodOpenError
    End Enum

    ''' <summary>
    ''' The category is held as the text of its numeric value and turned back into ExceptionType by
    ''' PeriodCloseExeptionMessage.
    ''' </summary>
    Private _periodCloseExceptionMessage As String = CStr(ExceptionType.General)
    Public ReadOnly Property PeriodCloseExeptionMessage As ExceptionType
        Get
            Return CType(_periodCloseExceptionMessage, ExceptionType)
        End Get
    End Property

    Public Sub New()
    End Sub

    Public Sub New(ByVal exceptionType As ExceptionType, ByVal message As String, Optional ByVal inner As Exception = Nothing)
        ' For example, DependentModuleOpen with the message "AP" gives its description, then a
        ' space, then "AP".
        MyBase.New([EnumUtils](Of ExceptionType).GetDescription(exceptionType) & " " & message, inner)
        _periodCloseExceptionMessage = exceptionType
    End Sub

    Public Sub New(ByVal exceptionType As ExceptionType, Optional ByVal inner As Exception = Nothing)
        MyBase.New([EnumUtils](Of ExceptionType).GetDescription(exceptionType), inner)
        _periodCloseExceptionMessage = exceptionType
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

End Class
