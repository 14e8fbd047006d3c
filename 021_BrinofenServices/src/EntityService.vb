' Wraps the EntityData queries for stores and their owning entities in shared methods that add
' error routing, result checks and caching. Nearly every method runs one query inside Try and
' passes failures to the Enterprise Library "Service Policy". When HandleException returns True
' the exception is rethrown; otherwise the method returns its default value (Nothing, -1, 0 or a
' partial result). Reads come back either as DataSets, which are often replaced by Nothing when
' ServicesUtility.DataSetValid rejects them, or as entity lists built from an open data reader.
' ServiceCache holds the shared state: single Entity objects keyed by GetCacheKey for 15 minutes,
' plus whole dictionaries of entity-and-status, currencies and cultures. Each update method here
' evicts the entity after writing, and the time conversions use hour offsets from
' TimeZoneOffsetService, falling back to the row keyed 0 and then to the server clock.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Web
Imports System.Web.Caching
Imports RENVATEC.Utilities
Imports Brinofen.BusinessObjects
Imports Brinofen.Data

Public Class EntityService
  Const EmptyIPAddress As String = "000.000.000.000"

  ''' <summary>
  ''' This function will retrieve all entities with date within a specific
  ''' start date and end date range.
  ''' </summary>
  ''' <param name="startDate">Start date.</param>
  ''' <param name="endDate">End date.</param>
  Public Shared Function GetStoresWithLabourChurn(ByVal startDate As Date, ByVal endDate As Date) As List(Of Long)
    ' Each row adds its first column, read as a 64-bit integer, so no matching entities gives an
    ' empty list rather than Nothing.
    Dim retval As New List(Of Long)

    Try
      Using reader As IDataReader = EntityData.qryRENVATECEntity_GetEntitiesWithLabourChurn_Reader(startDate, endDate)
        Do While reader.Read()
          retval.Add(reader.GetInt64(0))
        Loop
      End Using
    Catch ex As Exception
      ' HandleException returns True when the policy asks for a rethrow; when it returns False the
      ' exception is dropped and the ids read before the failure are returned.
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try

    Return retval
  End Function

  ''' <summary>
  ''' Updates RENVATECEntity active field in RENVATECEntity table based on provided EntityID
  ''' </summary>
  ''' <returns>RowsAffected</returns>
  Public Shared Function UpdateActive(ByVal entityID As Long, ByVal isactive As Boolean) As Integer
    ' The -1 survives only when the update throws and the policy swallows the exception, which
    ' keeps a failed call distinguishable from an update that matched no rows.
    Dim rowsAffected As Integer = -1

    Try
      rowsAffected = EntityData.qryRENVATECEntity_updateActive(entityID, isactive)
      ' Eviction comes after the write so the next GetEntityByEntityID reloads the changed row
      ' instead of serving a cached copy for up to 15 minutes; if the update throws, this line is
      ' skipped and the cache is untouched.
      RemoveEntityFromCache(entityID)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try

    Return rowsAffected
  End Function

  ''' <summary>
  ''' Updates CurrentBalance on RENVATECEntity.
  ''' </summary>
  ''' <returns>RowsAffected</returns>
  Public Shared Function UpdateBalance(ByVal entityID As Long, ByVal currentbalance As Double) As Integer
    Dim rowsAffected As Integer = -1

    Try
      ' Same write-then-evict order as UpdateActive, so cached readers see the new balance on
      ' their next lookup.
      rowsAffected = EntityData.qryRENVATECEntity_updateBalance(entityID, currentbalance)
      RemoveEntityFromCache(entityID)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try

    Return rowsAffected
  End Function

  ''' <summary>
  ''' Deletes entity data records by entityId and vendorID.
  ''' </summary>
  Public Shared Function ClearDataForInventoryInitialisation_LJS(ByVal entityID As Long, ByVal vendorID As Long, Optional ByVal transaction As SqlClient.SqlTransaction = Nothing) As Integer
    Dim rowsAffected As Integer = -1

    Try
      ' The optional transaction lets this delete run inside a caller's unit of work; Nothing runs
      ' it on its own.
      rowsAffected = EntityData.qryRENVATECEntityData_ClearEntityDataForItemInitialisation_LJS(entityID, vendorID, transaction)
      ' The cached entity is dropped as soon as the delete returns, whether or not the caller's
      ' transaction later commits, so the next read goes back to the database.
      RemoveEntityFromCache(entityID)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try

    Return rowsAffected
  End Function

  Public Shared Function ListByEntityTypeID(ByVal entityTypeID As Long) As DataSet
    Dim returnValue As DataSet = Nothing
    Dim result As DataSet = Nothing
    Try
      result = EntityData.qryRENVATECEntity_ListByEntityTypeID(entityTypeID)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try
    ' A failed query under a swallowing policy leaves result as Nothing, and a DataSet rejected by
    ' ServicesUtility.DataSetValid is also turned into Nothing, so callers only have to test one
    ' null case.
    If ServicesUtility.DataSetValid(result) Then
      returnValue = result
    Else
      returnValue = Nothing
    End If
    Return returnValue
  End Function

  Public Shared Function GetByEntityID_Row(ByVal entityID As Long) As DataRow
    ' Chains GetByEntityID into ServicesUtility.GetFirstRow, so only the first row of the entity
    ' DataSet reaches the caller.
    Return ServicesUtility.GetFirstRow(GetByEntityID(entityID))
  End Function

  Public Shared Function GetByEntityID(ByVal entityId As Long, Optional ByVal transaction As SqlClient.SqlTransaction = Nothing) As DataSet
    Dim Result As DataSet = Nothing
    Try
      ' The two skipped arguments keep the data layer's defaults and only the transaction is
      ' supplied, so the read can run inside that transaction; unlike ListByEntityTypeID, the
      ' DataSet is returned without a DataSetValid check.
      Result = EntityData.qryRENVATECEntity_GetByEntityID(entityId, , , transaction)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try
    Return Result
  End Function

  Public Shared Function ListByEntityTypeIDReportType(ByVal entityId As Long, ByVal reportType As String) As DataSet
    Dim Result As DataSet = Nothing
    Try
      ' Both arguments are forwarded unchanged, and the raw DataSet is returned without the
      ' DataSetValid gate used by the list methods.
      Result = EntityData.qryRENVATECEntity_ListByEntityTypeIDReportType(entityId, reportType)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try
    Return Result
  End Function

  Public Shared Function ListStoresByPrincipalReportType(ByVal entityId As Long, ByVal reportType As String) As DataSet
    Dim result As DataSet = Nothing
    Try
      ' Same pass-through shape as ListByEntityTypeIDReportType: Nothing only after a swallowed
      ' error, otherwise the DataSet as the query produced it.
      result = EntityData.qryRENVATECEntity_ListStoresByPrincipalReportType(entityId, reportType)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try
    Return result
  End Function

  Public Shared Function ListByOwnerEntityIDReportType(ByVal entityId As Long, ByVal reportType As String) As DataSet
    Dim Result As DataSet = Nothing
    Try
      ' Also returned unchecked, so an empty DataSet and Nothing are separate outcomes for callers
      ' here.
      Result = EntityData.qryRENVATECEntity_ListByOwnerEntityIDReportType(entityId, reportType)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try
    Return Result
  End Function

  Public Shared Function GetEntityInformation(ByVal entityId As Long) As DataSet
    Dim Result As DataSet = Nothing
    Try
      ' The entity query runs first and its DataSet is handed to the status query, whose return
      ' value becomes the result; if the first call fails under a swallowing policy Nothing comes
      ' back, and if only the second fails the entity DataSet alone is returned.
      Result = EntityData.qryRENVATECEntity_GetByEntityID(entityId)
      Result = EntityData.qryRENVATECEntityStatus_GetByEntityID(entityId, , Result)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try
    Return Result
  End Function

  Public Shared Function GetEntityIDByStoreNumber(ByVal storeNumber As String) As Long
    Dim result As DataSet = Nothing
    Try
      result = EntityData.qryRENVATECEntity_GetEntityIDByStoreNumber(storeNumber)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try
    ' Only the first row is read. An empty result, a DBNull EntityID or text that Long.TryParse
    ' rejects all give 0, so 0 doubles as not found; a value such as 1234 parses straight to 1234.
    If ServicesUtility.DataSetHasRows(result) Then
      Dim entityID As Long
      If result.Tables(0).Rows(0)("EntityID") IsNot DBNull.Value AndAlso Long.TryParse(result.Tables(0).Rows(0)("EntityID").ToString, entityID) Then
        Return entityID
      Else
        Return 0
      End If
    Else
      Return 0
    End If
  End Function

  Public Shared Function GetStoreNumberByEntityID(ByVal entityID As Long) As String
    Dim storeNumber As String = Nothing
    Try
      ' The query's return value is ignored; storeNumber is handed in as an argument and is the
      ' only way a value reaches the caller, so it stays Nothing if the call fails under a
      ' swallowing policy.
      EntityData.qryRENVATECEntity_GetStoreNumberByEntityID(entityID, storeNumber)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try
    Return storeNumber
  End Function

  Public Shared Function GetAllOrderChannelTypeIDsByEntityID(ByVal entityID As Long) As Short()
    Dim returnValue As Short() = Nothing

    Try

      ' Each row contributes its first column as a 16-bit integer. No rows gives an empty array,
      ' while an error swallowed by the policy returns Nothing, because the array is only assigned
      ' after the reader has been read to the end.
      Dim typeIDs As New List(Of Short)
      Using reader As IDataReader = EntityData.qryRENVATECOrderChannel_GetAllOrderChannelTypeIDsByEntityID_Reader(entityID)
        Do While reader.Read()
          typeIDs.Add(reader.GetInt16(0))
        Loop
      End Using
      returnValue = typeIDs.ToArray

    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try

    Return returnValue
  End Function

  Public Shared Function GetAllDeliveryChannelTypeIDsByEntityID(ByVal entityID As Long) As Short()
    Dim returnValue As Short() = Nothing

    Try

      Dim typeIDs As New List(Of Short)
      ' Same reader pattern as GetAllOrderChannelTypeIDsByEntityID: an empty array for no rows,
      ' Nothing after a swallowed error.
      Using reader As IDataReader = EntityData.qryRENVATECDeliveryChannel_GetAllDeliveryChannelTypeIDsByEntityID_Reader(entityID)
        Do While reader.Read()
          typeIDs.Add(reader.GetInt16(0))
        Loop
      End Using
      returnValue = typeIDs.ToArray

    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try

    Return returnValue
  End Function

  Public Shared Function ListEntitiesByOrderRoutingCode(ByVal routingCode As String) As DataSet
    Dim returnValue As DataSet = Nothing
    Dim result As DataSet = Nothing
    Try
      result = EntityData.qryRENVATECEntity_ListByRoutingCode(routingCode)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try
    ' Gated by DataSetValid like ListByEntityTypeID, so an unusable result and a failed query both
    ' give Nothing.
    If ServicesUtility.DataSetValid(result) Then
      returnValue = result
    Else
      returnValue = Nothing
    End If
    Return returnValue
  End Function

  Public Shared Function ListAll() As DataSet
    Dim ReturnValue As DataSet = Nothing
    Dim Result As DataSet = Nothing

    Try
      ' The DataSet form of the full listing; GetAllStores and GetAllStoresDetail read
      ' qryRENVATECEntity_ListAll_Reader instead and build typed lists.
      Result = EntityData.qryRENVATECEntity_ListAll()
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try

    If ServicesUtility.DataSetValid(Result) Then
      ReturnValue = Result
    Else
      ReturnValue = Nothing
    End If

    Return ReturnValue
  End Function

  Public Shared Function GetAllStores() As SimpleEntityList
    Dim returnValue As SimpleEntityList = Nothing

    Try
      ' The list is built while the reader is open, and the Using block disposes the reader once
      ' the constructor has returned; a swallowed error leaves returnValue as Nothing rather than
      ' an empty list.
      Using iDataReader As IDataReader = EntityData.qryRENVATECEntity_ListAll_Reader()
        returnValue = New SimpleEntityList(iDataReader, True)

      End Using
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try

    Return returnValue
  End Function

  Public Shared Function GetAllStoresDetail() As EntityList
    Dim returnValue As EntityList = Nothing

    Try
      ' Reads the same reader as GetAllStores but builds an EntityList instead of a
      ' SimpleEntityList.
      Using iDataReader As IDataReader = EntityData.qryRENVATECEntity_ListAll_Reader()
        returnValue = New EntityList(iDataReader)
      End Using

    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try

    Return returnValue
  End Function

  Public Shared Function GetAllStoresDetailByType() As EntityList
    Dim returnValue As EntityList = Nothing

    Try
      ' Restricts the listing to the store entity type and builds the list from the first table;
      ' the DataSet is disposed when the Using block ends, after the list has been created from
      ' it.
      Using ds As DataSet = EntityData.qryRENVATECEntity_ListByEntityTypeID(EntityType.Store)
        returnValue = New EntityList(ds.Tables(0))
      End Using

    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try

    Return returnValue
  End Function
  Public Shared Function GetByTerritoryAndReportInclusion(ByVal territoryList As String, ByVal includeInStoreSales As Boolean, ByVal includeInPurchaseReports As Boolean, ByVal includeInBudgetReports As Boolean, ByVal includeInManageReports As Boolean) As DataSet
    Dim Result As DataSet = Nothing

    Try
      ' The territory list string and the four report-inclusion flags are forwarded unchanged, and
      ' the DataSet is returned without a validity check.
      Result = EntityData.qryRENVATECEntity_GetByTerritoryAndReportInclusion(territoryList, includeInStoreSales, includeInPurchaseReports, includeInBudgetReports, includeInManageReports)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try

    Return Result
  End Function

  Public Shared Function GetByTerritoryForPrincipal(ByVal entityId As Long, ByVal territoryList As String, ByVal includeInStoreSales As Boolean, ByVal includeInPurchaseReports As Boolean, ByVal includeInBudgetReports As Boolean, ByVal includeInManageReports As Boolean) As DataSet
    Dim Result As DataSet = Nothing

    Try
      ' Same filter set as GetByTerritoryAndReportInclusion, with entityId passed first to the
      ' principal query.
      Result = EntityData.qryRENVATECEntity_GetByTerritoryForPrincipal(entityId, territoryList, includeInStoreSales, includeInPurchaseReports, includeInBudgetReports, includeInManageReports)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try

    Return Result
  End Function

  Public Shared Function GetByMaster(ByVal entityId As Long, ByVal territoryList As String, ByVal includeInStoreSales As Boolean, ByVal includeInPurchaseReports As Boolean, ByVal includeInBudgetReports As Boolean, ByVal includeInManageReports As Boolean) As DataSet
    Dim Result As DataSet = Nothing

    Try
      ' Same argument list as GetByTerritoryForPrincipal, sent to the master query instead.
      Result = EntityData.qryRENVATECEntity_GetByMaster(entityId, territoryList, includeInStoreSales, includeInPurchaseReports, includeInBudgetReports, includeInManageReports)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try

    Return Result
  End Function

  Public Shared Function ListByCountry(ByVal country As String) As DataSet
    Dim returnValue As DataSet = Nothing
    Dim result As DataSet = Nothing
    Try
      result = EntityData.qryRENVATECEntity_ListByCountry(country)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try
    If ServicesUtility.DataSetValid(result) Then
      returnValue = result
    Else
      returnValue = Nothing
    End If
    Return returnValue
  End Function

  Public Shared Function ListStoresAvailableToUser(ByVal userId As Long, Optional ByVal currentEntityID As Long = 0) As SimpleEntityList
    ' Loads the user first and delegates to the BusinessUser overload, where currentEntityID has
    ' the same meaning.
    Dim user As BusinessUser = UserService.GetByUserID_Reader(userId)
    Return ListStoresAvailableToUser(user, currentEntityID)
  End Function

  Public Shared Function ListStoresAvailableToUser(ByVal user As BusinessUser, Optional ByVal currentEntityID As Long = 0) As SimpleEntityList
    Dim result As DataSet = LoadStoresByEntityType(user, currentEntityID)

    ' LoadStoresByEntityType gives no DataSet for unmatched entity types or swallowed errors:
    ' no stores are then available.
    If Not ServicesUtility.DataSetValid(result) Then Return New SimpleEntityList()
    ' Callers therefore always get a list they can iterate, either empty or built from the first
    ' table.
    Return New SimpleEntityList(result.Tables(0))
  End Function

  ' Dataset holding entities returned in table0 event though 'tbEntity' is specified in the TableName property

  Public Shared Function LoadStoresByEntityType(ByVal user As BusinessUser, Optional ByVal currentEntityID As Long = 0) As DataSet

    ' The permission is read before branching because it decides which branch wins: a store user
    ' who holds it skips the single-store case and gets every store.
    Dim canAccessAllStores As Boolean = user.HasPermission(Permission.Task.CanAccessAllStores)
    Dim result As DataSet = Nothing
    Dim talbeName As String = "tbEntity"

    Try
      ' A store user without the permission sees one entity only: currentEntityID when it is
      ' positive, otherwise the user's own EntityID; for example currentEntityID 0 with
      ' user.EntityID 57 loads entity 57.
      If user.EntityTypeID = EntityType.Store AndAlso Not canAccessAllStores Then
        If currentEntityID > 0 Then
          result = EntityData.qryRENVATECEntity_GetByEntityID(currentEntityID, tableName:=talbeName)
        Else
          result = EntityData.qryRENVATECEntity_GetByEntityID(user.EntityID, tableName:=talbeName)
        End If
        ' Corporate
      ElseIf canAccessAllStores OrElse user.EntityTypeID = EntityType.Corporate Then
        ' Reached by any user with the all-stores permission and by corporate users, and lists
        ' every entity of the store type.
        result = EntityData.qryRENVATECEntity_ListByEntityTypeID(EntityType.Store, tableName:=talbeName)
      ElseIf user.EntityTypeID = EntityType.Principal Then
        ' Principal and master users get the stores tied to their own EntityID through different
        ' queries; any other entity type matches no branch and leaves result as Nothing.
        result = EntityData.qryRENVATECEntity_ListStoresByPrincipal(user.EntityID, tableName:=talbeName)
      ElseIf user.EntityTypeID = EntityType.Master Then
        result = EntityData.qryRENVATECEntity_ListByOwnerEntityID(user.EntityID, tableName:=talbeName)
      End If

    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try

    Return result
  End Function

  Public Shared Function ListByOwnerEntityID(ByVal ownerEntityID As Long) As DataSet
    Dim returnValue As DataSet = Nothing
    Dim result As DataSet = Nothing
    Try
      result = EntityData.qryRENVATECEntity_ListByOwnerEntityID(ownerEntityID)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try
    If ServicesUtility.DataSetValid(result) Then
      returnValue = result
    Else
      returnValue = Nothing
    End If
    Return returnValue
  End Function

  Public Shared Function ListEntitiesByOwnerEntityID(ByVal ownerEntityID As Long) As EntityList
    Dim returnValue As EntityList = Nothing

    Try
      ' Builds an EntityList from the reader form of the owner query, whereas ListByOwnerEntityID
      ' returns the DataSet form.
      Using iDataReader As IDataReader = EntityData.qryRENVATECEntity_ListByOwnerEntityID_Reader(ownerEntityID)
        returnValue = New EntityList(iDataReader)
      End Using
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try

    Return returnValue
  End Function


  Public Shared Function ListByEntityId(ByVal entityID As Long) As DataSet
    Dim returnValue As DataSet = Nothing
    Dim result As DataSet = Nothing
    Try
      result = EntityData.qryRENVATECEntity_ListByEntityID(entityID)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try
    If ServicesUtility.DataSetValid(result) Then
      returnValue = result
    Else
      returnValue = Nothing
    End If
    Return returnValue
  End Function

  Public Shared Function ListByMultipleEntityIDs(ByVal multipleEntityIDs As String) As EntityList
    Dim returnValue As EntityList = Nothing

    Try
      ' multipleEntityIDs is passed to the query unchanged as one string.
      Using iDataReader As IDataReader = EntityData.qryRENVATECEntity_ListByMultipleEntityIDs_Reader(multipleEntityIDs)
        returnValue = New EntityList(iDataReader)
      End Using
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try

    Return returnValue
  End Function

  Public Shared Function UpdateWebsiteID(ByVal entityID As Long, ByVal websiteID As Integer) As Integer
    Dim rowsAffected As Integer = -1

    Try
      rowsAffected = EntityData.qryRENVATECEntity_UpdateWebsiteID(entityID, websiteID)
      RemoveEntityFromCache(entityID)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try

    Return rowsAffected
  End Function

  Public Shared Function ListByOnlineEntityTypeID(ByVal entityTypeID As Long) As SimpleEntityList
    Dim returnValue As SimpleEntityList = Nothing

    Try
      ' Returns Nothing rather than an empty list when the policy swallows an error, as do the
      ' other reader-based list methods below.
      Using iDataReader As IDataReader = EntityData.qryRENVATECEntity_ListByOnlineEntityTypeID_Reader(entityTypeID)
        returnValue = New SimpleEntityList(iDataReader, True)

      End Using
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try

    Return returnValue
  End Function

  Public Shared Function ListOnlineStoresByPrincipal(ByVal entityID As Long) As SimpleEntityList
    Dim returnValue As SimpleEntityList = Nothing

    Try
      Using iDataReader As IDataReader = EntityData.qryRENVATECEntity_ListOnlineStoresByPrincipal_Reader(entityID)
        returnValue = New SimpleEntityList(iDataReader, True)

      End Using
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try

    Return returnValue
  End Function

  Public Shared Function ListByOnLineOwnerEntityID(ByVal ownerEntityID As Long) As SimpleEntityList
    Dim returnValue As SimpleEntityList = Nothing

    Try
      Using iDataReader As IDataReader = EntityData.qryRENVATECEntity_ListByOnLineOwnerEntityID_Reader(ownerEntityID)
        returnValue = New SimpleEntityList(iDataReader, True)

      End Using
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try

    Return returnValue
  End Function

  Public Shared Function GetListByEntityId(ByVal entityID As Long) As SimpleEntityList
    Dim returnValue As SimpleEntityList = Nothing

    Try
      ' Uses the same single-entity reader as GetEntityByEntityID but builds a SimpleEntityList
      ' and bypasses the per-entity cache.
      Using iDataReader As IDataReader = EntityData.qryRENVATECEntity_GetByEntityID_Reader(entityID)
        returnValue = New SimpleEntityList(iDataReader, True)

      End Using
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try

    Return returnValue
  End Function

  ''' <summary>
  ''' A light weight version returning only EntityID, StoreNumber, and Store Name
  ''' </summary>
  ''' <param name="entityIDList">A list of multiple EntityID delimited with a comma</param> 
  Public Shared Function ListSimpleByIDs(ByVal entityIDList As String) As SimpleEntityList
    Dim returnValue As SimpleEntityList = Nothing

    Try
      Using iDataReader As IDataReader = EntityData.qryRENVATECEntity_ListSimpleByIDs_Reader(entityIDList)
        returnValue = New SimpleEntityList(iDataReader, True)

      End Using
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try

    Return returnValue
  End Function

  Public Shared Function GetEntityAndStatus(ByVal entityID As Long) As EntityAndStatus
    Dim returnValue As EntityAndStatus = Nothing

    Try
      ' The whole dictionary is cached with a one-day absolute expiry measured from UTC now and no
      ' sliding window, so entries are not refreshed before it expires, and the update methods in
      ' this class do not remove it.
      Dim dict As IDictionary(Of Long, EntityAndStatus) = ServiceCache.GetEntityAndStatus("")
      If dict Is Nothing Then
        ' On a miss an empty dictionary is cached at once and filled lazily, one entity per
        ' lookup.
        dict = New Dictionary(Of Long, EntityAndStatus)
        ServiceCache.InsertEntityAndStatus(dict, Nothing, DateTime.UtcNow.AddDays(1), Caching.Cache.NoSlidingExpiration, "")
      End If

      ' Ids with no row are never added, so each lookup for them queries the database again. New
      ' entries are written into the dictionary already handed to the cache, with no second
      ' insert, so it is read and written only under its lock.
      SyncLock dict
        dict.TryGetValue(entityID, returnValue)
      End SyncLock
      If returnValue Is Nothing Then
        ' The database read happens outside the lock, so two callers missing the same id may both
        ' query; the later write then replaces the earlier one.
        Using iDataReader As IDataReader = EntityData.qryRENVATECEntity_GetEntityAndStatus_Reader(entityID)
          If iDataReader.Read Then
            returnValue = New EntityAndStatus(iDataReader, True)
            SyncLock dict
              dict(entityID) = returnValue
            End SyncLock
          End If
        End Using
      End If
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try

    Return returnValue
  End Function

  Public Shared Function GetByUserID(ByVal userID As Long) As SimpleEntityList
    Dim returnValue As SimpleEntityList = Nothing

    Try

      Using iDataReader As IDataReader = EntityData.qryRENVATECEntity_GetByUserID_Reader(userID)
        returnValue = New SimpleEntityList(iDataReader, True)

      End Using
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try

    Return returnValue
  End Function

  Public Shared Function GetOpenStores() As SimpleEntityList
    Dim returnValue As SimpleEntityList = Nothing

    Try

      Using iDataReader As IDataReader = EntityData.qryRENVATECEntity_GetOpenStores_Reader()
        returnValue = New SimpleEntityList(iDataReader, True)

      End Using
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try

    Return returnValue
  End Function

  Public Shared Function GetByUserIDIncludingOwnerEntities(ByVal userID As Long) As DataSet
    Dim returnValue As DataSet = Nothing
    Dim result As DataSet = Nothing
    Try
      result = EntityData.qryRENVATECEntity_GetByUserID_InclMasterPrincipalCorporate(userID)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try
    If ServicesUtility.DataSetValid(result) Then
      returnValue = result
    Else
      returnValue = Nothing
    End If
    Return returnValue
  End Function

  Public Shared Function GetValidStoresForStockTransfer(ByVal entityID As Long, ByVal proximityLimit As Integer, ByVal proximityLimitMeasure As String) As DataSet
    Dim returnValue As DataSet = Nothing
    Dim result As DataSet = Nothing
    Try
      result = EntityData.qryRENVATECEntity_GetValidStoresForStockTransfer(entityID, proximityLimit, proximityLimitMeasure)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try
    If ServicesUtility.DataSetValid(result) Then
      returnValue = result
    Else
      returnValue = Nothing
    End If
    Return returnValue
  End Function

  Public Shared Function GetByUserIDGroupByZones(ByVal userID As Long) As DataSet
    Dim returnValue As DataSet = Nothing
    Dim result As DataSet = Nothing
    Try
      result = EntityData.qryRENVATECEntity_GetByUserID_GroupByZones(userID)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try
    If ServicesUtility.DataSetValid(result) Then
      returnValue = result
    Else
      returnValue = Nothing
    End If
    Return returnValue
  End Function


  Public Shared Function GetByUserIDAtoZ(ByVal userID As Long) As DataSet
    Dim returnValue As DataSet = Nothing
    Dim result As DataSet = Nothing
    Try
      result = EntityData.qryRENVATECEntity_GetByUserID_AtoZ(userID)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try
    If ServicesUtility.DataSetValid(result) Then
      returnValue = result
    Else
      returnValue = Nothing
    End If
    Return returnValue
  End Function

  Public Shared Function GetLocalEntityTime(ByVal entityid As Long) As DateTime

    Return GetLocalEntityTime(entityid, Nothing)

  End Function

  Public Shared Function GetLocalEntityTime(ByVal entityid As Long, ByVal transaction As SqlClient.SqlTransaction) As DateTime
    Dim tmpLocalEntityTime As DateTime
    ' returns Timezone offset if the Entity Id is matched with entry in the Cache
    ' if no entry in the Entity Cache then we attempt to load the whole cache
    Dim tzOffset As Single = GetEntityTimeZoneOffset(entityid, transaction)

    ' Adjust the current date time by the time zone offset.
    If tzOffset = Single.MinValue Then
      ' Without any offset, the server's local clock is used unchanged.
      tmpLocalEntityTime = Now
    Else
      ' The offset is in hours and is turned into minutes before being added to UTC now; for
      ' example an offset of 9.5 becomes 570 minutes, so 01:00 UTC gives 10:30 entity time.
      tmpLocalEntityTime = DateAdd(DateInterval.Minute, (tzOffset * 60), Now.ToUniversalTime)
    End If

    Return tmpLocalEntityTime
  End Function

  Public Shared Function GetEntityTimeZoneOffset(ByVal entityid As Long, Optional ByVal transaction As SqlClient.SqlTransaction = Nothing) As Single
    Dim timeZoneOffset As Single = Single.MinValue
    ' returns Timezone offset if the Entity Id is matched with entry in the Cache
    ' if no entry in the Entity Cache then we attempt to load the whole cache
    timeZoneOffset = EntityService.TimeZoneOffset(CInt(entityid), transaction)

    ' When the entity has no row or a null offset, the row keyed 0 supplies the offset; if that is
    ' missing too, Single.MinValue reaches the caller as the no-offset marker. The CInt above
    ' throws OverflowException for ids outside the Integer range.
    If timeZoneOffset = Single.MinValue Then
      timeZoneOffset = EntityService.TimeZoneOffset(transaction:=transaction)
    End If
    Return timeZoneOffset
  End Function


  Public Shared Function GetEntityCurrentTradingDay(ByVal entityid As Long) As Date
    Try
      ' The entity's local clock, not the server's, picks the trading day, so a store several
      ' hours ahead can already be on the next calendar day.
      Dim tmpLocalEntityTime As Date = GetLocalEntityTime(entityid)
      Dim oDay As MxDay = MXDayService.RetrieveTradingDayInfoForTradingTime(entityid, tmpLocalEntityTime)
      ' A missing day and a day whose CalendarDay equals the SQL minimum date both count as not
      ' loaded, and the exception thrown here goes through the same Service Policy as any other
      ' failure.
      If oDay Is Nothing OrElse oDay.CalendarDay = MxConstants.SQL_MINDATETIME Then
        ' there are no trading days loaded
        Throw New MxMissingTradingDayException(String.Format("Could not load Trading Day for entity {0} for {1}.", entityid, tmpLocalEntityTime))
      End If
      Return oDay.CalendarDay
    Catch ex As Exception
      ' When the policy swallows the exception, the function ends without a Return and yields the
      ' default Date value.
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try
  End Function

  Private Shared Function GetEntityCurrencies() As EntityCurrencyList
    Dim returnValue As EntityCurrencyList = Nothing

    Try

      ' Loads the currency of every entity in one query; GetEntityCurrency calls it to fill its
      ' cache.
      Using iDataReader As IDataReader = EntityData.qryRENVATECEntity_GetEntityCurrencies_Reader()
        returnValue = New EntityCurrencyList(iDataReader)
      End Using

    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try

    Return returnValue
  End Function

  Public Shared Function GetEntityCurrency(ByVal EntityId As Long) As EntityCurrency

    ' On a cache miss every entity's currency is loaded and cached with a 90-minute sliding expiry
    ' and no absolute limit, so changes in the database show only once the dictionary has gone
    ' unread for 90 minutes or is otherwise removed from the cache.
    Dim dict As Dictionary(Of Long, EntityCurrency) = ServiceCache.GetCurrencies("")
    If dict Is Nothing Then
      Dim lst As EntityCurrencyList = GetEntityCurrencies()
      dict = New Dictionary(Of Long, EntityCurrency)
      For Each ec As EntityCurrency In lst
        ' Dictionary.Add throws ArgumentException on a repeated EntityID, and this code has no
        ' handler, so that exception goes straight to the caller and nothing is cached.
        dict.Add(ec.EntityID, ec)
      Next
      ServiceCache.InsertCurrencies(dict, Nothing, Caching.Cache.NoAbsoluteExpiration, TimeSpan.FromMinutes(90), "")
    End If
    ' An entity with no currency row gives Nothing rather than any default currency.
    If dict.ContainsKey(EntityId) = True Then
      Return dict(EntityId)
    Else
      Return Nothing
    End If

  End Function

  Private Shared Function TimeZoneOffset(Optional ByVal EntityId As Integer = 0, Optional ByVal transaction As SqlClient.SqlTransaction = Nothing) As Single
    Try
      ' Every failure, including a missing TimeZones table or the absence of the primary key that
      ' Rows.Find needs, is swallowed, and the method reports Single.MinValue, the marker callers
      ' test for no offset.
      Dim oTimeZone As DataSet = TimeZoneOffsetService.LoadEntityTimeZones(transaction)
      If oTimeZone IsNot Nothing Then
        Dim drTimeZone As DataRow = oTimeZone.Tables("TimeZones").Rows.Find(EntityId)
        If drTimeZone IsNot Nothing Then
          ' A row whose offset is null also reads as Single.MinValue, so GetEntityTimeZoneOffset
          ' treats it as missing and tries the row keyed 0.
          If drTimeZone("TimeZoneOffsetHours") Is DBNull.Value Then
            Return Single.MinValue
          Else
            ' The stored hour offset is converted to Single, so fractional offsets such as 5.5
            ' keep their half hour.
            Return CType(drTimeZone("TimeZoneOffsetHours"), Single)
          End If
        End If
      End If
    Catch
    End Try
    Return Single.MinValue
  End Function

  Private Shared Function TimeZoneId(Optional ByVal EntityId As Integer = 0, Optional ByVal transaction As SqlClient.SqlTransaction = Nothing) As String
    ' Follows the same lookup as TimeZoneOffset but returns the zone name column, giving an empty
    ' string for a missing row or a null value; it has no Try, so load failures reach the caller.
    Dim oTimeZone As DataSet = TimeZoneOffsetService.LoadEntityTimeZones(transaction)
    If oTimeZone IsNot Nothing Then
      Dim drTimeZone As DataRow = oTimeZone.Tables("TimeZones").Rows.Find(EntityId)
      If drTimeZone IsNot Nothing Then
        If drTimeZone("TimeZone") Is DBNull.Value Then
          Return String.Empty
        Else
          Return CType(drTimeZone("TimeZone"), String)
        End If
      End If
    End If
    Return String.Empty
  End Function

  Public Shared Function ListEntityTypeForUser(ByVal userID As Long) As DataSet
    Dim returnValue As DataSet = Nothing
    Dim result As DataSet = Nothing
    Try
      result = EntityData.qryRENVATECEntity_ListEntityTypeForUser(userID)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try
    If ServicesUtility.DataSetValid(result) Then
      returnValue = result
    Else
      returnValue = Nothing
    End If
    Return returnValue
  End Function

  Public Shared Function ListEntityByUserAndEntityTypeID_MatchText(ByVal userID As Long, ByVal entityTypeID As Long, ByVal textToMatch As String, ByVal listAllStores As Boolean) As DataSet
    Dim returnValue As DataSet = Nothing
    Dim result As DataSet = Nothing
    Try
      ' All four arguments go to the query unchanged, and the DataSetValid gate turns an unusable
      ' result into Nothing.
      result = EntityData.qryRENVATECEntity_ListByUserAndEntityTypeID_MatchText(userID, entityTypeID, textToMatch, listAllStores)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try
    If ServicesUtility.DataSetValid(result) Then
      returnValue = result
    Else
      returnValue = Nothing
    End If
    Return returnValue
  End Function

  Public Shared Function GetOwnerEntityByEntityID(ByVal entityID As Long) As DataSet
    Dim returnValue As DataSet = Nothing
    Dim result As DataSet = Nothing
    Try
      result = EntityData.qryRENVATECEntity_GetOwnerEntityIDByStoreEntityID(entityID)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try
    If ServicesUtility.DataSetValid(result) Then
      returnValue = result
    Else
      returnValue = Nothing
    End If
    Return returnValue
  End Function
  Public Shared Function GetLocalEntityTimeForUtcDate(ByVal entityid As Long, ByVal utcDate As DateTime) As DateTime

    ' The offset from GetEntityTimeZoneOffset is added as hours, so 02:00 UTC with an offset of
    ' 5.5 gives 07:30.
    Return utcDate.AddHours(GetEntityTimeZoneOffset(entityid))

  End Function

  Public Shared Function GetEntityCulture(ByVal entityID As Long) As CultureInfo

    ' Follows the same pattern as GetEntityCurrency: one query fills a dictionary of CultureInfo
    ' objects keyed by EntityID, cached with a 90-minute sliding expiry.
    Dim dict As Dictionary(Of Long, CultureInfo) = ServiceCache.GetEntityCulture("")
    If dict Is Nothing Then
      Dim lst As EntityCultureList = GetEntityCultures()
      dict = New Dictionary(Of Long, CultureInfo)
      For Each ec As EntityCulture In lst
        Dim ci As CultureInfo
        ' CreateSpecificCulture throws for a culture name it does not recognise; since the loop
        ' has no handler, one such code stops the dictionary from being cached and the exception
        ' reaches the caller.
        ci = CultureInfo.CreateSpecificCulture(ec.CultureCode)
        dict.Add(ec.EntityID, ci)
      Next
      ServiceCache.InsertEntityCulture(dict, Nothing, Caching.Cache.NoAbsoluteExpiration, TimeSpan.FromMinutes(90), "")
    End If
    If dict.ContainsKey(entityID) = True Then
      Return dict(entityID)
    Else
      ' Entities without a culture row get a newly created culture built from the system default
      ' code, and it is not added to the dictionary.
      Return CultureInfo.CreateSpecificCulture(LocalisationService.GetSystemDefaultCulture)
    End If

  End Function

  Private Shared Function GetEntityCultures() As EntityCultureList
    Dim returnValue As EntityCultureList = Nothing

    Try
      Using iDataReader As IDataReader = EntityData.qryRENVATECEntity_GetEntityCultures_Reader()
        returnValue = New EntityCultureList(iDataReader)
      End Using

    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try

    Return returnValue
  End Function

  <Obsolete("Use FloatMovementAdd")>
  Public Shared Function UpdateDefaultStoreFloat(ByVal entityID As Long, ByVal changeValue As Decimal) As Integer
    Dim rowsAffected As Integer = -1

    Try
      ' Follows the same write-then-evict order as the other updates, returning the row count or
      ' -1 after a swallowed error.
      rowsAffected = EntityData.qryRENVATECEntity_UpdateDefaultStoreFloat(entityID, changeValue)
      RemoveEntityFromCache(entityID)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try

    Return rowsAffected
  End Function

  Public Shared Function GetEntityListByEntityID(ByVal entityID As Long) As EntityList
    Dim returnValue As EntityList = Nothing

    ' Non-positive ids never reach the database: the caller gets a one-element list holding
    ' Entity.Empty, so code that reads item 0 still works.
    If entityID <= 0 Then
      ' create new empty list and add Entity.Empty object to it
      returnValue = New EntityList()
      returnValue.Add(Entity.Empty)

      Return returnValue
    Else
      Try
        Using iDataReader As IDataReader = EntityData.qryRENVATECEntity_GetByEntityID_Reader(entityID)
          returnValue = New EntityList(iDataReader)
        End Using

        ' The labour zone comes from a second query; if the entity query returned no rows,
        ' indexing item 0 throws and the exception goes to the Service Policy.
        returnValue(0).LabourZoneTypeID = GetLabourZoneTypeIDForEntity(entityID)

      Catch ex As Exception
        If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
      End Try

      Return returnValue
    End If
  End Function
  Private Shared Function GetLabourZoneTypeIDForEntity(ByVal entityID As Long, Optional ByVal transaction As SqlClient.SqlTransaction = Nothing) As Integer

    Try
      ' Only the first Labour zone row is used, and no row gives Integer.MinValue as the no-zone
      ' marker.
      Using reader As IDataReader = ZoneData.qryRENVATECEntityZone_GetByEntityIDZoneType_Reader(entityID, "Labour", transaction)
        If reader IsNot Nothing And reader.Read = True Then
          Return Convert.ToInt32(reader("ZoneID"))
        Else
          Return Integer.MinValue
        End If
      End Using
    Catch ex As Exception
      ' When the policy swallows an exception, the function falls off its end and returns 0, the
      ' Integer default, not Integer.MinValue.
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try

  End Function

  Public Shared Function GetEntityByEntityID(ByVal entityID As Long) As Entity
    Return GetEntityByEntityID(entityID, Nothing)
  End Function

  Public Shared Function GetEntityByEntityID(ByVal entityID As Long, ByVal transaction As SqlClient.SqlTransaction) As Entity
    ' The per-entity cache is read first and the database is queried only on a miss; an id with no
    ' row is not cached, so each lookup for it goes back to the database and returns Nothing.
    Dim e As Entity = GetCachedEntity(entityID)
    If e Is Nothing Then
      Try
        Using reader As IDataReader = EntityData.qryRENVATECEntity_GetByEntityID_Reader(entityID, transaction)
          If reader.Read Then
            e = New Entity(reader)
            AddEntityToCache(e)
          End If
        End Using
      Catch ex As Exception
        If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
      End Try
    End If

    Return e
  End Function

  Public Shared Function CheckStoreNumber(ByVal storeNumber As String, ByVal storeName As String, ByVal entityID As Long) As DataSet
    Dim Result As DataSet = Nothing

    Try
      ' The store number, name and id are checked together in one query, and the DataSetValid gate
      ' turns an unusable result into Nothing.
      Result = EntityData.qryRENVATECEntity_StoreNumberUpdate_Check(storeNumber, storeName, entityID)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try

    If ServicesUtility.DataSetValid(Result) Then
      Return Result
    Else
      Return Nothing
    End If
  End Function

  Public Shared Function GetIDByEntityName(ByVal entity As String) As Long
    ' Takes the first column of the first row, with 0 as the LongValue default; an empty or
    ' rejected result also gives 0.
    Dim entityRow As DataRow = ServicesUtility.GetFirstRow(GetEntityIdByEntityName(entity))

    If entityRow Is Nothing Then
      Return 0
    Else
      Return MxDataUtility.LongValue(entityRow(0), 0)
    End If
  End Function
  Public Shared Function GetEntityIdByEntityName(ByVal entity As String) As DataSet
    Dim Result As DataSet = Nothing

    Try
      Result = EntityData.qryRENVATECEntity_GetEntityIDByEntityName(entity)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try

    If ServicesUtility.DataSetValid(Result) Then
      Return Result
    Else
      Return Nothing
    End If
  End Function

  Public Shared Function GetInvalidStoreNumbers(ByVal storeNumbers As String, ByVal delimiter As String) As DataSet
    Dim Result As DataSet = Nothing

    Try
      ' The string of store numbers and its delimiter are forwarded unchanged.
      Result = EntityData.qryRENVATECEntity_GetInvalidStoreNumbers(storeNumbers, delimiter)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try

    If ServicesUtility.DataSetValid(Result) Then
      Return Result
    Else
      Return Nothing
    End If
  End Function

  Public Shared Function GetEntityTradingTimes(ByVal entityId As Long, ByVal day As Date) As MxPeriod
    Dim result As MxPeriod = Nothing
    Dim resultSet As DataSet
    resultSet = GetEntityTradingTimesByDay(entityId, day)
    If resultSet IsNot Nothing Then
      result = New MxPeriod
      ' Open and close times come from the first row's OpenTime and CloseTime; Nothing means the
      ' day query gave no DataSet that DataSetValid accepts.
      result.StartDate = resultSet.Tables(0).Rows(0).Item("OpenTime")
      result.EndDate = resultSet.Tables(0).Rows(0).Item("CloseTime")
      Return result
    Else
      Return Nothing
    End If
  End Function
  Public Shared Function GetEntityTradingTimesByDay(ByVal entityID As Long, ByVal day As Date) As DataSet
    Dim Result As DataSet = Nothing

    Try
      Result = EntityData.qryRENVATECEntity_GetTradingTimeByDay(entityID, day)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try

    If ServicesUtility.DataSetValid(Result) Then
      Return Result
    Else
      Return Nothing
    End If
  End Function


  Public Shared Function GetByUserIDIncludingOwnerEntities_OpenOnly(ByVal userID As Long) As DataSet
    Dim returnValue As DataSet = Nothing
    Dim result As DataSet = Nothing
    Try
      ' Open-only counterpart of GetByUserIDIncludingOwnerEntities, with the same DataSetValid
      ' gate.
      result = EntityData.qryRENVATECEntity_GetByUserID_InclMasterPrincipalCorporate_OpenOnly(userID)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try
    If ServicesUtility.DataSetValid(result) Then
      returnValue = result
    Else
      returnValue = Nothing
    End If
    Return returnValue
  End Function

  Public Shared Function GetByUserIDAtoZ_OpenOnly(ByVal userID As Long) As DataSet
    Dim returnValue As DataSet = Nothing
    Dim result As DataSet = Nothing
    Try
      ' Calls the ungrouped open-only store query, the open-only counterpart of
      ' GetStoresByUserID_Ungrouped.
      result = EntityData.qryRENVATECEntity_GetStoresByUserID_Ungrouped_OpenOnly(userID)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try
    If ServicesUtility.DataSetValid(result) Then
      returnValue = result
    Else
      returnValue = Nothing
    End If
    Return returnValue
  End Function

  Public Shared Function GetStoresByUserID_Ungrouped(ByVal userID As Long) As DataSet
    Dim returnValue As DataSet = Nothing
    Dim result As DataSet = Nothing
    Try
      result = EntityData.qryRENVATECEntity_GetStoresByUserID_Ungrouped(userID)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try
    If ServicesUtility.DataSetValid(result) Then
      returnValue = result
    Else
      returnValue = Nothing
    End If
    Return returnValue
  End Function

  Public Shared Function ConvertStoreTimeToUTC(ByVal entityId As Long, ByVal storeTime As DateTime) As DateTime
    ' return store time with UTC time conversion added
    Dim TimeZoneOffset As Single = GetEntityTimeZoneOffset(entityId)

    ' Store time minus the offset gives UTC; for example 18:00 with an offset of 10 becomes 08:00.
    If TimeZoneOffset <> Single.MinValue Then
      Return storeTime.AddHours(-TimeZoneOffset)
    Else
      ' With no known offset, the conversion falls back to DateTime.ToUniversalTime, which works
      ' from the server's own time zone and the value's Kind.
      Return storeTime.ToUniversalTime
    End If

  End Function

  Public Shared Function ConvertUTCTimeToStoreTime(ByVal entityId As Long, ByVal storeUTCTime As DateTime, Optional ByVal transaction As SqlClient.SqlTransaction = Nothing) As DateTime
    ' return store time with UTC time conversion added
    Dim TimeZoneOffset As Single = GetEntityTimeZoneOffset(entityId, transaction)

    If TimeZoneOffset <> Single.MinValue Then
      ' This is the reverse of ConvertStoreTimeToUTC: 08:00 UTC plus an offset of 10 gives 18:00
      ' store time.
      Return storeUTCTime.AddHours(TimeZoneOffset)
    Else
      ' With no offset for the entity, the server's local time zone is applied through
      ' ToLocalTime.
      Return storeUTCTime.ToLocalTime
    End If

  End Function

  Public Shared Function GetInvalidWeekEndingDates(ByVal weekEndingDates As String, ByVal delimiter As String) As DataSet
    Dim Result As DataSet = Nothing

    Try
      ' The week-ending date string and its delimiter are forwarded unchanged, as in
      ' GetInvalidStoreNumbers.
      Result = EntityData.qryRENVATECEntity_GetInvalidWeekEndingDates(weekEndingDates, delimiter)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try

    If ServicesUtility.DataSetValid(Result) Then
      Return Result
    Else
      Return Nothing
    End If
  End Function

  Public Shared Function GetMasterEmail(ByVal storeEntityID As Long, Optional ByVal defaultEmail As String = "") As String
    Dim masterEmail As String = defaultEmail

    Try
      ' defaultEmail survives only if this query throws and the policy swallows the exception;
      ' otherwise whatever the scalar query returns, including Nothing, replaces it.
      masterEmail = EntityData.qryRENVATECEntity_GetMasterEmailByEntityID_Scalar(storeEntityID)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try

    Return masterEmail
  End Function

  Public Shared Function GetMasterEmails(ByVal entityIdList As List(Of Long), Optional ByVal defaultEmail As String = "") As List(Of String)
    Dim entities As EntityList = GetMasterEntitiesByEntityIDList(entityIdList)
    Dim masterEmails As New List(Of String)

    ' defaultEmail is used only when no entities come back; if entities are found but none has an
    ' email, the result is an empty list even when a default is supplied.
    If entities IsNot Nothing AndAlso entities.Count > 0 Then
      For Each entity As Entity In entities
        If Not String.IsNullOrEmpty(entity.Contact_Email) Then
          masterEmails.Add(entity.Contact_Email)
        End If
      Next
    ElseIf Not String.IsNullOrEmpty(defaultEmail) Then
      masterEmails.Add(defaultEmail)
    End If

    Return masterEmails
  End Function

  Public Shared Function GetMasterEntitiesByEntityIDList(ByVal entityIdList As List(Of Long)) As EntityList
    Dim returnValue As EntityList = Nothing

    Try
      ' The id list is turned into one string by General.SplitIds with a comma before it reaches
      ' the query.
      Using reader As IDataReader = EntityData.qryRENVATECEntity_GetEntitiesByEntityIDList_Reader(General.SplitIds(entityIdList, ","))
        returnValue = New EntityList(reader)
      End Using
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try

    Return returnValue
  End Function

  Public Shared Function FindIpAddress(ByVal entityID As Long) As String
    Dim ipAddress As String = String.Empty

    Try
      ' String.Empty is returned only when a swallowed error leaves the initial value; otherwise
      ' the query's own result replaces it.
      ipAddress = EntityData.qryRENVATECEntity_FindIPAddress_Scalar(entityID)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try

    Return ipAddress
  End Function

  Public Shared Function FindEntityByIpAddress(ByVal ipAddress As String) As Nullable(Of Long)
    Dim entityId As New Nullable(Of Long)

    Try
      ' An empty Nullable comes back after a swallowed error; otherwise the scalar query decides
      ' whether it holds a value.
      entityId = EntityData.qryRENVATECEntity_FindEntityByIPAddress_Scalar(ipAddress)
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try

    Return entityId
  End Function

  Public Shared Function GetAllUserStores(ByVal userId As Long) As List(Of Long)
    Dim stores As New List(Of Long)

    ' Exceptions from EntityZoneService are not handled here and reach the caller, and ids are
    ' copied as listed, with no removal of duplicates.
    For Each entityZone As EntityZone In EntityZoneService.ListEntityByZoneID(0, userId, False)
      stores.Add(entityZone.EntityID)
    Next

    Return stores
  End Function

  Public Shared Function SimpleListByEntityTypeID(ByVal entityTypeID As Long) As SimpleEntityList
    Dim returnValue As SimpleEntityList = Nothing

    Try
      ' Reader counterpart of ListByEntityTypeID, building a SimpleEntityList instead of returning
      ' a DataSet.
      Using iDataReader As IDataReader = EntityData.qryRENVATECEntity_ListByEntityTypeID_Reader(entityTypeID)
        returnValue = New SimpleEntityList(iDataReader, True)

      End Using
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw

    End Try

    Return returnValue
  End Function

  Public Shared Function CheckEntityIdExists(ByVal entityID As Long) As Boolean
    Dim result As Integer

    Try

      result = EntityData.qryRENVATECEntity_CheckEntityID_Scalar(entityID)

    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try

    ' Only a scalar of exactly 1 counts as existing; 0, 2, or the 0 left in place by a swallowed
    ' error all give False.
    Return result = 1
  End Function

  Public Shared Function ListOpenByStoreNumber(ByVal storeNumber As String) As SimpleEntityList
    Dim returnValue As SimpleEntityList = Nothing
    Try
      ' Returns Nothing after a swallowed error and a SimpleEntityList otherwise.
      Using iDataReader As IDataReader = EntityData.qryRENVATECEntity_ListOpenByStoreNumber_Reader(storeNumber)
        returnValue = New SimpleEntityList(iDataReader, True)
      End Using
    Catch ex As Exception
      If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
    End Try

    Return returnValue
  End Function

#Region "Cache"
  Friend Shared Function GetCachedEntity(ByVal entityId As Long) As Entity
    ' Cache lookups, removals and inserts all build their key through GetCacheKey, so the same id
    ' always maps to the same entry.
    Return ServiceCache.GetEntity(GetCacheKey(entityId))
  End Function

  Friend Shared Sub RemoveEntityFromCache(ByVal entityId As Long)
    ' Each update in this class calls this whether or not the entity was ever cached, so removing
    ' an absent key is part of the normal path.
    ServiceCache.RemoveEntity(GetCacheKey(entityId))
  End Sub

  Friend Shared Sub RemoveEntityFromCache(ByVal entity As Entity)
    ' The entity must not be Nothing, because its EntityID is read to build the key.
    RemoveEntityFromCache(entity.EntityID)
  End Sub

  Friend Shared Sub AddEntityToCache(ByVal entity As Entity)
    ' A Nothing entity is silently ignored.
    If Not entity Is Nothing Then
      Dim absoluteExpiration As DateTime
      Dim key As String
      ' The expiry is absolute, 15 minutes from the server's local clock, with no sliding window,
      ' so a cached entity is dropped 15 minutes after insertion however often it is read.
      absoluteExpiration = DateTime.Now.AddMinutes(15)
      key = GetCacheKey(entity.EntityID)
      ServiceCache.AddEntity(entity, Nothing, absoluteExpiration, Nothing, Caching.CacheItemPriority.Normal, Nothing, key)
    End If
  End Sub

  Friend Shared Function GetCacheKey(ByVal entityId As Long) As String
    ' The key is the type name followed by the id, so entity 42 is stored under "Entity42".
    Return GetType(Entity).Name & entityId
  End Function


#End Region
End Class
