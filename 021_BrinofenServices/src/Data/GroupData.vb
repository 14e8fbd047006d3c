Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module GroupData

    ''' <summary>
    ''' Returns an unread reader over the group-user rows for one entity. The caller owns that
    ''' reader and must dispose it.
    ''' </summary>
    Public Function qryRENVATECGroupUser_GetByEntityID_Reader(ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECGroupUser_GetByEntityID", transaction, DataUtility.Parameter("@EntityID", entityID))
    End Function

    Public Function qryRENVATECGroupUser_ListByUserName_Reader(ByVal userName As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECGroupUser_ListByUserName", transaction, DataUtility.Parameter("@UserName", userName))
    End Function

    ''' <summary>
    ''' Deletes a group by ID and returns the Integer from DataUtility.ExecuteNonQuery unchanged.
    ''' Passing the caller's transaction lets this delete commit or roll back together with related
    ''' writes such as qryRENVATECGroup_UpdateParentID.
    ''' </summary>
    Public Function qryRENVATECGroup_Delete(ByVal groupID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECGroup_Delete", transaction, timeout, DataUtility.Parameter("@GroupID", groupID))
    End Function

    Public Function qryRENVATECGroup_GetAllUsersByEntityId_Reader(ByVal entityID As Object, ByVal groupId As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECGroup_GetAllUsersByEntityId", transaction, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@GroupId", groupId))
    End Function

    ''' <summary>
    ''' Fetches a single group by ID as an unread reader that the caller must dispose.
    ''' </summary>
    Public Function qryRENVATECGroup_GetByGroupID_Reader(ByVal groupID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECGroup_GetByGroupID", transaction, DataUtility.Parameter("@GroupID", groupID))
    End Function

    ''' <summary>
    ''' Fills a DataSet from qryRENVATECGroup_GetByGroupName. tableName, dataSet, timeout and
    ''' fillPrimaryKey are handed straight to DataUtility.FillDataSet, which decides how they are
    ''' used. Because tableName defaults to "table0", callers loading several results into one
    ''' DataSet should give each call its own name.
    ''' </summary>
    Public Function qryRENVATECGroup_GetByGroupName(ByVal groupName As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECGroup_GetByGroupName", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@GroupName", groupName))
    End Function

    ''' <summary>
    ''' Uses the same DataSet pass-through as the other fill methods but sends no procedure
    ''' parameters. The rows come from qryRENVATECGroup_GetGroupsForTree.
    ''' </summary>
    Public Function qryRENVATECGroup_GetGroupsForTree(Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECGroup_GetGroupsForTree", tableName, dataSet, transaction, timeout, fillPrimaryKey)
    End Function

    ''' <summary>
    ''' DataSet form of the full group list. qryRENVATECGroup_ListAll_Reader runs the same procedure
    ''' but returns a reader instead.
    ''' </summary>
    Public Function qryRENVATECGroup_ListAll(Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECGroup_ListAll", tableName, dataSet, transaction, timeout, fillPrimaryKey)
    End Function

    ''' <summary>
    ''' Reader form of qryRENVATECGroup_ListAll. It takes no timeout or table arguments, only the
    ''' optional transaction.
    ''' </summary>
    Public Function qryRENVATECGroup_ListAll_Reader(Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECGroup_ListAll", transaction)
    End Function

    ''' <summary>
    ''' Lists the groups under groupID as an unread reader; the caller walks it and disposes it.
    ''' </summary>
    Public Function qryRENVATECGroup_ListGroupChildren_Reader(ByVal groupID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECGroup_ListGroupChildren", transaction, DataUtility.Parameter("@GroupID", groupID))
    End Function

    Public Function qryRENVATECGroup_UpdateParentID(ByVal groupID As Object, ByVal parentGroupID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECGroup_UpdateParentID", transaction, timeout, DataUtility.Parameter("@GroupID", groupID), DataUtility.Parameter("@ParentGroupID", parentGroupID))
    End Function

    Public Function qryRENVATECGroup_UpdateUsageByGroupID(ByVal groupID As Object, ByVal usageSet1 As Object, ByVal usageSet2 As Object, ByVal usageSet3 As Object, ByVal usageSet4 As Object, ByVal usageSet5 As Object, ByVal usageSet6 As Object, ByVal usageSet7 As Object, ByVal usageSet8 As Object, ByVal usageSet9 As Object, ByVal usageClear1 As Object, ByVal usageClear2 As Object, ByVal usageClear3 As Object, ByVal usageClear4 As Object, ByVal usageClear5 As Object, ByVal usageClear6 As Object, ByVal usageClear7 As Object, ByVal usageClear8 As Object, ByVal usageClear9 As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        ' Every argument is matched to its numbered parameter name. A value passed in the wrong
        ' position at a call site therefore reaches the wrong numbered parameter, and nothing here
        ' reports an error.
        Return DataUtility.ExecuteNonQuery("qryRENVATECGroup_UpdateUsageByGroupID", transaction, timeout, DataUtility.Parameter("@GroupID", groupID), DataUtility.Parameter("@UsageSet1", usageSet1), DataUtility.Parameter("@UsageSet2", usageSet2), DataUtility.Parameter("@UsageSet3", usageSet3), DataUtility.Parameter("@UsageSet4", usageSet4), DataUtility.Parameter("@UsageSet5", usageSet5), DataUtility.Parameter("@UsageSet6", usageSet6), DataUtility.Parameter("@UsageSet7", usageSet7), DataUtility.Parameter("@UsageSet8", usageSet8), DataUtility.Parameter("@UsageSet9", usageSet9), DataUtility.Parameter("@UsageClear1", usageClear1), DataUtility.Parameter("@UsageClear2", usageClear2), DataUtility.Parameter("@UsageClear3", usageClear3), DataUtility.Parameter("@UsageClear4", usageClear4), DataUtility.Parameter("@UsageClear5", usageClear5), DataUtility.Parameter("@UsageClear6", usageClear6), DataUtility.Parameter("@UsageClear7", usageClear7), DataUtility.Parameter("@UsageClear8", usageClear8), DataUtility.Parameter("@UsageClear9", usageClear9))
    End Function

End Module

End Namespace
