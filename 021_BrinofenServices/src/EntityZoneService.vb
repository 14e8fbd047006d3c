' Reads and maintains the links between entities and zones. It covers lookups by entity and zone
' type, the entities in a zone, membership checks, and inserts, updates and deletes. Each of those
' writes clears the entity-zone cache entries and then records an audit item. Every data call goes
' through the "Service Policy" handler, which either rethrows or lets the method return its
' default: Nothing, -1, False, or Integer.MinValue for the single zone-ID lookups.
' GetRecipeZonesForStore keeps a per-entity dictionary of recipe zone IDs in ServiceCache.
' ClearEntityZoneCache removes that dictionary, so the writes calling it stop older zone lists
' from being served.
Imports System.Data
Imports Brinofen.BusinessObjects
Imports Brinofen.Data
Imports RENVATEC.Utilities
Imports System.Web.Caching

Public Class EntityZoneService

    ''' <summary>
    ''' Zone type name used by GetCheckListZoneID. The ordering, labour and recipe lookups pass
    ''' their type names as literals instead.
    ''' </summary>
    Private Const ChecklistZoneTypeDesc As String = "Checklist"

#Region "Select"

    ''' <summary>
    ''' Returns the DataSet the query fills under the table name "table0", or Nothing.
    ''' </summary>
    Public Shared Function GetByEntityIDZoneType(ByVal entityID As Int64, _
                                                 ByVal zoneType As String) As DataSet
        Dim result As DataSet = Nothing

        Dim cachedData As DataSet = Nothing

        Try
            cachedData = qryRENVATECEntityZone_GetByEntityIDZoneType(entityID, zoneType, "table0", Nothing, Nothing, 0, False)

        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If

        End Try

        ' The DataSet is returned only when ServicesUtility.DataSetValid accepts it; otherwise
        ' callers get Nothing. They must therefore test for Nothing, not for an empty table.
        If ServicesUtility.DataSetValid(cachedData) Then
            result = cachedData
        Else
            result = Nothing
        End If

        Return result
    End Function

    ''' <summary>
    ''' Only the first row is read, so if the entity has several zones of this type, the rest are
    ''' ignored. Returns Nothing when there is no row or a failure is swallowed.
    ''' </summary>
    Public Shared Function GetEntityZone(ByVal entityID As Int64, ByVal zoneType As String) As EntityZone
        Dim entityZone As EntityZone = Nothing
        Try
            Using dr As IDataReader = qryRENVATECEntityZone_GetByEntityIDZoneType_Reader(entityID, zoneType, Nothing)
                If dr.Read Then
                    entityZone = New EntityZone(dr, True)
                End If
            End Using
        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return entityZone
    End Function

    Public Shared Function GetEntityZoneIDsByEntityIDListZoneType(ByVal entityIDList As List(Of Long), _
                                                 ByVal zoneType As String) As EntityZoneList
        Dim resultlList As EntityZoneList = Nothing
        Try
            ' The entity ID list is passed through General.SplitIds with a comma separator before
            ' reaching the query.
            Using dr As IDataReader = qryRENVATECEntityZone_GetZoneIDsByEntityIDListZoneType_Reader(RENVATEC.Utilities.General.SplitIds(entityIDList, ","), zoneType, Nothing)
                resultlList = New EntityZoneList(dr)
                ' An empty result is turned into Nothing. Callers see "no zones" as Nothing, never
                ' as an empty list.
                If resultlList.Count = 0 Then resultlList = Nothing
            End Using
        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return resultlList
    End Function

    ''' <summary>
    ''' Integer.MinValue marks "no Ordering zone". For example, an entity with no Ordering link
    ''' makes GetEntityZone return Nothing, and this returns -2147483648 rather than 0.
    ''' </summary>
    Public Shared Function GetOrderingZoneID(ByVal entityID As Int64) As Integer
        Dim entityZone As EntityZone
        Dim result As Integer
        entityZone = GetEntityZone(entityID, "Ordering")
        If entityZone IsNot Nothing Then
            result = entityZone.ZoneID
        Else
            result = Integer.MinValue
        End If
        Return result
    End Function

    ''' <summary>
    ''' Same lookup as GetOrderingZoneID for the "Labour" zone type, with the same Integer.MinValue
    ''' result when absent.
    ''' </summary>
    Public Shared Function GetLabourZoneID(ByVal entityID As Int64) As Integer
        Dim entityZone As EntityZone
        Dim result As Integer
        entityZone = GetEntityZone(entityID, "Labour")
        If entityZone IsNot Nothing Then
            result = entityZone.ZoneID
        Else
            result = Integer.MinValue
        End If
        Return result
    End Function


    ''' <summary>
    ''' Same lookup for the checklist zone type named by ChecklistZoneTypeDesc.
    ''' </summary>
    Public Shared Function GetCheckListZoneID(ByVal entityID As Int64) As Integer
        Dim entityZone As EntityZone
        Dim result As Integer
        entityZone = GetEntityZone(entityID, ChecklistZoneTypeDesc)
        If entityZone IsNot Nothing Then
            result = entityZone.ZoneID
        Else
            result = Integer.MinValue
        End If
        Return result
    End Function

#End Region

#Region "Insert"

    ''' <summary>
    ''' The write happens first, then the cache is cleared, then zone, zone type and entity are read
    ''' only to build the audit text. Because result is assigned before those reads, a failure in
    ''' them that the policy swallows still returns the write's result, with no audit item recorded.
    ''' </summary>
    Public Shared Function InsertUpdateEntityZone(ByVal entityID As Int64, ByVal zoneID As Int64) As Integer

        Dim result As Integer = -1
        Try
            result = qryRENVATECEntityZone_InsertUpdate(entityID, zoneID, Nothing, 0, False)
            ClearEntityZoneCache()
            ' CInt throws OverflowException for a zone ID outside the Int32 range. That exception
            ' arrives here after the write has already run.
            Dim zone As Zone = ZoneService.GetZoneByID(CInt(zoneID))
            Dim zoneType As ZoneTypeInfo = ZoneTypeService.GetZoneTypeByZoneTypeID(zone.ZoneTypeId)
            Dim entity As Entity = EntityService.GetEntityByEntityID(entityID)

            Audit(AuditItem.AuditEvent.SystemAdminEntityZoneAdded, _
                  String.Format("Entity {0} added or updated in zone {1}", entity.Entity, zone.Zone), _
                  String.Format("Entity {0} ({1}) added or updated in zone {2} ({3}) in zone type {4} ({5})", entity.Entity, entity.EntityID, zone.Zone, zone.ZoneId, zoneType.ZoneType, zoneType.ZoneTypeId), _
                  entity)

        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Mirrors InsertUpdateEntityZone: delete, clear the cache, then look up names for a "deleted"
    ''' audit item.
    ''' </summary>
    Public Shared Function DeleteEntityZone(ByVal entityID As Int64, ByVal zoneID As Int64) As Integer

        Dim result As Integer = -1
        Try
            result = qryRENVATECEntityZone_Delete(entityID, zoneID, Nothing, 0, False)
            ClearEntityZoneCache()
            Dim zone As Zone = ZoneService.GetZoneByID(CInt(zoneID))
            Dim zoneType As ZoneTypeInfo = ZoneTypeService.GetZoneTypeByZoneTypeID(zone.ZoneTypeId)
            Dim entity As Entity = EntityService.GetEntityByEntityID(entityID)

            Audit(AuditItem.AuditEvent.SystemAdminEntityZoneDeleted, _
                  String.Format("Entity {0} deleted from zone {1}", entity.Entity, zone.Zone), _
                  String.Format("Entity {0} ({1}) deleted from zone {2} ({3}) in zone type {4} ({5})", entity.Entity, entity.EntityID, zone.Zone, zone.ZoneId, zoneType.ZoneType, zoneType.ZoneTypeId), _
                  entity)

        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
    End Function

    Public Shared Function DeleteEntityZoneByType(ByVal entityID As Int64, ByVal zoneType As String) As Integer

        Dim result As Integer = -1
        Try
            ' Removes the entity from every zone of the named type in one query.
            result = qryRENVATECEntityZone_DeleteByType(entityID, zoneType, Nothing, 0, False)
            ClearEntityZoneCache()
            ' The zone type is looked up by its name here, because no single zone ID is involved
            ' in this delete.
            Dim zt As ZoneTypeInfo = ZoneTypeService.GetZoneTypeByZoneType(zoneType)
            Dim entity As Entity = EntityService.GetEntityByEntityID(entityID)
            Audit(AuditItem.AuditEvent.SystemAdminEntityZoneDeleted, _
                  String.Format("Entity {0} deleted from all zones in zone type {1}", entity.Entity, zoneType), _
                  String.Format("Entity {0} ({1}) deleted all zones in zone type {2} ({3})", entity.Entity, entity.EntityID, zt.ZoneType, zt.ZoneTypeId), _
                  entity)
        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' userID and displayStoresOfAllStatus are forwarded unchanged. Int64.MinValue is simply the
    ''' default sent when the caller gives no user.
    ''' </summary>
    Public Shared Function ListEntityByZoneID(ByVal zoneID As Int32, Optional ByVal userID As Int64 = Int64.MinValue, Optional ByVal displayStoresOfAllStatus As Boolean = False) As EntityZoneList
        Dim entityZoneS As EntityZoneList = Nothing
        Try
            Using dr As IDataReader = qryRENVATECEntityZone_ListEntityByZoneID_Reader(zoneID, userID, displayStoresOfAllStatus, Nothing)
                entityZoneS = New EntityZoneList(dr)
            End Using
        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return entityZoneS
    End Function

    ''' <summary>
    ''' Unlike ListEntityByZoneID, this returns only entity IDs, as a list that is never Nothing. If
    ''' no rows come back it is empty. If a failure is swallowed partway, it holds the IDs read
    ''' before the failure.
    ''' </summary>
    Public Shared Function GetEntityListByZoneID(ByVal zoneID As Int32) As List(Of Int64)

        Dim entityIDs As New List(Of Int64)
        Try
            Using dr As IDataReader = qryRENVATECEntityZone_ListEntityByZoneID_Reader(zoneID)
                While dr.Read
                    ' A whole EntityZone is built per row just to read its EntityID.
                    entityIDs.Add(New EntityZone(dr).EntityID)
                End While
            End Using
        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return entityIDs
    End Function

    ''' <summary>
    ''' Calls the plain insert query, not the insert-or-update one. The audit text says "added"
    ''' rather than "added or updated". zoneID is already an Integer, so no CInt is needed.
    ''' </summary>
    Public Shared Function Insert(ByVal entityID As Int64, ByVal zoneID As Integer) As Integer

        Dim result As Integer = -1
        Try
            result = qryRENVATECEntityZone_Insert(entityID, zoneID, Nothing, 0, False)
            ClearEntityZoneCache()
            Dim zone As Zone = ZoneService.GetZoneByID(zoneID)
            Dim zoneType As ZoneTypeInfo = ZoneTypeService.GetZoneTypeByZoneTypeID(zone.ZoneTypeId)
            Dim entity As Entity = EntityService.GetEntityByEntityID(entityID)
            Audit(AuditItem.AuditEvent.SystemAdminEntityZoneAdded, _
                  String.Format("Entity {0} added to zone {1}", entity.Entity, zone.Zone), _
                  String.Format("Entity {0} ({1}) added to zone {2} ({3}) in zone type {4} ({5})", entity.Entity, entity.EntityID, zone.Zone, zone.ZoneId, zoneType.ZoneType, zoneType.ZoneTypeId), _
                  entity)

        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
    End Function

    Public Shared Function GetStoresInSameZone(ByVal entityID As Int64, _
                                   ByVal zoneType As String) As DataSet
        Dim result As DataSet = Nothing

        Dim cachedData As DataSet = Nothing

        Try
            ' Returns the DataSet of stores sharing a zone of the given type with the entity,
            ' filtered through DataSetValid like GetByEntityIDZoneType.
            cachedData = qryRENVATECEntityZone_GetStoresInSameZoneAsEntityID(entityID, zoneType, "table0", Nothing, Nothing, 0, False)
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
    ''' Records a SystemAdmin audit item tied to the entity. CInt(entity.EntityID) throws
    ''' OverflowException for IDs beyond the Int32 range. It also fails if entity is Nothing, and
    ''' either failure goes to the calling method's policy handler.
    ''' </summary>
    Private Shared Sub Audit(ByVal auditEvent As AuditItem.AuditEvent, ByVal title As String, ByVal message As String, ByVal entity As Entity)
        AuditService.Audit(New AuditableItem(AuditService.GetStandardAuditItem(AuditItem.AuditCategory.SystemAdmin, auditEvent, title, message, CInt(entity.EntityID), Nothing), Nothing), False, Nothing)
    End Sub

    ''' <summary>
    ''' Returns every zone linked to the entity as a ZoneList, or Nothing if the policy swallows a
    ''' failure.
    ''' </summary>
    Public Shared Function GetAllZonesForEntity(ByVal entityID As Int64) As ZoneList
        Dim zones As ZoneList = Nothing
        Try

            Using dr As IDataReader = qryRENVATECEntityZone_GetAllZonesForEntity_Reader(entityID, Nothing)
                zones = New ZoneList(dr)
            End Using

        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return zones
    End Function

    Public Shared Function IsEntityInZone(ByVal entityID As Int64, ByVal zoneID As Int32) As Boolean
        Dim result As Boolean
        Try
            ' The scalar query's result is assigned straight to a Boolean. If the policy swallows
            ' a failure, the method returns False.
            result = qryRENVATECEntityZone_CheckEntityInZone_Scalar(entityID, zoneID, Nothing)
        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' The transaction is used only when the zone IDs have to be read from the database, that is,
    ''' on a cache miss.
    ''' </summary>
    Public Shared Function GetRecipeZonesForStore(ByVal entityID As Int64, _
                                                    Optional ByVal transaction As SqlClient.SqlTransaction = Nothing) As List(Of Int32)

        Dim zoneIDs As New List(Of Int32)

        Try
            ' All entities share one dictionary stored under an empty cache key.
            Dim recipeZones As IDictionary(Of Int64, List(Of Int32)) = ServiceCache.GetEntityRecipeZones("")
            If recipeZones Is Nothing Then
                recipeZones = New Dictionary(Of Int64, List(Of Int32))
                ' A new empty dictionary is cached with an absolute one-hour expiry and no sliding
                ' renewal. It is then filled one entity at a time as lookups miss.
                ServiceCache.InsertEntityRecipeZones(recipeZones, Nothing, Date.UtcNow.AddHours(1), Cache.NoSlidingExpiration, "")
            End If
            ' TryGetValue sets zoneIDs to Nothing on a miss, so it is replaced before reading. The
            ' dictionary is shared by all requests, so it is read and written only under its lock.
            SyncLock recipeZones
                recipeZones.TryGetValue(entityID, zoneIDs)
            End SyncLock
            ' On a miss, the recipe zones are loaded from the database outside the lock. Two
            ' concurrent misses for the same entity may both query, and the later store simply
            ' replaces the earlier equal list.
            If zoneIDs Is Nothing Then
                zoneIDs = New List(Of Int32)
                Using dr As IDataReader = qryRENVATECEntityZone_GetByEntityIDZoneType_Reader(entityID, "Recipe", transaction)
                    While dr.Read
                        ' DirectCast requires the ZoneID column to come back as Int32 exactly. Any
                        ' other numeric type throws InvalidCastException.
                        zoneIDs.Add(DirectCast(dr("ZoneID"), Int32))
                    End While
                End Using
                SyncLock recipeZones
                    ' The stored list is the same object returned to the caller. Changes a caller
                    ' makes to it are seen by every later caller until the cache entry expires or
                    ' is cleared.
                    recipeZones(entityID) = zoneIDs
                End SyncLock
            End If

        Catch ex As Exception
            If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        ' Returns an empty list when the entity has no recipe zones. Returns Nothing only if a
        ' failure is swallowed after TryGetValue has cleared zoneIDs.
        Return zoneIDs
    End Function

    ''' <summary>
    ''' Drops both the entity-zone entry and the recipe-zone dictionary. The next
    ''' GetRecipeZonesForStore call then starts again from an empty dictionary.
    ''' </summary>
    Public Shared Sub ClearEntityZoneCache()
        ServiceCache.RemoveEntityZones("")
        ServiceCache.RemoveEntityRecipeZones("")
    End Sub

#End Region

End Class
