Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module UserData

    ''' <summary>
    ''' Sends the pending changes of the table named tableName inside dataSet to
    ''' DataUtility.UpdateDataSet, which is given "tbUser" as the target table and "UserID" as the
    ''' key column. The Integer returned is whatever that helper reports. The optional transaction
    ''' is forwarded, so the write can join work the caller has already started on that
    ''' SqlTransaction.
    ''' </summary>
    Public Function Update_qryRENVATECUser_GetByEmployeeID(ByVal employeeID As Object, ByVal dataSet As DataSet, ByVal tableName As String, Optional ByVal transaction As SqlTransaction = Nothing) As Integer
        Return DataUtility.UpdateDataSet(dataSet, tableName, "tbUser", "UserID", transaction)
    End Function

    ''' <summary>
    ''' Makes exactly the same DataUtility.UpdateDataSet call as
    ''' Update_qryRENVATECUser_GetByEmployeeID. If the target table or key column ever changes, all
    ''' three Update_ functions must be edited together so they keep agreeing.
    ''' </summary>
    Public Function Update_qryRENVATECUser_GetByEmployeeNumber(ByVal employeeNumber As Object, ByVal entityId As Object, ByVal dataSet As DataSet, ByVal tableName As String, Optional ByVal transaction As SqlTransaction = Nothing) As Integer
        Return DataUtility.UpdateDataSet(dataSet, tableName, "tbUser", "UserID", transaction)
    End Function

    ''' <summary>
    ''' Third copy of the same "tbUser"/"UserID" UpdateDataSet call. A dataSet filled by
    ''' qryRENVATECUser_GetByUserID can be written back through this member by passing the same
    ''' tableName that was used for the fill.
    ''' </summary>
    Public Function Update_qryRENVATECUser_GetByUserID(ByVal userID As Object, ByVal dataSet As DataSet, ByVal tableName As String, Optional ByVal transaction As SqlTransaction = Nothing) As Integer
        Return DataUtility.UpdateDataSet(dataSet, tableName, "tbUser", "UserID", transaction)
    End Function

    Public Function qryRENVATECClerk_ListAllForMultiSelectorTree(ByVal entityID As Object, ByVal startDate As Object, ByVal endDate As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECClerk_ListAllForMultiSelectorTree", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@StartDate", startDate), DataUtility.Parameter("@EndDate", endDate))
    End Function

    Public Function qryRENVATECUserCountries(ByVal userID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECUserCountries", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@UserID", userID))
    End Function

    Public Function qryRENVATECUserStates(ByVal userID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECUserStates", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@UserID", userID))
    End Function

    ''' <summary>
    ''' Same shape as the two members above; only the procedure name differs, so the three can be
    ''' changed together.
    ''' </summary>
    Public Function qryRENVATECUserTerritories(ByVal userID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECUserTerritories", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@UserID", userID))
    End Function

    Public Function qryRENVATECUser_CheckPasswordByUserID_Scalar(ByVal userID As Object, ByVal userPassword As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Object
        Return DataUtility.ExecuteScalar("qryRENVATECUser_CheckPasswordByUserID", transaction, DataUtility.Parameter("@UserID", userID), DataUtility.Parameter("@UserPassword", userPassword))
    End Function

    Public Function qryRENVATECUser_CheckUniqueByID(ByVal userID As Object, ByVal userName As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECUser_CheckUniqueByID", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@UserID", userID), DataUtility.Parameter("@UserName", userName))
    End Function

    ''' <summary>
    ''' Scalar form of qryRENVATECUser_CheckUniqueByID. Use it when only the single returned Object
    ''' is needed rather than a filled table. It takes no tableName, dataSet or timeout.
    ''' </summary>
    Public Function qryRENVATECUser_CheckUniqueByID_Scalar(ByVal userID As Object, ByVal userName As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Object
        Return DataUtility.ExecuteScalar("qryRENVATECUser_CheckUniqueByID", transaction, DataUtility.Parameter("@UserID", userID), DataUtility.Parameter("@UserName", userName))
    End Function

    Public Function qryRENVATECUser_CheckUniques(ByVal userName As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECUser_CheckUniques", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@UserName", userName))
    End Function

    Public Function qryRENVATECUser_CheckUserNameByUserID_Scalar(ByVal userID As Object, ByVal userName As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Object
        Return DataUtility.ExecuteScalar("qryRENVATECUser_CheckUserNameByUserID", transaction, DataUtility.Parameter("@UserID", userID), DataUtility.Parameter("@UserName", userName))
    End Function

    Public Function qryRENVATECUser_CheckUserPOSIDUnique(ByVal userID As Object, ByVal posID As Object, ByVal entityID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECUser_CheckUserPOSIDUnique", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@UserID", userID), DataUtility.Parameter("@PosID", posID), DataUtility.Parameter("@EntityID", entityID))
    End Function

    ''' <summary>
    ''' Output-parameter pattern: newPosIdName is ByRef. Its current value seeds the output
    ''' parameter, and after the procedure runs the produced value is written back into the caller's
    ''' variable. The return value is DataUtility.ExecuteNonQuery's Integer, not the generated name.
    ''' </summary>
    Public Function qryRENVATECUser_GenerateNewPOSIDName(ByVal userId As Object, ByVal entityId As Object, ByRef newPosIdName As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        ' The SqlParameter is kept in a local so the same instance can be read after execution;
        ' building it inline in the call would leave nothing to read back from.
        Dim newPosIdNameParameter As SqlParameter = DataUtility.OutputParameter("@NewPosIdName", newPosIdName)
        ' The output parameter is passed last, after @UserId and @EntityId, together with the
        ' caller's transaction and timeout.
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryRENVATECUser_GenerateNewPOSIDName", transaction, timeout, DataUtility.Parameter("@UserId", userId), DataUtility.Parameter("@EntityId", entityId), newPosIdNameParameter)
        ' Must run after ExecuteNonQuery. Reading earlier would copy back the seed value instead
        ' of what the procedure set.
        DataUtility.ReadOutput(newPosIdNameParameter, newPosIdName)
        ' The result is held in executed rather than returned directly, so that ReadOutput can run
        ' first.
        Return executed
    End Function

    Public Function qryRENVATECUser_GenerateUniqueEmployeeNumber(ByVal userId As Object, ByVal entityId As Object, ByRef employeeNumber As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        ' The parameter instance is kept so that DataUtility.ReadOutput can read it back after the
        ' call.
        Dim employeeNumberParameter As SqlParameter = DataUtility.OutputParameter("@EmployeeNumber", employeeNumber)
        ' Inputs are @UserId and @EntityId; the output parameter follows them.
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryRENVATECUser_GenerateUniqueEmployeeNumber", transaction, timeout, DataUtility.Parameter("@UserId", userId), DataUtility.Parameter("@EntityId", entityId), employeeNumberParameter)
        ' Copies the output into employeeNumber. This must stay after ExecuteNonQuery for the
        ' caller to see the generated value.
        DataUtility.ReadOutput(employeeNumberParameter, employeeNumber)
        ' Returns the ExecuteNonQuery count; the employee number reaches the caller only through
        ' the ByRef argument.
        Return executed
    End Function

    ''' <summary>
    ''' Reader pattern: DataUtility.ExecuteReader receives the procedure name, transaction and
    ''' parameters, with no timeout. The IDataReader is handed to the caller, which owns it and
    ''' should dispose of it when finished.
    ''' </summary>
    Public Function qryRENVATECUser_GetAllEntityByPosId_Reader(ByVal posId As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECUser_GetAllEntityByPosId", transaction, DataUtility.Parameter("@PosId", posId))
    End Function

    Public Function qryRENVATECUser_GetByBadgeNo_Reader(ByVal badgeNo As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECUser_GetByBadgeNo", transaction, DataUtility.Parameter("@BadgeNo", badgeNo))
    End Function

    Public Function qryRENVATECUser_GetByEmployeeID(ByVal employeeID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECUser_GetByEmployeeID", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EmployeeID", employeeID))
    End Function

    Public Function qryRENVATECUser_GetByEmployeeID_Reader(ByVal employeeID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECUser_GetByEmployeeID", transaction, DataUtility.Parameter("@EmployeeID", employeeID))
    End Function

    Public Function qryRENVATECUser_GetByEmployeeNumber(ByVal employeeNumber As Object, ByVal entityId As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECUser_GetByEmployeeNumber", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EmployeeNumber", employeeNumber), DataUtility.Parameter("@EntityId", entityId))
    End Function

    ''' <summary>
    ''' Reader counterpart of qryRENVATECUser_GetByEmployeeNumber, taking the same two inputs in the
    ''' same order.
    ''' </summary>
    Public Function qryRENVATECUser_GetByEmployeeNumber_Reader(ByVal employeeNumber As Object, ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECUser_GetByEmployeeNumber", transaction, DataUtility.Parameter("@EmployeeNumber", employeeNumber), DataUtility.Parameter("@EntityID", entityID))
    End Function

    Public Function qryRENVATECUser_GetByEntityID(ByVal entityID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECUser_GetByEntityID", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityID", entityID))
    End Function

    Public Function qryRENVATECUser_GetByEntityIDUsingPosPswd(ByVal entityID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECUser_GetByEntityIDUsingPosPswd", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityID", entityID))
    End Function

    Public Function qryRENVATECUser_GetByEntityID_LJS_Reader(ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECUser_GetByEntityID_LJS", transaction, DataUtility.Parameter("@EntityID", entityID))
    End Function

    Public Function qryRENVATECUser_GetByEntityID_Reader(ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECUser_GetByEntityID", transaction, DataUtility.Parameter("@EntityID", entityID))
    End Function

    Public Function qryRENVATECUser_GetByEntityID_TerminationFlag(ByVal entityID As Object, ByVal terminationFlag As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECUser_GetByEntityID_TerminationFlag", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@TerminationFlag", terminationFlag))
    End Function

    Public Function qryRENVATECUser_GetByEntityID_TerminationFlag_Reader(ByVal entityID As Object, ByVal iTerminationFlag As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECUser_GetByEntityID_TerminationFlag", transaction, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@ITerminationFlag", iTerminationFlag))
    End Function

    Public Function qryRENVATECUser_GetByFullName_Reader(ByVal fullName As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECUser_GetByFullName", transaction, DataUtility.Parameter("@FullName", fullName))
    End Function

    Public Function qryRENVATECUser_GetByMultipleEntityIDs_TerminationFlag_Reader(ByVal multipleEntityIDs As Object, ByVal terminationFlag As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECUser_GetByMultipleEntityIDs_TerminationFlag", transaction, DataUtility.Parameter("@MultipleEntityIDs", multipleEntityIDs), DataUtility.Parameter("@TerminationFlag", terminationFlag))
    End Function

    Public Function qryRENVATECUser_GetByPOSIDName(ByVal entityId As Object, ByVal posIdName As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECUser_GetByPOSIDName", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@PosIdName", posIdName))
    End Function

    Public Function qryRENVATECUser_GetByPosId_Reader(ByVal entityId As Object, ByVal posId As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECUser_GetByPosId", transaction, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@PosId", posId))
    End Function

    Public Function qryRENVATECUser_GetByTaskPermission(ByVal taskBitNumber As Object, ByVal entityID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECUser_GetByTaskPermission", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@TaskBitNumber", taskBitNumber), DataUtility.Parameter("@EntityID", entityID))
    End Function

    ''' <summary>
    ''' Reader over the _LJS procedure, with the same two inputs as
    ''' qryRENVATECUser_GetByTaskPermission.
    ''' </summary>
    Public Function qryRENVATECUser_GetByTaskPermission_LJS_Reader(ByVal taskBitNumber As Object, ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECUser_GetByTaskPermission_LJS", transaction, DataUtility.Parameter("@TaskBitNumber", taskBitNumber), DataUtility.Parameter("@EntityID", entityID))
    End Function

    ''' <summary>
    ''' Reader counterpart of qryRENVATECUser_GetByTaskPermission; it shares the procedure and the
    ''' parameter order.
    ''' </summary>
    Public Function qryRENVATECUser_GetByTaskPermission_Reader(ByVal taskBitNumber As Object, ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECUser_GetByTaskPermission", transaction, DataUtility.Parameter("@TaskBitNumber", taskBitNumber), DataUtility.Parameter("@EntityID", entityID))
    End Function

    Public Function qryRENVATECUser_GetByUserEmail_Reader(ByVal value1 As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECUser_GetByUserEmail", transaction, DataUtility.Parameter("@Value1", value1))
    End Function

    Public Function qryRENVATECUser_GetByUserID(ByVal userID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECUser_GetByUserID", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@UserID", userID))
    End Function

    ''' <summary>
    ''' Reader counterpart of qryRENVATECUser_GetByUserID.
    ''' </summary>
    Public Function qryRENVATECUser_GetByUserID_Reader(ByVal userID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECUser_GetByUserID", transaction, DataUtility.Parameter("@UserID", userID))
    End Function

    Public Function qryRENVATECUser_GetByUserName_Reader(ByVal userName As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECUser_GetByUserName", transaction, DataUtility.Parameter("@UserName", userName))
    End Function

    Public Function qryRENVATECUser_GetClonedUsersByEmployeeId_Reader(ByVal employeeID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECUser_GetClonedUsersByEmployeeId", transaction, DataUtility.Parameter("@EmployeeID", employeeID))
    End Function

    Public Function qryRENVATECUser_GetCultureCode(ByVal userID As Object, ByRef culture As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        ' Kept in a local so it can be read after execution.
        Dim cultureParameter As SqlParameter = DataUtility.OutputParameter("@Culture", culture)
        ' @UserID comes first and the output parameter last.
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryRENVATECUser_GetCultureCode", transaction, timeout, DataUtility.Parameter("@UserID", userID), cultureParameter)
        ' Writes the procedure's @Culture value into culture. It must follow ExecuteNonQuery.
        DataUtility.ReadOutput(cultureParameter, culture)
        ' Returns the ExecuteNonQuery count; the culture code travels only through the ByRef
        ' argument.
        Return executed
    End Function

    Public Function qryRENVATECUser_GetDetailsByUserID_NonEmptyDate(ByVal userID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECUser_GetDetailsByUserID_NonEmptyDate", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@UserID", userID))
    End Function

    Public Function qryRENVATECUser_GetEmailByUserID(ByVal userID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECUser_GetEmailByUserID", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@UserID", userID))
    End Function

    Public Function qryRENVATECUser_GetWebSite(ByVal userID As Object, ByRef webSiteHost As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        ' The instance is retained for DataUtility.ReadOutput.
        Dim webSiteHostParameter As SqlParameter = DataUtility.OutputParameter("@WebSiteHost", webSiteHost)
        ' Executes with @UserID followed by the output parameter.
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryRENVATECUser_GetWebSite", transaction, timeout, DataUtility.Parameter("@UserID", userID), webSiteHostParameter)
        ' Copies the host value back into webSiteHost. Moving this line above the execute call
        ' would return the seed value instead.
        DataUtility.ReadOutput(webSiteHostParameter, webSiteHost)
        ' Returns the ExecuteNonQuery count, not the host.
        Return executed
    End Function

    Public Function qryRENVATECUser_ListForImport(ByVal entityID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECUser_ListForImport", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityID", entityID))
    End Function

    Public Function qryRENVATECUser_Logon_Reader(ByVal userName As Object, ByVal encryptedPassword As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECUser_Logon", transaction, DataUtility.Parameter("@UserName", userName), DataUtility.Parameter("@EncryptedPassword", encryptedPassword))
    End Function

    Public Function qryRENVATECUser_SelectClerkName_Reader(ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECUser_SelectClerkName", transaction, DataUtility.Parameter("@EntityID", entityID))
    End Function

    Public Function qryRENVATECUser_SelectNameUserIDNotTerminated(ByVal entityID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECUser_SelectNameUserIDNotTerminated", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityID", entityID))
    End Function

    ''' <summary>
    ''' Non-query pattern: DataUtility.ExecuteNonQuery gets the transaction and timeout, and its
    ''' Integer is returned. Like the logon reader, encryptedPassword is passed through unchanged.
    ''' </summary>
    Public Function qryRENVATECUser_SetPassword(ByVal userName As Object, ByVal encryptedPassword As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECUser_SetPassword", transaction, timeout, DataUtility.Parameter("@UserName", userName), DataUtility.Parameter("@EncryptedPassword", encryptedPassword))
    End Function

    Public Function qryRENVATECUser_TerminateEmployeeByPosID(ByVal firstName As Object, ByVal lastName As Object, ByVal pOSIdName As Object, ByVal entityId As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECUser_TerminateEmployeeByPosID", transaction, timeout, DataUtility.Parameter("@FirstName", firstName), DataUtility.Parameter("@LastName", lastName), DataUtility.Parameter("@POSIdName", pOSIdName), DataUtility.Parameter("@EntityId", entityId))
    End Function

    Public Function qryRENVATECUser_TerminateEmployeeByUserID(ByVal userID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECUser_TerminateEmployeeByUserID", transaction, timeout, DataUtility.Parameter("@UserID", userID))
    End Function

    Public Function qryRENVATECUser_Update(ByVal userID As Object, ByVal userName As Object, ByVal userPassword As Object, ByVal entityID As Object, ByVal entityTypeID As Object, ByVal title As Object, ByVal firstName As Object, ByVal middleName As Object, ByVal lastName As Object, ByVal address1 As Object, ByVal address2 As Object, ByVal city As Object, ByVal state As Object, ByVal postCode As Object, ByVal country As Object, ByVal telephone As Object, ByVal fax As Object, ByVal mailAddress1 As Object, ByVal mailAddress2 As Object, ByVal mailCity As Object, ByVal mailState As Object, ByVal mailPostCode As Object, ByVal mailCountry As Object, ByVal jobTitle As Object, ByVal rank As Object, ByVal status As Object, ByVal user_Email As Object, ByVal mobile As Object, ByVal dateOfBirth As Object, ByVal iDNumber As Object, ByVal employeeID As Object, ByVal pOSIDName As Object, ByVal isSplashHidden As Object, ByVal pOSPswd As Object, ByVal since As Object, ByVal typeValue As Object, ByVal divisionID As Object, ByVal departmentID As Object, ByVal jobTitleID As Object, ByVal teamID As Object, ByVal employeeNumber As Object, ByVal languageId As Object, ByVal longDateFormat As Object, ByVal shortDateFormat As Object, ByVal timeZoneOffsetHours As Object, ByVal emergencyContact As Object, ByVal emergencyRelationship As Object, ByVal emergencyPhone As Object, ByVal emergencyMobile As Object, ByVal cultureID As Object, ByVal webSiteID As Object, ByVal skinId As Object, ByVal payAllBreaks As Object, ByVal transactionValue As Object, ByVal value55 As Object, ByVal value56 As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        ' Each argument is paired with its parameter name in one long call. To add or remove a
        ' field, change the signature and this call together, keeping each name matched to its own
        ' argument.
        Return DataUtility.ExecuteNonQuery("qryRENVATECUser_Update", transaction, timeout, DataUtility.Parameter("@UserID", userID), DataUtility.Parameter("@UserName", userName), DataUtility.Parameter("@UserPassword", userPassword), DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@EntityTypeID", entityTypeID), DataUtility.Parameter("@Title", title), DataUtility.Parameter("@FirstName", firstName), DataUtility.Parameter("@MiddleName", middleName), DataUtility.Parameter("@LastName", lastName), DataUtility.Parameter("@Address1", address1), DataUtility.Parameter("@Address2", address2), DataUtility.Parameter("@City", city), DataUtility.Parameter("@State", state), DataUtility.Parameter("@PostCode", postCode), DataUtility.Parameter("@Country", country), DataUtility.Parameter("@Telephone", telephone), DataUtility.Parameter("@Fax", fax), DataUtility.Parameter("@MailAddress1", mailAddress1), DataUtility.Parameter("@MailAddress2", mailAddress2), DataUtility.Parameter("@MailCity", mailCity), DataUtility.Parameter("@MailState", mailState), DataUtility.Parameter("@MailPostCode", mailPostCode), DataUtility.Parameter("@MailCountry", mailCountry), DataUtility.Parameter("@JobTitle", jobTitle), DataUtility.Parameter("@Rank", rank), DataUtility.Parameter("@Status", status), DataUtility.Parameter("@User_Email", user_Email), DataUtility.Parameter("@Mobile", mobile), DataUtility.Parameter("@DateOfBirth", dateOfBirth), DataUtility.Parameter("@IDNumber", iDNumber), DataUtility.Parameter("@EmployeeID", employeeID), DataUtility.Parameter("@POSIDName", pOSIDName), DataUtility.Parameter("@IsSplashHidden", isSplashHidden), DataUtility.Parameter("@POSPswd", pOSPswd), DataUtility.Parameter("@Since", since), DataUtility.Parameter("@Type", typeValue), DataUtility.Parameter("@DivisionID", divisionID), DataUtility.Parameter("@DepartmentID", departmentID), DataUtility.Parameter("@JobTitleID", jobTitleID), DataUtility.Parameter("@TeamID", teamID), DataUtility.Parameter("@EmployeeNumber", employeeNumber), DataUtility.Parameter("@LanguageId", languageId), DataUtility.Parameter("@LongDateFormat", longDateFormat), DataUtility.Parameter("@ShortDateFormat", shortDateFormat), DataUtility.Parameter("@TimeZoneOffsetHours", timeZoneOffsetHours), DataUtility.Parameter("@EmergencyContact", emergencyContact), DataUtility.Parameter("@EmergencyRelationship", emergencyRelationship), DataUtility.Parameter("@EmergencyPhone", emergencyPhone), DataUtility.Parameter("@EmergencyMobile", emergencyMobile), DataUtility.Parameter("@CultureID", cultureID), DataUtility.Parameter("@WebSiteID", webSiteID), DataUtility.Parameter("@SkinId", skinId), DataUtility.Parameter("@PayAllBreaks", payAllBreaks), DataUtility.Parameter("@Transaction", transactionValue), DataUtility.Parameter("@Value55", value55), DataUtility.Parameter("@Value56", value56))
    End Function

    Public Function qryRENVATECUser_UpdateEmployeeID(ByVal userID As Object, ByVal employeeID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECUser_UpdateEmployeeID", transaction, timeout, DataUtility.Parameter("@UserID", userID), DataUtility.Parameter("@EmployeeID", employeeID))
    End Function

    Public Function qryRENVATECUser_UpdateLogonsSinceExpiry(ByVal userID As Object, ByVal logonsSinceExpiry As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECUser_UpdateLogonsSinceExpiry", transaction, timeout, DataUtility.Parameter("@UserID", userID), DataUtility.Parameter("@LogonsSinceExpiry", logonsSinceExpiry))
    End Function

    Public Function qryRENVATECUser_UpdateUserName(ByVal userID As Object, ByVal userName As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECUser_UpdateUserName", transaction, timeout, DataUtility.Parameter("@UserID", userID), DataUtility.Parameter("@UserName", userName))
    End Function

    ''' <summary>
    ''' Runs through DataUtility.ExecuteScalar, so it takes no timeout and returns the procedure's
    ''' single Object result rather than an affected-row count.
    ''' </summary>
    Public Function qryRENVATECUser_UpdateUsersNamesByPosID_Scalar(ByVal firstName As Object, ByVal lastName As Object, ByVal pOSIdName As Object, ByVal entityId As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Object
        Return DataUtility.ExecuteScalar("qryRENVATECUser_UpdateUsersNamesByPosID", transaction, DataUtility.Parameter("@FirstName", firstName), DataUtility.Parameter("@LastName", lastName), DataUtility.Parameter("@POSIdName", pOSIdName), DataUtility.Parameter("@EntityId", entityId))
    End Function

End Module

End Namespace
