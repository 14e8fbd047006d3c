' Reads zones from the database, either as DataSets or as ZoneList and Zone objects, and adds,
' deletes and audits them. Zones are the values grouped under a zone type. The selection methods
' can add a synthetic "All Stores" entry with id 0 through the two AddAllStoresZone overloads, one
' for DataSet rows and one for list items. Each query method sends failures to the "Service
' Policy" exception policy. When that policy does not rethrow, the method returns Nothing or its
' initial default. DeleteZone and InsertZone look up the zone and its zone type so that Audit can
' record a SystemAdmin entry.
Imports Brinofen.Data
Imports Brinofen.BusinessObjects
Imports RENVATEC.Utilities
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling


Public Class ZoneService
    '
    ' Notes:
    '   Treat Zone like characteristic values and ZoneType like characteristic name
    '

    '
    ' Shared params
    '
    Private Shared _allStoresZone As String = "All Stores"

    ''' <summary>
    ''' ds must hold at least one table. The new row fills only the columns that exist, so it fits
    ''' result sets of different shapes. ZoneId 0 marks the row as synthetic, and the row is
    ''' appended after the queried zones.
    ''' </summary>
    Private Shared Sub AddAllStoresZone(ds As DataSet, ZoneTypeId As Integer, ZoneType As String)
        Dim r As DataRow = ds.Tables(0).NewRow

        If ds.Tables(0).Columns.Contains("ZoneId") Then
            r("ZoneId") = 0
        End If
        If ds.Tables(0).Columns.Contains("Zone") Then
            r("Zone") = _allStoresZone
        End If
        If ds.Tables(0).Columns.Contains("ZoneTypeId") Then
            r("ZoneTypeId") = ZoneTypeId
        End If
        If ds.Tables(0).Columns.Contains("ZoneType") Then
            r("ZoneType") = ZoneType
        End If

        ' add 'all' row
        ds.Tables(0).Rows.Add(r)
    End Sub

    ''' <summary>
    ''' List counterpart of the DataSet overload, with its arguments in a different order: the type
    ''' name comes before the type id.
    ''' </summary>
    Private Shared Sub AddAllStoresZone(ByVal zoneList As ZoneList, ByVal zoneType As String, ByVal zoneTypeID As Integer)
        zoneList.Add(New Zone(0, _allStoresZone, zoneType, zoneTypeID))
    End Sub

    Public Shared Function Zone_SelectByZoneType(ByVal zoneType As String, Optional ByVal includeAllStoresZone As Boolean = True) As DataSet
        Dim ds As DataSet = Nothing

        Dim dsTemp As DataSet = Nothing
        Try
            dsTemp = qryRENVATECZone_SelectByZoneType(zoneType, "table0", Nothing, Nothing, 0, False)

            If includeAllStoresZone Then
                ' Only the type name is known here, so the All Stores row gets ZoneTypeId 0 and
                ' the given name.
                AddAllStoresZone(dsTemp, 0, zoneType)
            End If
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ' If the query threw and the policy swallowed it, dsTemp is still Nothing when it is
        ' checked here.
        If DataSetValid(dsTemp) Then
            ds = dsTemp
        Else
            ds = Nothing
        End If

        Return ds
    End Function

    Public Shared Function SelectZoneListByZoneType(ByVal zoneType As String, Optional ByVal includeAllStoresZone As Boolean = True) As ZoneList
        Dim ret As ZoneList = Nothing

        Try
            Using reader As IDataReader = qryRENVATECZone_SelectByZoneType_Reader(zoneType, Nothing)
                ret = New ZoneList(reader)

                If includeAllStoresZone Then
                    ' The entry is appended after the queried zones with zone type id 0, matching
                    ' the DataSet version.
                    AddAllStoresZone(ret, zoneType, 0)
                End If
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return ret
    End Function


    Public Shared Function SelectByZoneTypeID(ByVal zoneTypeID As Integer, Optional ByVal includeAllStoresZone As Boolean = True) As DataSet
        Dim ds As DataSet = Nothing

        Dim dsTemp As DataSet = Nothing
        Try
            dsTemp = qryRENVATECZone_SelectByZoneTypeID(zoneTypeID, "table0", Nothing, Nothing, 0, False)

            If includeAllStoresZone Then
                ' Only the type id is known here, so Nothing is passed for the type name.
                AddAllStoresZone(dsTemp, zoneTypeID, Nothing)
            End If
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If DataSetValid(dsTemp) Then
            ds = dsTemp
        Else
            ds = Nothing
        End If

        Return ds
    End Function

    Public Shared Function SelectZoneListByZoneTypeID(ByVal zoneTypeID As Integer, _
                                                      Optional ByVal includeAllStoresZone As Boolean = True, Optional ByVal userId As Long = 0, Optional checkStoreOfAllStatus As Boolean = False) As ZoneList
        Dim ret As ZoneList = Nothing
        Dim retFull As ZoneList = Nothing

        Try
            Using reader As IDataReader = qryRENVATECZone_SelectByZoneTypeID_Reader(zoneTypeID, Nothing)
                retFull = New ZoneList(reader)
                ret = New ZoneList

                ' Here All Stores is added before any queried zone, so it comes first, unlike in
                ' the other list selector.
                If includeAllStoresZone Then
                    AddAllStoresZone(ret, Nothing, zoneTypeID)
                End If


                ' With userId above 0, a zone is kept only if EntityZoneService lists at least one
                ' entity for it and that user, which costs one lookup per zone while the reader is
                ' open. For example, if zones A, B and C exist and only B has entities for user 5,
                ' the result is [All Stores, B]. With userId 0 or less, every zone is kept.
                If userId > 0 Then
                    For Each zone As Zone In retFull
                        If EntityZoneService.ListEntityByZoneID(zone.ZoneId, userId, checkStoreOfAllStatus).Count > 0 Then ' Include only those zones that have at least 1 entity listed in them
                            ret.Add(zone)
                        End If
                    Next
                Else
                    ret.AddRange(retFull)
                End If
            End Using

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return ret
    End Function

    Public Shared Function GetZoneByID(zoneID As Integer) As Zone
        Dim ret As Zone = Nothing

        Try
            Using reader As IDataReader = qryRENVATECZone_GetByID_Reader(zoneID, Nothing)
                ' Only the first row is read, and an unknown id gives Nothing.
                If reader.Read Then
                    ret = New Zone(reader, True)
                End If
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return ret
    End Function

    Public Shared Function GetZoneByName(ByVal zone As String) As Zone
        Dim ret As Zone = Nothing

        Try
            Using reader As IDataReader = qryRENVATECZone_SelectByZone_Reader(zone, Nothing)
                ' If more than one zone has this name, the first row the query returns wins.
                If reader.Read Then
                    ret = New Zone(reader, True)
                End If
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return ret
    End Function

    Public Shared Function GetZoneByNameAndZoneType(zone As String, zoneType As String) As Zone
        Dim ret As Zone = Nothing

        Try
            Using reader As IDataReader = qryRENVATECZone_SelectByZoneAndType_Reader(zone, zoneType, Nothing)
                If reader.Read Then
                    ret = New Zone(reader, True)
                End If
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return ret
    End Function

    Public Shared Function GetDefaultZoneByZoneType(ByVal zoneType As String) As Zone
        ' Only the Labour type has a default zone, found by the name "Default" within that type;
        ' any other type returns Nothing without a query.
        Select Case zoneType
            Case ZoneTypeService.LabourZoneTypeDesc
                Return GetZoneByNameAndZoneType("Default", zoneType)
        End Select
        Return Nothing
    End Function


    Public Shared Function SelectByZone(ByVal zone As String) As DataSet
        Dim ds As DataSet = Nothing

        Dim dsTemp As DataSet = Nothing
        Try
            dsTemp = qryRENVATECZone_SelectByZone(zone, "table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If DataSetValid(dsTemp) Then
            ds = dsTemp
        Else
            ds = Nothing
        End If

        Return ds
    End Function

#Region " Add/Delete "
    Public Shared Function DeleteZone(ByVal zoneId As Integer) As Integer
        Dim ret As Integer = -1

        Try
            ' The zone and its type are fetched before the delete so the audit text still has
            ' their names once the row is gone. For an unknown id, myZone is Nothing and the next
            ' line throws, so no delete runs and ret stays -1 unless the policy rethrows.
            Dim myZone As Zone = GetZoneByID(zoneId)
            Dim myZoneType As ZoneTypeInfo = ZoneTypeService.GetZoneTypeByZoneTypeID(myZone.ZoneTypeId)

            ret = qryRENVATECZone_Delete(zoneId, Nothing, 0, False)

            Audit(BusinessObjects.AuditItem.AuditEvent.SystemAdminZoneDeleted, String.Format("{0} Zone Deleted", myZone.Zone), String.Format("Zone {0} ({1}) Deleted from Zone Type {2} ({3})", myZone.Zone, zoneId, myZoneType.ZoneType, myZoneType.ZoneTypeId))
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return ret
    End Function

    Public Shared Function InsertZone(ByVal zone As String, ByVal zoneTypeID As Integer, ByRef zoneID As Integer, Optional ByVal transaction As System.Data.SqlClient.SqlTransaction = Nothing) As Integer
        Dim ret As Integer = -1

        Try
            ' zoneID is ByRef, so whatever value the insert call leaves in it reaches the caller
            ' and the audit message.
            ret = qryRENVATECZone_InsertExistingType(zone, zoneTypeID, zoneID, transaction, 0, False)

            ' The type lookup and the audit run after the insert. If either throws, the insert has
            ' already been issued, and a swallowed error still returns its result.
            Dim myZoneType As ZoneTypeInfo = ZoneTypeService.GetZoneTypeByZoneTypeID(zoneTypeID)
            Audit(BusinessObjects.AuditItem.AuditEvent.SystemAdminZoneAdded, String.Format("{0} Zone Added", zone, myZoneType.ZoneType), String.Format("Zone {0} ({1}) Added to Zone Type {2} ({3})", zone, zoneID, myZoneType.ZoneType, myZoneType.ZoneTypeId))

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return ret
    End Function

    Public Shared Function CheckIfZoneExists(zone As String, zoneTypeID As Integer) As DataRow
        Dim dsTemp As DataSet = Nothing
        Try
            dsTemp = qryRENVATECZone_CheckIfZoneExists(zone, zoneTypeID, "table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ' Returns the first matching row, or Nothing when the query failed or found no match.
        If DataSetHasRows(dsTemp) Then
            Return dsTemp.Tables(0).Rows(0)
        Else
            Return Nothing
        End If
    End Function


#End Region

#Region " Audit "
    ''' <summary>
    ''' Wraps the title and message in a standard SystemAdmin audit item and passes it to
    ''' AuditService.
    ''' </summary>
    Private Shared Sub Audit(ByVal auditEvent As BusinessObjects.AuditItem.AuditEvent, ByVal title As String, ByVal message As String)
        AuditService.Audit(New AuditableItem(AuditService.GetStandardAuditItem(BusinessObjects.AuditItem.AuditCategory.SystemAdmin, auditEvent, title, message, Nothing), Nothing), False, Nothing)
    End Sub
#End Region

End Class
