''' <summary>
''' The tasks a user may carry out.
''' </summary>
<Serializable()> _
Public Class Permission

    Public Enum Task
        CanAccessAllStores
    End Enum

    Private _tasks As New List(Of Task)

    Public Sub New()
    End Sub

    Public Sub New(ByVal tasks As IEnumerable(Of Task))
        _tasks.AddRange(tasks)
    End Sub

    Public Function HasPermission(ByVal task As Task) As Boolean
        Return _tasks.Contains(task)
    End Function

End Class
