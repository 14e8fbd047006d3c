Imports RENVATEC.Utilities

Namespace Base

    ''' <summary>
    ''' The log the POS imports write their errors to; Logger hands them to MxLogger.
    ''' </summary>
    Public Interface ILogger
        Sub LogError(ByVal category As MxLogger.LogCategory, ByVal messageFormat As String, ByVal ParamArray parameters As Object())
    End Interface

    Public Class Logger
        Implements ILogger

        Public Sub LogError(ByVal category As MxLogger.LogCategory, ByVal messageFormat As String, ByVal ParamArray parameters As Object()) Implements ILogger.LogError
            MxLogger.LogError(category, messageFormat, parameters)
        End Sub
    End Class

End Namespace
