' Reads zone types as a DataSet, a ZoneTypeList or a single ZoneTypeInfo, and maintains automatic
' entity-zone links built from characteristic values. Query failures pass to the "Service Policy"
' exception policy, and a swallowed failure leaves Nothing or the initial default. Both
' entity-zone writes clear the entity-zone and service caches afterwards, even when the write
' failed and the error was swallowed.
Imports Brinofen.Data
Imports Brinofen.BusinessObjects
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling


Public Class ZoneTypeService

    ''' <summary>
    ''' ZoneService.GetDefaultZoneByZoneType compares against this name to decide which type has a
    ''' default zone.
    ''' </summary>
    Public Const LabourZoneTypeDesc As String = "Labour"
    Public Const RecipeZoneTypeDesc As String = "Recipe"

    Public Shared Function SelectAll() As DataSet
        Dim ds As DataSet = Nothing

        Dim dsTemp As DataSet = Nothing
        Try
            dsTemp = qryRENVATECZoneType_SelectAll("table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ' A swallowed query failure leaves dsTemp as Nothing when it reaches this check.
        If DataSetValid(dsTemp) Then
            ds = dsTemp
        Else
            ds = Nothing
        End If

        Return ds
    End Function


    Public Shared Function ZoneType_SelectAll() As ZoneTypeList
        Dim ret As ZoneTypeList = Nothing

        Try
            Using reader As IDataReader = qryRENVATECZoneType_SelectAll_Reader(Nothing)
                ret = New ZoneTypeList(reader)
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return ret
    End Function

    Public Shared Function GetZoneTypeByZoneTypeID(ByVal zoneTypeId As Integer) As ZoneTypeInfo
        Dim ret As ZoneTypeInfo = Nothing

        Try
            Using reader As IDataReader = qryRENVATECZoneType_GetByZoneTypeID_Reader(zoneTypeId, Nothing)

                ' Only the first row is used, and an unknown id returns Nothing.
                If reader.Read Then
                    ret = New ZoneTypeInfo(reader)
                End If
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return ret
    End Function

    Public Shared Function GetZoneTypeByZoneType(ByVal zoneType As String) As ZoneTypeInfo
        Dim ret As ZoneTypeInfo = Nothing

        Try
            Using reader As IDataReader = qryRENVATECZoneType_GetByZoneType_Reader(zoneType, Nothing)

                ' As with the id lookup, a name that matches nothing returns Nothing.
                If reader.Read Then
                    ret = New ZoneTypeInfo(reader)
                End If
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return ret
    End Function

    Public Shared Function GetAllZoneTypesSortByIDs() As ZoneTypeList
        Dim ret As ZoneTypeList = Nothing

        Try
            Using reader As IDataReader = qryRENVATECZoneType_GetAllOrderByID_Reader(Nothing)
                ret = New ZoneTypeList(reader)
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Can be passed to List.Sort to order zone types by name. String.CompareTo is
    ''' culture-sensitive and throws if X.ZoneType is Nothing.
    ''' </summary>
    Public Shared Function CompareZoneTypesByName(X As ZoneTypeInfo, Y As ZoneTypeInfo) As Integer
        Return X.ZoneType.CompareTo(Y.ZoneType)
    End Function

    Public Shared Function CreateEntityZoneByCharacteristicValue(entityId As Long, characteristicValueIds As List(Of Integer)) As Integer
        Dim ret As Integer = 0

        Try
            ' One insert runs per value, with no transaction. ret keeps only the last call's
            ' result, so an empty list returns 0, and a failure partway through leaves the earlier
            ' inserts in place.
            For Each valueID As Integer In characteristicValueIds
                ret = qryRENVATECEntityZone_InsertAutoZone(entityId, valueID, Nothing, 0, False)
            Next
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ' Runs whether or not the loop finished, so later reads reload entity-zone data.
        ClearZoneTypeDependancyCache()

        Return ret
    End Function

    Public Shared Function DeleteEntityZoneByCharacteristicValue(entityId As Long) As Integer
        Dim ret As Integer = -1

        Try
            ' One call removes all automatic zone links for the entity; ret stays -1 if it throws
            ' and the policy swallows the error.
            ret = qryRENVATECEntityZone_DeleteAutoZone(entityId, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ClearZoneTypeDependancyCache()

        Return ret
    End Function

    ''' <summary>
    ''' Clears both the entity-zone cache and the service cache's entity entries after any change to
    ''' automatic zone links.
    ''' </summary>
    Private Shared Sub ClearZoneTypeDependancyCache()
        EntityZoneService.ClearEntityZoneCache()

        ServiceCache.RemoveEntity("")
    End Sub

End Class
