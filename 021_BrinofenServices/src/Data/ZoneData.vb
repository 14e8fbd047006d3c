Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module ZoneData

    ''' <summary>
    ''' The result is untyped and passed on unchanged from DataUtility.ExecuteScalar. A caller
    ''' should treat Nothing and DBNull as "no result" before converting, as the scalar callers in
    ''' OfflineServiceShared do.
    ''' </summary>
    Public Function qryRENVATECEntityZone_CheckEntityInZone_Scalar(ByVal entityID As Object, ByVal zoneID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Object
        Return DataUtility.ExecuteScalar("qryRENVATECEntityZone_CheckEntityInZone", transaction, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@ZoneID", zoneID))
    End Function

    ''' <summary>
    ''' Every write member passes timeout straight to DataUtility.ExecuteNonQuery, between the
    ''' transaction and the procedure parameters, and returns its Integer count. Pass the caller's
    ''' transaction to keep this delete in the same unit of work as any matching insert.
    ''' </summary>
    Public Function qryRENVATECEntityZone_Delete(ByVal entityID As Object, ByVal zoneID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECEntityZone_Delete", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@ZoneID", zoneID))
    End Function

    ''' <summary>
    ''' Only the entity is sent, unlike Delete and DeleteByType, so which of its rows go is decided
    ''' wholly by the procedure.
    ''' </summary>
    Public Function qryRENVATECEntityZone_DeleteAutoZone(ByVal entityId As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECEntityZone_DeleteAutoZone", transaction, timeout, DataUtility.Parameter("@EntityId", entityId))
    End Function

    Public Function qryRENVATECEntityZone_DeleteByType(ByVal entityID As Object, ByVal zoneType As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECEntityZone_DeleteByType", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@ZoneType", zoneType))
    End Function

    ''' <summary>
    ''' The reader comes back open and belongs to the caller, who must close it. The services in
    ''' this program wrap such readers in Using. Reader members take no timeout argument.
    ''' </summary>
    Public Function qryRENVATECEntityZone_GetAllZonesForEntity_Reader(ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntityZone_GetAllZonesForEntity", transaction, DataUtility.Parameter("@EntityID", entityID))
    End Function

    ''' <summary>
    ''' Runs the same procedure with the same parameters as the _Reader twin below. tableName,
    ''' dataSet, transaction, timeout and fillPrimaryKey go unchanged to DataUtility.FillDataSet,
    ''' ahead of the procedure parameters. A change to the procedure's parameters must be made in
    ''' both members.
    ''' </summary>
    Public Function qryRENVATECEntityZone_GetByEntityIDZoneType(ByVal entityID As Object, ByVal zoneType As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntityZone_GetByEntityIDZoneType", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@ZoneType", zoneType))
    End Function

    Public Function qryRENVATECEntityZone_GetByEntityIDZoneType_Reader(ByVal entityID As Object, ByVal zoneType As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntityZone_GetByEntityIDZoneType", transaction, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@ZoneType", zoneType))
    End Function

    Public Function qryRENVATECEntityZone_GetStoresInSameZoneAsEntityID(ByVal entityID As Object, ByVal zoneType As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntityZone_GetStoresInSameZoneAsEntityID", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@ZoneType", zoneType))
    End Function

    Public Function qryRENVATECEntityZone_GetZoneIDsByEntityIDListZoneType_Reader(ByVal value1 As Object, ByVal zoneType As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntityZone_GetZoneIDsByEntityIDListZoneType", transaction, DataUtility.Parameter("@Value1", value1), DataUtility.Parameter("@ZoneType", zoneType))
    End Function

    ''' <summary>
    ''' Insert and InsertUpdate take the same two ids and differ only in the procedure run.
    ''' </summary>
    Public Function qryRENVATECEntityZone_Insert(ByVal entityID As Object, ByVal zoneID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECEntityZone_Insert", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@ZoneID", zoneID))
    End Function

    Public Function qryRENVATECEntityZone_InsertAutoZone(ByVal entityId As Object, ByVal valueID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECEntityZone_InsertAutoZone", transaction, timeout, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@ValueID", valueID))
    End Function

    Public Function qryRENVATECEntityZone_InsertUpdate(ByVal entityID As Object, ByVal zoneID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECEntityZone_InsertUpdate", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@ZoneID", zoneID))
    End Function

    ''' <summary>
    ''' All three parameters are always sent, even when userID and displayStoresOfAllStatus are left
    ''' as Nothing. What the procedure receives then depends on DataUtility.Parameter.
    ''' </summary>
    Public Function qryRENVATECEntityZone_ListEntityByZoneID_Reader(ByVal zoneID As Object, Optional ByVal userID As Object = Nothing, Optional ByVal displayStoresOfAllStatus As Object = Nothing, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntityZone_ListEntityByZoneID", transaction, DataUtility.Parameter("@ZoneID", zoneID), DataUtility.Parameter("@UserID", userID), DataUtility.Parameter("@DisplayStoresOfAllStatus", displayStoresOfAllStatus))
    End Function

    ''' <summary>
    ''' No parameters are built; only the transaction is forwarded.
    ''' </summary>
    Public Function qryRENVATECZoneType_GetAllOrderByID_Reader(Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECZoneType_GetAllOrderByID", transaction)
    End Function

    Public Function qryRENVATECZoneType_GetByZoneTypeID_Reader(ByVal zoneTypeId As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECZoneType_GetByZoneTypeID", transaction, DataUtility.Parameter("@ZoneTypeId", zoneTypeId))
    End Function

    Public Function qryRENVATECZoneType_GetByZoneType_Reader(ByVal zoneType As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECZoneType_GetByZoneType", transaction, DataUtility.Parameter("@ZoneType", zoneType))
    End Function

    ''' <summary>
    ''' Twin of qryRENVATECZoneType_SelectAll_Reader: the same procedure, with results filled into a
    ''' DataSet instead of streamed.
    ''' </summary>
    Public Function qryRENVATECZoneType_SelectAll(Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECZoneType_SelectAll", tableName, dataSet, transaction, timeout, fillPrimaryKey)
    End Function

    Public Function qryRENVATECZoneType_SelectAll_Reader(Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECZoneType_SelectAll", transaction)
    End Function

    ''' <summary>
    ''' Returns the filled DataSet, not a Boolean. A caller tells whether the zone exists from the
    ''' rows that come back.
    ''' </summary>
    Public Function qryRENVATECZone_CheckIfZoneExists(ByVal zone As Object, ByVal zoneTypeID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECZone_CheckIfZoneExists", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@Zone", zone), DataUtility.Parameter("@ZoneTypeID", zoneTypeID))
    End Function

    ''' <summary>
    ''' Takes only the zone id, unlike the EntityZone deletes, which need an entity as well.
    ''' </summary>
    Public Function qryRENVATECZone_Delete(ByVal zoneId As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECZone_Delete", transaction, timeout, DataUtility.Parameter("@ZoneId", zoneId))
    End Function

    Public Function qryRENVATECZone_GetByID_Reader(ByVal zoneID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECZone_GetByID", transaction, DataUtility.Parameter("@ZoneID", zoneID))
    End Function

    Public Function qryRENVATECZone_InsertExistingType(ByVal zone As Object, ByVal zoneTypeID As Object, ByRef zoneID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        ' The output parameter is kept in a variable so that the same instance passed to the
        ' procedure can be read after it runs.
        Dim zoneIDParameter As SqlParameter = DataUtility.OutputParameter("@ZoneID", zoneID)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryRENVATECZone_InsertExistingType", transaction, timeout, DataUtility.Parameter("@Zone", zone), DataUtility.Parameter("@ZoneTypeID", zoneTypeID), zoneIDParameter)
        ' Must come after ExecuteNonQuery: an output parameter is only set by execution, so
        ' reading earlier would leave zoneID holding the value passed in.
        DataUtility.ReadOutput(zoneIDParameter, zoneID)
        Return executed
    End Function

    Public Function qryRENVATECZone_SelectByZone(ByVal zone As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECZone_SelectByZone", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@Zone", zone))
    End Function

    Public Function qryRENVATECZone_SelectByZoneAndType_Reader(ByVal zone As Object, ByVal zoneType As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECZone_SelectByZoneAndType", transaction, DataUtility.Parameter("@Zone", zone), DataUtility.Parameter("@ZoneType", zoneType))
    End Function

    Public Function qryRENVATECZone_SelectByZoneType(ByVal zoneType As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECZone_SelectByZoneType", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@ZoneType", zoneType))
    End Function

    Public Function qryRENVATECZone_SelectByZoneTypeID(ByVal zoneTypeID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECZone_SelectByZoneTypeID", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@ZoneTypeID", zoneTypeID))
    End Function

    ''' <summary>
    ''' Reader twin of the DataSet member above; both run qryRENVATECZone_SelectByZoneTypeID with
    ''' the same single parameter.
    ''' </summary>
    Public Function qryRENVATECZone_SelectByZoneTypeID_Reader(ByVal zoneTypeID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECZone_SelectByZoneTypeID", transaction, DataUtility.Parameter("@ZoneTypeID", zoneTypeID))
    End Function

    ''' <summary>
    ''' Reader twin of qryRENVATECZone_SelectByZoneType; the caller owns and closes the returned
    ''' reader.
    ''' </summary>
    Public Function qryRENVATECZone_SelectByZoneType_Reader(ByVal zoneType As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECZone_SelectByZoneType", transaction, DataUtility.Parameter("@ZoneType", zoneType))
    End Function

    Public Function qryRENVATECZone_SelectByZone_Reader(ByVal zone As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECZone_SelectByZone", transaction, DataUtility.Parameter("@Zone", zone))
    End Function

End Module

End Namespace
