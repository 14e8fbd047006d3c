' Keeps a list form of AlarmsDelimited: ParseAlarms splits it on semicolons and drops empty
' entries, and UnParseAlarms joins the list back. Neither runs automatically, so the two forms
' stay apart until a caller invokes one.
Partial Public Class AlarmActionSetting    

#Region "Properties"
    Private _alarms As New List(Of String)
    Public ReadOnly Property Alarms() As List(Of String)
        Get
            Return Me._alarms
        End Get
    End Property

    Public Sub ParseAlarms()
        Me._alarms = New List(Of String)(Me.AlarmsDelimited.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries))
    End Sub

    Public Sub UnParseAlarms()
        Me.AlarmsDelimited = String.Join(";", Me.Alarms.ToArray)
    End Sub

    Public Overrides Function ToString() As String
        Return Me.Action
    End Function
#End Region

End Class
