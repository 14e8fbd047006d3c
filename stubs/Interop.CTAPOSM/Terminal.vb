' Stands in for the Compris CTAPOSM COM library (Interop.CTAPOSM): the POS terminals that
' 033's ComprisActiveX opens and closes the store day on and asks for their status. The terminals
' are a device this machine lacks, so this plain stand-in keeps the store day in memory: every
' terminal is online with no open checks and accepts the open and the close.

''' <summary>
''' Status calls. A result of 0 is "no" for IsOpen, OpenChecks and GetOnlineStatus, and
''' "success" for UpdateStatus and UpdateAllStatus.
''' </summary>
Public Class Terminal

    Public Sub IsOpen(ByVal terminalNo As Short, ByVal businessDay As Integer, ByRef exists As Short)
        exists = If(StoreDay.OpenBusinessDay = businessDay, 1S, 0S)
    End Sub

    Public Sub OpenChecks(ByRef result As Short)
        result = 0
    End Sub

    Public Sub GetOnlineStatus(ByVal terminalNo As Short, ByRef result As Short)
        result = 1
    End Sub

    Public Sub UpdateStatus(ByVal terminalNo As Short, ByRef result As Short)
        result = 0
    End Sub

    Public Function UpdateAllStatus() As Integer
        Return 0
    End Function

End Class

''' <summary>
''' Store open and close. Results holds one entry per answering terminal, 0 when it accepted.
''' </summary>
Public Class Terminal2

    Public Sub OpenStoreByKeyId(ByVal businessDay As Integer, ByRef results As Object(), ByVal keyId As Short)
        StoreDay.OpenBusinessDay = businessDay
        results = New Object() {0}
    End Sub

    Public Sub CloseStoreByKeyId(ByRef results As Object(), ByVal keyId As Short)
        StoreDay.OpenBusinessDay = 0
        results = New Object() {0}
    End Sub

End Class

Friend Module StoreDay
    ''' <summary>The business day (MMddyy as a number) the store is open on, 0 when closed.</summary>
    Friend OpenBusinessDay As Integer
End Module
