' Wraps one speed-of-service row: the constructor copies the check sequence, the clerk and
' dispatch data, and the kitchen and delivery timestamps. Each time uses Nothing as its fallback,
' so a missing stamp stays distinct from a real one. DeliveryDuration then derives seconds from
' the confirmed and delivery stamps.
Imports RENVATEC.Utilities

Namespace Micros3700
Public Class MicrosSpeedOfServiceInfo
    Public Property CheckSeq As Long
    Public Property ConfirmedTime As DateTime?
    Public Property BumpTime As DateTime?
    Public Property TransferTime As DateTime?
    Public Property DispatchTime As DateTime?
    Public Property DeliveryTime As DateTime?
    Public Property PromiseTime As DateTime?
    Public Property DispatchId As Integer
    Public Property ClerkId As Integer
    Public Property ClerkName As String
    Public Property NumberOfOrdersDispatched As Integer

    Public Sub New(ByVal dataRow As DataRow)
        Me.CheckSeq = MxDataUtility.TryGetValueFromRow(Of Long)(dataRow, "CheckSeq", 0)
        Me.ConfirmedTime = MxDataUtility.TryGetValueFromRow(Of DateTime?)(dataRow, "ConfirmedTime", Nothing)
        Me.BumpTime = MxDataUtility.TryGetValueFromRow(Of DateTime?)(dataRow, "BumpTime", Nothing)
        Me.TransferTime = MxDataUtility.TryGetValueFromRow(Of DateTime?)(dataRow, "TransferTime", Nothing)
        Me.DispatchTime = MxDataUtility.TryGetValueFromRow(Of DateTime?)(dataRow, "DispatchTime", Nothing)
        Me.DeliveryTime = MxDataUtility.TryGetValueFromRow(Of DateTime?)(dataRow, "DeliveryTime", Nothing)
        Me.PromiseTime = MxDataUtility.TryGetValueFromRow(Of DateTime?)(dataRow, "PromiseTime", Nothing)
        Me.DispatchId = MxDataUtility.TryGetValueFromRow(Of Integer)(dataRow, "DispatchId", 0)
        Me.ClerkId = MxDataUtility.TryGetValueFromRow(Of Integer)(dataRow, "ClerkId", 0)
        Me.ClerkName = MxDataUtility.TryGetValueFromRow(Of String)(dataRow, "ClerkName", "")
        Me.NumberOfOrdersDispatched = MxDataUtility.TryGetValueFromRow(Of Integer)(dataRow, "NumberOfOrdersDispatched", 0)
    End Sub

    Public ReadOnly Property DeliveryDuration As Integer
        Get
            ' Without both stamps there is no interval, so zero is returned instead of a value
            ' built from a single time.
            If Me.DeliveryTime Is Nothing OrElse Me.ConfirmedTime Is Nothing Then
                Return 0
            End If

            ' Seconds from confirmation to delivery: confirmed at 12:00:00 and delivered at
            ' 12:25:30 gives 1530. The Double result is converted to Integer on return, and a
            ' delivery stamp earlier than confirmation gives a negative number.
            Return (Me.DeliveryTime.Value - Me.ConfirmedTime.Value).TotalSeconds
        End Get
    End Property
End Class
End Namespace
