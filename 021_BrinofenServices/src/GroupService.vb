' Exposes security group reads and writes. These cover listings as DataSets or GroupList objects,
' the group tree, lookups by name or ID, child groups, a group's users for an entity, deletion,
' usage value updates and reparenting. Each database call is guarded by the "Service Policy"
' handler, which either rethrows or lets the method return Nothing or -1. UpdateParentID is the
' one method that chains calls. It reads the group and both parent names through GetByGroupID
' before the update runs, and records an audit item only when the update reports affected rows.
Imports System.Data
Imports Brinofen.BusinessObjects
Imports Brinofen.Data
Imports RENVATEC.Utilities


Public Class GroupService

#Region "Select"

    ''' <summary>
    ''' Returns the DataSet the query fills under the table name "table0", or Nothing when
    ''' DataSetValid rejects it.
    ''' </summary>
    Public Shared Function ListAll() As DataSet
        Dim result As DataSet = Nothing
        Dim cachedData As DataSet = Nothing
        Try
            cachedData = qryRENVATECGroup_ListAll("table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If ServicesUtility.DataSetValid(cachedData) Then
            result = cachedData
        Else
            result = Nothing
        End If
        Return result
    End Function

    ''' <summary>
    ''' Same listing as ListAll, but as a GroupList built from a reader that is disposed once the
    ''' list is built.
    ''' </summary>
    Public Shared Function GroupListAll() As GroupList
        Dim objGroups As GroupList = Nothing
        Try
            Using dr As IDataReader = qryRENVATECGroup_ListAll_Reader(Nothing)
                objGroups = New GroupList(dr)
            End Using
        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return objGroups
    End Function

    ''' <summary>
    ''' Returns the delete query's result, or -1 if the policy swallows a failure. Nothing here
    ''' touches child groups or audit records.
    ''' </summary>
    Public Shared Function GroupDelete(ByVal groupID As Int64) As Integer
        Dim result As Integer = -1

        Try
            result = qryRENVATECGroup_Delete(groupID, Nothing, 0, False)
        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return result

    End Function

    ''' <summary>
    ''' The nine set values and nine clear values are forwarded to the query in exactly this order.
    ''' Any change to the parameter list has to keep the two orders in step.
    ''' </summary>
    Public Shared Function UpdateUsageByGroupID(ByVal groupID As Int64, ByVal usageSet1 As Int64, ByVal usageSet2 As Int64, _
                                                ByVal usageSet3 As Int64, ByVal usageSet4 As Int64, ByVal usageSet5 As Int64, _
                                                ByVal usageSet6 As Int64, ByVal usageSet7 As Int64, ByVal usageSet8 As Int64, _
                                                ByVal usageSet9 As Int64, ByVal usageClear1 As Int64, ByVal usageClear2 As Int64, _
                                                ByVal usageClear3 As Int64, ByVal usageClear4 As Int64, ByVal usageClear5 As Int64, _
                                                ByVal usageClear6 As Int64, ByVal usageClear7 As Int64, ByVal usageClear8 As Int64, _
                                                ByVal usageClear9 As Int64) As Integer
        Dim result As Integer = -1
        Try
            result = qryRENVATECGroup_UpdateUsageByGroupID(groupID, usageSet1, usageSet2, _
                                                                                usageSet3, usageSet4, usageSet5, _
                                                                                usageSet6, usageSet7, usageSet8, _
                                                                                usageSet9, usageClear1, usageClear2, _
                                                                                usageClear3, usageClear4, usageClear5, _
                                                                                usageClear6, usageClear7, usageClear8, _
                                                                                usageClear9, Nothing, 0, False)
        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Looks up groups by name and returns the filled DataSet only when DataSetValid accepts it,
    ''' else Nothing.
    ''' </summary>
    Public Shared Function GetByGroupName(ByVal groupName As String) As DataSet
        Dim result As DataSet = Nothing
        Dim cachedData As DataSet = Nothing
        Try
            cachedData = qryRENVATECGroup_GetByGroupName(groupName, "table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If ServicesUtility.DataSetValid(cachedData) Then
            result = cachedData
        Else
            result = Nothing
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns the child groups of the given group as a GroupList, or Nothing if a failure is
    ''' swallowed.
    ''' </summary>
    Public Shared Function ListGroupChildren(ByVal groupID As Int32) As GroupList
        Dim objGroups As GroupList = Nothing
        Try
            Using dr As IDataReader = qryRENVATECGroup_ListGroupChildren_Reader(groupID, Nothing)
                objGroups = New GroupList(dr)
            End Using
        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return objGroups
    End Function

    ''' <summary>
    ''' Returns the groups in the form the tree query produces, filtered through DataSetValid the
    ''' same way as ListAll.
    ''' </summary>
    Public Shared Function GetGroupTree() As DataSet
        Dim result As DataSet = Nothing
        Dim cachedData As DataSet = Nothing
        Try
            cachedData = qryRENVATECGroup_GetGroupsForTree("table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If ServicesUtility.DataSetValid(cachedData) Then
            result = cachedData
        Else
            result = Nothing
        End If
        Return result
    End Function

    ''' <summary>
    ''' Reads only the first row. Returns Nothing when the ID matches no group, and UpdateParentID
    ''' depends on that.
    ''' </summary>
    Public Shared Function GetByGroupID(ByVal groupID As Int64) As Group
        Dim objGroup As Group = Nothing
        Try
            Using dr As IDataReader = qryRENVATECGroup_GetByGroupID_Reader(groupID, Nothing)
                If dr.Read Then
                    objGroup = New Group(dr, True)
                End If
            End Using
        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return objGroup
    End Function

    Public Shared Function UpdateParentID(ByVal groupID As Int64, ByVal parentGroupID As Int32) As Integer
        Dim result As Integer = -1
        Dim oldParentName As String
        Try
            ' Group and parent names are read before the update so the audit message can show the
            ' old parent. If the group or either parent ID matches no row, GetByGroupID returns
            ' Nothing. The name lookup then throws before the update runs, leaving result at -1.
            Dim GroupObject As Group = GetByGroupID(groupID)
            ' Int32.MinValue means "no parent" and is shown as the text NULL. For example, a
            ' top-level group being moved under group 7 is logged as OldParentGroup=NULL
            ' (ID:NULL), NewParentGroup=<name of 7> (ID:7).
            oldParentName = If(GroupObject.ParentGroupID = Int32.MinValue, "NULL", GetByGroupID(GroupObject.ParentGroupID).GroupName)
            Dim newParentName As String = If(parentGroupID = Int32.MinValue, "NULL", GetByGroupID(parentGroupID).GroupName)

            result = qryRENVATECGroup_UpdateParentID(groupID, parentGroupID, Nothing, 0, False)

            ' The audit item is written only when the update reports a positive result, so a
            ' zero-row update leaves no audit entry.
            If result > 0 Then
                Dim category As AuditItem.AuditCategory = AuditItem.AuditCategory.SystemAdmin
                Dim eventType As AuditItem.AuditEvent = AuditItem.AuditEvent.SystemSecurityGroupHierarchyUpdated
                Dim title As String = String.Format("Security Group Hierarchy Updated")
                Dim message As String = String.Format("Security Group Hierarchy Updated for {0} (GroupID:{1}), NewParentGroup={2} (ID:{3}), OldParentGroup={4} (ID:{5})", GroupObject.GroupName, groupID, newParentName, If(parentGroupID = Integer.MinValue, "NULL", parentGroupID.ToString()), oldParentName, If(GroupObject.ParentGroupID = Integer.MinValue, "NULL", GroupObject.ParentGroupID.ToString()))
                ' Integer.MinValue is passed where the entity audit helper passes an entity ID,
                ' because this change belongs to no entity.
                AuditService.Audit(New AuditableItem(AuditService.GetStandardAuditItem(category, eventType, title, message, Integer.MinValue, Nothing), Nothing), False, Nothing)
            End If
        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns the users of the group for the given entity as a GroupUserList, or Nothing if the
    ''' policy swallows a failure.
    ''' </summary>
    Public Shared Function GetAllUsersByEntityId(ByVal entityID As Long, ByVal groupId As Long) As GroupUserList
        Dim groupUsers As GroupUserList = Nothing
        Try
            Using dr As IDataReader = qryRENVATECGroup_GetAllUsersByEntityId_Reader(entityID, groupId, Nothing)
                groupUsers = New GroupUserList(dr)
            End Using
        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return groupUsers
    End Function

#End Region

End Class
