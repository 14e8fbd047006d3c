' Wraps MxLogger so client code can log informational, warning and error messages in one call,
' each fixed to the MxClient category and WinFormsEvent id, an empty string and Nothing, with only
' the extended code varying by level.
Imports Mx.Logging

''' <summary>
''' MxClientLogger - simple wrapper class for remote logging of client events
''' </summary>
Public Class MxClientLogger

    Public Shared Sub LogInfo(ByVal message As String, ByVal ParamArray parameters() As Object)
        MxLogger.LogInformation(MxLogger.LogCategory.MxClient, MxLogger.EventId.WinFormsEvent, CInt(MxLogger.WinFormsExtended.Info), "", Nothing, message, parameters)
    End Sub

    Public Shared Sub LogWarning(ByVal message As String, ByVal ParamArray parameters() As Object)
        MxLogger.LogWarning(MxLogger.LogCategory.MxClient, MxLogger.EventId.WinFormsEvent, CInt(MxLogger.WinFormsExtended.Warn), "", Nothing, message, parameters)
    End Sub

    Public Shared Sub LogError(ByVal message As String, ByVal ParamArray parameters() As Object)
        ' The error level sends the ExceptionExit extended code.
        MxLogger.LogError(MxLogger.LogCategory.MxClient, MxLogger.EventId.WinFormsEvent, CInt(MxLogger.WinFormsExtended.ExceptionExit), "", Nothing, message, parameters)
    End Sub

End Class
