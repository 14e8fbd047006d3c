Imports Brinofen.BusinessObjects
Imports Brinofen.Data

''' <summary>
''' What users' group memberships grant.
''' </summary>
Public NotInheritable Class GroupUserService

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The tasks granted to the user's groups; a task name unknown to Permission.Task is skipped.
    ''' </summary>
    Public Shared Function GetPermissionByUserId(ByVal userID As Long) As Permission
        Dim tasks As New List(Of Permission.Task)
        Using reader As IDataReader = GroupData.qryRENVATECGroupUser_GetTasksByUserID_Reader(userID)
            While reader.Read()
                Dim task As Permission.Task
                If [Enum].TryParse(reader("Task").ToString(), True, task) Then tasks.Add(task)
            End While
        End Using
        Return New Permission(tasks)
    End Function

    ''' <summary>
    ''' True when the user belongs to at least one of the groups.
    ''' </summary>
    Public Shared Function IsUserInAGroup(ByVal user As BusinessUser, ByVal groupIds As List(Of Long)) As Boolean
        Using reader As IDataReader = GroupData.qryRENVATECGroupUser_ListByUserName_Reader(user.UserName)
            While reader.Read()
                If groupIds.Contains(Convert.ToInt64(reader("GroupID"))) Then Return True
            End While
        End Using
        Return False
    End Function

End Class
