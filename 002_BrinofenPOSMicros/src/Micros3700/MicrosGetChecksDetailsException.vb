Namespace Micros3700
Public Class MicrosGetChecksDetailsException
    Inherits System.Exception

    Public Sub New(ex As Exception, transactionId As Integer, processingStage As String, processLoopCounter As Integer, recordType As String, detailType As String, detailIndex As Integer, size As Integer)
        ' ex must not be Nothing. Only its message goes into the text, and ex itself becomes
        ' the inner exception.
        MyBase.New(String.Format("ProcessMicrosCheck Error: {0}, Transaction Id: {1}, Processing Stage : {2}, Processing Loop: {3}, Micros Record Type : {4}, Micros Detail Type : {5}, Micros Detail Index: {6}, Check Details Size : {7}", ex.Message, transactionId, processingStage, processLoopCounter, recordType, detailType, detailIndex, size), ex)
    End Sub

End Class
End Namespace
