Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module EntityData

    ''' <summary>
    ''' Without a transaction, the returned reader owns a connection opened just for it, which
    ''' closes only when the reader is closed. Wrap the reader in Using, or the connection stays
    ''' open.
    ''' </summary>
    Public Function qryRENVATECDeliveryChannel_GetAllDeliveryChannelTypeIDsByEntityID_Reader(ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        ' If ExecuteReader throws before a reader exists, the connection it opened is closed and
        ' the exception is rethrown.
        Return DataUtility.ExecuteReader("qryRENVATECDeliveryChannel_GetAllDeliveryChannelTypeIDsByEntityID", transaction, DataUtility.Parameter("@EntityID", entityID))
    End Function

    ''' <summary>
    ''' Returns the affected-row count that SqlCommand.ExecuteNonQuery reports, which is -1 when the
    ''' procedure turns row counts off. The count is not a success flag.
    ''' </summary>
    Public Function qryRENVATECEntityData_ClearEntityDataForItemInitialisation_LJS(ByVal entityID As Object, ByVal vendorID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        ' With no transaction, the clear runs and commits on its own connection. To make it roll
        ' back along with other writes, pass a transaction from DataUtility.BeginTransaction and
        ' finish it with CommitTransaction or RollbackTransaction.
        Return DataUtility.ExecuteNonQuery("qryRENVATECEntityData_ClearEntityDataForItemInitialisation_LJS", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@VendorID", vendorID))
    End Function

    ''' <summary>
    ''' Fills the status rows for one entity into tableName, creating a DataSet when dataSet is
    ''' Nothing.
    ''' </summary>
    Public Function qryRENVATECEntityStatus_GetByEntityID(ByVal entityId As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntityStatus_GetByEntityID", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId))
    End Function

    ''' <summary>
    ''' Returns the first column of the first row. That is Nothing when there are no rows and
    ''' DBNull.Value when the value is NULL, so check for both before converting.
    ''' </summary>
    Public Function qryRENVATECEntity_CheckEntityID_Scalar(ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Object
        ' ExecuteScalar takes no timeout, and passes 0 to DataHelper.CreateCommand in both of its
        ' paths.
        Return DataUtility.ExecuteScalar("qryRENVATECEntity_CheckEntityID", transaction, DataUtility.Parameter("@EntityID", entityID))
    End Function

    Public Function qryRENVATECEntity_FindEntityByIPAddress_Scalar(ByVal ipAddress As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Object
        Return DataUtility.ExecuteScalar("qryRENVATECEntity_FindEntityByIPAddress", transaction, DataUtility.Parameter("@IpAddress", ipAddress))
    End Function

    ''' <summary>
    ''' Reverse lookup of the call above, keyed by entity id. Read the result the same way, checking
    ''' for Nothing and DBNull.Value.
    ''' </summary>
    Public Function qryRENVATECEntity_FindIPAddress_Scalar(ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Object
        Return DataUtility.ExecuteScalar("qryRENVATECEntity_FindIPAddress", transaction, DataUtility.Parameter("@EntityID", entityID))
    End Function

    ''' <summary>
    ''' DataSet form of the entity lookup, which suits callers that bind or edit rows. The reader
    ''' form below streams the same procedure's rows instead.
    ''' </summary>
    Public Function qryRENVATECEntity_GetByEntityID(ByVal entityId As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_GetByEntityID", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId))
    End Function

    ''' <summary>
    ''' With a transaction, the reader runs on the transaction's connection. Close it before running
    ''' another command on that connection unless the connection allows multiple active result sets.
    ''' </summary>
    Public Function qryRENVATECEntity_GetByEntityID_Reader(ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntity_GetByEntityID", transaction, DataUtility.Parameter("@EntityID", entityID))
    End Function

    ''' <summary>
    ''' Six values are sent in the order shown. Boolean flags pass through DbValue unchanged, and
    ''' any flag left as Nothing goes as SQL NULL.
    ''' </summary>
    Public Function qryRENVATECEntity_GetByMaster(ByVal entityId As Object, ByVal territoryList As Object, ByVal includeInStoreSales As Object, ByVal includeInPurchaseReports As Object, ByVal includeInBudgetReports As Object, ByVal includeInManageReports As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_GetByMaster", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@TerritoryList", territoryList), DataUtility.Parameter("@IncludeInStoreSales", includeInStoreSales), DataUtility.Parameter("@IncludeInPurchaseReports", includeInPurchaseReports), DataUtility.Parameter("@IncludeInBudgetReports", includeInBudgetReports), DataUtility.Parameter("@IncludeInManageReports", includeInManageReports))
    End Function

    ''' <summary>
    ''' Takes the same territory list and inclusion flags as the master query, without an entity id.
    ''' The territory list is sent as one value, exactly as given.
    ''' </summary>
    Public Function qryRENVATECEntity_GetByTerritoryAndReportInclusion(ByVal territoryList As Object, ByVal includeInStoreSales As Object, ByVal includeInPurchaseReports As Object, ByVal includeInBudgetReports As Object, ByVal includeInManageReports As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_GetByTerritoryAndReportInclusion", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@TerritoryList", territoryList), DataUtility.Parameter("@IncludeInStoreSales", includeInStoreSales), DataUtility.Parameter("@IncludeInPurchaseReports", includeInPurchaseReports), DataUtility.Parameter("@IncludeInBudgetReports", includeInBudgetReports), DataUtility.Parameter("@IncludeInManageReports", includeInManageReports))
    End Function

    ''' <summary>
    ''' Takes the same six arguments as the master query, in the same order, but runs a different
    ''' procedure.
    ''' </summary>
    Public Function qryRENVATECEntity_GetByTerritoryForPrincipal(ByVal entityId As Object, ByVal territoryList As Object, ByVal includeInStoreSales As Object, ByVal includeInPurchaseReports As Object, ByVal includeInBudgetReports As Object, ByVal includeInManageReports As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_GetByTerritoryForPrincipal", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@TerritoryList", territoryList), DataUtility.Parameter("@IncludeInStoreSales", includeInStoreSales), DataUtility.Parameter("@IncludeInPurchaseReports", includeInPurchaseReports), DataUtility.Parameter("@IncludeInBudgetReports", includeInBudgetReports), DataUtility.Parameter("@IncludeInManageReports", includeInManageReports))
    End Function

    Public Function qryRENVATECEntity_GetByUserID_AtoZ(ByVal userID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_GetByUserID_AtoZ", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@UserID", userID))
    End Function

    ''' <summary>
    ''' Takes the same user id as the A-to-Z query and fills its own table. Give each a distinct
    ''' tableName when they share a DataSet.
    ''' </summary>
    Public Function qryRENVATECEntity_GetByUserID_GroupByZones(ByVal userID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_GetByUserID_GroupByZones", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@UserID", userID))
    End Function

    ''' <summary>
    ''' Entity list for one user. The DataSet it returns is the caller's own when one was passed.
    ''' </summary>
    Public Function qryRENVATECEntity_GetByUserID_InclMasterPrincipalCorporate(ByVal userID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_GetByUserID_InclMasterPrincipalCorporate", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@UserID", userID))
    End Function

    ''' <summary>
    ''' Takes the same user argument as the query above, but runs a different procedure.
    ''' </summary>
    Public Function qryRENVATECEntity_GetByUserID_InclMasterPrincipalCorporate_OpenOnly(ByVal userID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_GetByUserID_InclMasterPrincipalCorporate_OpenOnly", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@UserID", userID))
    End Function

    ''' <summary>
    ''' The caller must close the returned reader; without a transaction, that is what releases its
    ''' connection.
    ''' </summary>
    Public Function qryRENVATECEntity_GetByUserID_Reader(ByVal userID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntity_GetByUserID", transaction, DataUtility.Parameter("@UserID", userID))
    End Function

    Public Function qryRENVATECEntity_GetEntitiesByEntityIDList_Reader(ByVal value1 As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntity_GetEntitiesByEntityIDList", transaction, DataUtility.Parameter("@Value1", value1))
    End Function

    ''' <summary>
    ''' Both dates are sent as given, after DateTime values pass through
    ''' DataHelper.ParameterDbValue. A date of Nothing goes as SQL NULL.
    ''' </summary>
    Public Function qryRENVATECEntity_GetEntitiesWithLabourChurn_Reader(ByVal startDate As Object, ByVal endDate As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntity_GetEntitiesWithLabourChurn", transaction, DataUtility.Parameter("@StartDate", startDate), DataUtility.Parameter("@EndDate", endDate))
    End Function

    ''' <summary>
    ''' Reader over one entity together with its status. The reader's connection handling matches
    ''' the other Reader methods.
    ''' </summary>
    Public Function qryRENVATECEntity_GetEntityAndStatus_Reader(ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntity_GetEntityAndStatus", transaction, DataUtility.Parameter("@EntityID", entityID))
    End Function

    ''' <summary>
    ''' No arguments, so ExecuteReader builds the command with an empty parameter list.
    ''' </summary>
    Public Function qryRENVATECEntity_GetEntityCultures_Reader(Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntity_GetEntityCultures", transaction)
    End Function

    ''' <summary>
    ''' Parameterless reader like the cultures query. It needs only an optional transaction.
    ''' </summary>
    Public Function qryRENVATECEntity_GetEntityCurrencies_Reader(Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntity_GetEntityCurrencies", transaction)
    End Function

    Public Function qryRENVATECEntity_GetEntityIDByEntityName(ByVal entity As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_GetEntityIDByEntityName", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@Entity", entity))
    End Function

    ''' <summary>
    ''' Looks up the entity id by store number. A numeric storeNumber goes through ParameterDbValue
    ''' for its type, while a String goes unchanged.
    ''' </summary>
    Public Function qryRENVATECEntity_GetEntityIDByStoreNumber(ByVal storeNumber As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_GetEntityIDByStoreNumber", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@StoreNumber", storeNumber))
    End Function

    ''' <summary>
    ''' The store numbers and the delimiter are each sent as a single value. Splitting the list is
    ''' left to the procedure.
    ''' </summary>
    Public Function qryRENVATECEntity_GetInvalidStoreNumbers(ByVal storeNumbers As Object, ByVal delimiter As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_GetInvalidStoreNumbers", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@StoreNumbers", storeNumbers), DataUtility.Parameter("@Delimiter", delimiter))
    End Function

    ''' <summary>
    ''' Takes a delimited list and its delimiter, like the store number check, but the list holds
    ''' week-ending dates.
    ''' </summary>
    Public Function qryRENVATECEntity_GetInvalidWeekEndingDates(ByVal weekEndingDates As Object, ByVal delimiter As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_GetInvalidWeekEndingDates", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@WeekEndingDates", weekEndingDates), DataUtility.Parameter("@Delimiter", delimiter))
    End Function

    Public Function qryRENVATECEntity_GetMasterEmailByEntityID_Scalar(ByVal storeEntityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Object
        Return DataUtility.ExecuteScalar("qryRENVATECEntity_GetMasterEmailByEntityID", transaction, DataUtility.Parameter("@StoreEntityID", storeEntityID))
    End Function

    ''' <summary>
    ''' No parameters. The reader's connection stays open until the caller closes the reader.
    ''' </summary>
    Public Function qryRENVATECEntity_GetOpenStores_Reader(Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntity_GetOpenStores", transaction)
    End Function

    ''' <summary>
    ''' Fills the owner row for a store entity into tableName.
    ''' </summary>
    Public Function qryRENVATECEntity_GetOwnerEntityIDByStoreEntityID(ByVal entityID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_GetOwnerEntityIDByStoreEntityID", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityID", entityID))
    End Function

    ''' <summary>
    ''' Returns the executed count and writes the store number into the caller's storeNumber
    ''' variable. For example, passing Nothing gives an output parameter of size 4000; if the
    ''' procedure returns 42, storeNumber becomes 42, and if it returns NULL, storeNumber stays
    ''' Nothing.
    ''' </summary>
    Public Function qryRENVATECEntity_GetStoreNumberByEntityID(ByVal entityID As Object, ByRef storeNumber As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        ' The parameter takes its type from storeNumber's current value, which is not sent. A
        ' Nothing or String value gets Size 4000 so that text can be returned.
        Dim storeNumberParameter As SqlParameter = DataUtility.OutputParameter("@StoreNumber", storeNumber)
        ' ReadOutput must come after this call, because the output value exists only once the
        ' procedure has run.
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryRENVATECEntity_GetStoreNumberByEntityID", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), storeNumberParameter)
        ' A Nothing or DBNull output leaves storeNumber as the caller set it, so the caller's
        ' starting value works as a default.
        DataUtility.ReadOutput(storeNumberParameter, storeNumber)
        Return executed
    End Function

    Public Function qryRENVATECEntity_GetStoresByUserID_Ungrouped(ByVal userID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_GetStoresByUserID_Ungrouped", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@UserID", userID))
    End Function

    ''' <summary>
    ''' Takes the same user argument as the ungrouped store list above, but runs a different
    ''' procedure.
    ''' </summary>
    Public Function qryRENVATECEntity_GetStoresByUserID_Ungrouped_OpenOnly(ByVal userID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_GetStoresByUserID_Ungrouped_OpenOnly", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@UserID", userID))
    End Function

    Public Function qryRENVATECEntity_GetTradingTimeByDay(ByVal entityID As Object, ByVal day As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_GetTradingTimeByDay", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@Day", day))
    End Function

    ''' <summary>
    ''' The limit and its measure are sent as separate values. An enum measure goes as its number,
    ''' and a Double limit goes through ParameterDbValue(CDbl).
    ''' </summary>
    Public Function qryRENVATECEntity_GetValidStoresForStockTransfer(ByVal entityID As Object, ByVal proximityLimit As Object, ByVal proximityLimitMeasure As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_GetValidStoresForStockTransfer", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@ProximityLimit", proximityLimit), DataUtility.Parameter("@ProximityLimitMeasure", proximityLimitMeasure))
    End Function

    ''' <summary>
    ''' No filter parameters. Rows edited in this DataSet can be written back through
    ''' DataUtility.UpdateDataSet, which updates each modified row's changed columns by a key column
    ''' and then accepts the changes.
    ''' </summary>
    Public Function qryRENVATECEntity_ListAll(Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_ListAll", tableName, dataSet, transaction, timeout, fillPrimaryKey)
    End Function

    ''' <summary>
    ''' Streaming form of the full list, which avoids holding every row in a DataSet.
    ''' </summary>
    Public Function qryRENVATECEntity_ListAll_Reader(Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntity_ListAll", transaction)
    End Function

    Public Function qryRENVATECEntity_ListByCountry(ByVal country As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_ListByCountry", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@Country", country))
    End Function

    ''' <summary>
    ''' Fills entity rows matching one entity id into tableName.
    ''' </summary>
    Public Function qryRENVATECEntity_ListByEntityID(ByVal entityID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_ListByEntityID", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityID", entityID))
    End Function

    ''' <summary>
    ''' An enum entityTypeID goes as its underlying number, so callers may pass the enum directly.
    ''' </summary>
    Public Function qryRENVATECEntity_ListByEntityTypeID(ByVal entityTypeID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_ListByEntityTypeID", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityTypeID", entityTypeID))
    End Function

    ''' <summary>
    ''' The report type is sent alongside the entity id. An enum report type goes as its number.
    ''' </summary>
    Public Function qryRENVATECEntity_ListByEntityTypeIDReportType(ByVal entityId As Object, ByVal reportType As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_ListByEntityTypeIDReportType", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@ReportType", reportType))
    End Function

    Public Function qryRENVATECEntity_ListByEntityTypeID_Reader(ByVal entityTypeID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntity_ListByEntityTypeID", transaction, DataUtility.Parameter("@EntityTypeID", entityTypeID))
    End Function

    ''' <summary>
    ''' The id list is sent as one value, as given, and is not split on this side.
    ''' </summary>
    Public Function qryRENVATECEntity_ListByMultipleEntityIDs_Reader(ByVal multipleEntityIDs As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntity_ListByMultipleEntityIDs", transaction, DataUtility.Parameter("@MultipleEntityIDs", multipleEntityIDs))
    End Function

    Public Function qryRENVATECEntity_ListByOnLineOwnerEntityID_Reader(ByVal ownerEntityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntity_ListByOnLineOwnerEntityID", transaction, DataUtility.Parameter("@OwnerEntityID", ownerEntityID))
    End Function

    ''' <summary>
    ''' Reader filtered by entity type. An enum type goes as its number.
    ''' </summary>
    Public Function qryRENVATECEntity_ListByOnlineEntityTypeID_Reader(ByVal entityTypeID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntity_ListByOnlineEntityTypeID", transaction, DataUtility.Parameter("@EntityTypeID", entityTypeID))
    End Function

    Public Function qryRENVATECEntity_ListByOwnerEntityID(ByVal entityID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_ListByOwnerEntityID", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityID", entityID))
    End Function

    ''' <summary>
    ''' Takes the owner id and a report type, in the same pattern as the EntityTypeID report query.
    ''' </summary>
    Public Function qryRENVATECEntity_ListByOwnerEntityIDReportType(ByVal entityId As Object, ByVal reportType As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_ListByOwnerEntityIDReportType", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@ReportType", reportType))
    End Function

    Public Function qryRENVATECEntity_ListByOwnerEntityID_Reader(ByVal ownerEntityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntity_ListByOwnerEntityID", transaction, DataUtility.Parameter("@OwnerEntityID", ownerEntityID))
    End Function

    Public Function qryRENVATECEntity_ListByRoutingCode(ByVal routingCode As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_ListByRoutingCode", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@RoutingCode", routingCode))
    End Function

    ''' <summary>
    ''' Four values are sent in order. A Boolean listAllStores goes unchanged, and textToMatch goes
    ''' as given.
    ''' </summary>
    Public Function qryRENVATECEntity_ListByUserAndEntityTypeID_MatchText(ByVal userID As Object, ByVal entityTypeID As Object, ByVal textToMatch As Object, ByVal listAllStores As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_ListByUserAndEntityTypeID_MatchText", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@UserID", userID), DataUtility.Parameter("@EntityTypeID", entityTypeID), DataUtility.Parameter("@TextToMatch", textToMatch), DataUtility.Parameter("@ListAllStores", listAllStores))
    End Function

    ''' <summary>
    ''' Fills the entity types available to one user into tableName.
    ''' </summary>
    Public Function qryRENVATECEntity_ListEntityTypeForUser(ByVal userID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_ListEntityTypeForUser", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@UserID", userID))
    End Function

    Public Function qryRENVATECEntity_ListOnlineStoresByPrincipal_Reader(ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntity_ListOnlineStoresByPrincipal", transaction, DataUtility.Parameter("@EntityID", entityID))
    End Function

    ''' <summary>
    ''' Reader over open stores with the given store number. A Nothing store number goes as SQL
    ''' NULL.
    ''' </summary>
    Public Function qryRENVATECEntity_ListOpenByStoreNumber_Reader(ByVal storeNumber As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntity_ListOpenByStoreNumber", transaction, DataUtility.Parameter("@StoreNumber", storeNumber))
    End Function

    ''' <summary>
    ''' The id list is sent as a single value, exactly as given.
    ''' </summary>
    Public Function qryRENVATECEntity_ListSimpleByIDs_Reader(ByVal entityIDList As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECEntity_ListSimpleByIDs", transaction, DataUtility.Parameter("@EntityIDList", entityIDList))
    End Function

    ''' <summary>
    ''' DataSet form of the store listing for a principal entity.
    ''' </summary>
    Public Function qryRENVATECEntity_ListStoresByPrincipal(ByVal entityID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_ListStoresByPrincipal", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityID", entityID))
    End Function

    ''' <summary>
    ''' Takes the principal and a report type. An enum report type goes as its number.
    ''' </summary>
    Public Function qryRENVATECEntity_ListStoresByPrincipalReportType(ByVal entityId As Object, ByVal reportType As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_ListStoresByPrincipalReportType", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@ReportType", reportType))
    End Function

    ''' <summary>
    ''' The three values are sent as given. The returned rows are what the caller checks before a
    ''' store number change.
    ''' </summary>
    Public Function qryRENVATECEntity_StoreNumberUpdate_Check(ByVal storeNumber As Object, ByVal storeName As Object, ByVal entityID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECEntity_StoreNumberUpdate_Check", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@StoreNumber", storeNumber), DataUtility.Parameter("@StoreName", storeName), DataUtility.Parameter("@EntityID", entityID))
    End Function

    Public Function qryRENVATECEntity_UpdateDefaultStoreFloat(ByVal entityID As Object, ByVal changeValue As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECEntity_UpdateDefaultStoreFloat", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@Change", changeValue))
    End Function

    ''' <summary>
    ''' Sets the website id for one entity. The result is the affected-row count, or -1 when the
    ''' procedure turns row counts off.
    ''' </summary>
    Public Function qryRENVATECEntity_UpdateWebsiteID(ByVal entityID As Object, ByVal websiteID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECEntity_UpdateWebsiteID", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@WebsiteID", websiteID))
    End Function

    Public Function qryRENVATECEntity_updateActive(ByVal entityID As Object, ByVal isactive As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECEntity_updateActive", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@Isactive", isactive))
    End Function

    Public Function qryRENVATECEntity_updateBalance(ByVal entityID As Object, ByVal currentbalance As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECEntity_updateBalance", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@Currentbalance", currentbalance))
    End Function

    ''' <summary>
    ''' Reader over one entity's order channel type ids. Without a transaction, the caller must
    ''' close the reader.
    ''' </summary>
    Public Function qryRENVATECOrderChannel_GetAllOrderChannelTypeIDsByEntityID_Reader(ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECOrderChannel_GetAllOrderChannelTypeIDsByEntityID", transaction, DataUtility.Parameter("@EntityID", entityID))
    End Function

End Module

End Namespace
