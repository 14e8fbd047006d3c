' Writes the exception message to the trace log, then returns the named policy's rethrow decision
' for the caller to act on.
Imports RENVATEC.Utilities
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling

Public Class MxClientExceptionHandler

    Public Shared Function HandleException(ByVal ex As Exception, ByVal policy As String) As Boolean
        MxLogger.LogErrorToTrace(ex.Message)

        Return ExceptionPolicy.HandleException(ex, policy)
    End Function

End Class
