' Stand-in for Enterprise Library Exception Handling (not served): ExceptionPolicy.HandleException
' as the project calls it. No policy configuration is read: every named policy writes the
' exception to the trace listeners and answers True, the default post-handling action that tells
' the caller to rethrow.
Namespace Microsoft.Practices.EnterpriseLibrary.ExceptionHandling
    Public NotInheritable Class ExceptionPolicy
        Public Shared Function HandleException(exceptionToHandle As Exception, policyName As String) As Boolean
            Trace.TraceError("{0}: {1}", policyName, exceptionToHandle)
            Return True
        End Function
    End Class
End Namespace
