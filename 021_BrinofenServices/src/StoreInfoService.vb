Imports Brinofen.BusinessObjects
Imports Brinofen.Data
Imports RENVATEC.Utilities
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling

''' <summary>Used for checking and updating various pieces of store related information.</summary>
Public Class StoreInfoService

#Region "Business Logic"

    ''' <summary>Checks the last awake time of the current store and if offline.</summary>
    ''' <param name="waitMinutes">Maximum minutes to wait before considered offline.</param>
    ''' <param name="checkStatus">Check the status column?</param>
    ''' <param name="syncMinutes">Maximum minutes to wait before considered offline, using sync info.</param>
    ''' <returns>True if offline, false otherwise.</returns>
    Public Shared Function IsOffline(ByVal waitMinutes As Integer, ByVal checkStatus As Boolean, ByVal syncMinutes As Integer) As Boolean
        Dim bRet As Boolean = False

        ' If there is no store record, the awake and status checks are skipped, but the sync check
        ' below still runs.
        Dim store As StoreInfo = GetStoreInfo()

        If store IsNot Nothing Then
            ' check to see if store has checked in 
            If store.LastAwake <> MxConstants.DATETIME_NULL Then
                ' Offline once LastAwake plus waitMinutes has passed. For example, awake at 10:00
                ' with waitMinutes 15 is offline after 10:15. An unset LastAwake leaves this
                ' false.
                bRet = store.LastAwake.AddMinutes(waitMinutes) < Date.Now
            End If
            ' Any positive Status marks the store offline, whatever the awake time.
            If checkStatus AndAlso store.Status > 0 Then
                bRet = True
            End If
        End If

        ' see if the last sync is out of date
        If (bRet = False) AndAlso (syncMinutes > 0) Then
            ' Runs only if nothing above marked offline and syncMinutes is positive. With no
            ' unsync record, this check never marks offline.
            Dim lastSynced As Date? = GetLastUnsynced()

            If lastSynced.HasValue Then
                If lastSynced.Value.AddMinutes(syncMinutes) < Date.Now Then
                    bRet = True
                End If
            End If
        End If

        Return bRet

    End Function

#End Region

#Region " Public Methods - Business Object Creation "

    ''' <summary>
    '''	This method checks to see if the StoreInfo table is populated with
    ''' a store.
    ''' </summary>
    Public Shared Function IsStoreSet() As Boolean

        Dim store As StoreInfo = GetStoreInfo()

        If store Is Nothing Then
            Return False
        Else
            ' A row whose StoreID is -32768 counts as not set.
            Return store.StoreID <> -32768
        End If

    End Function

    ''' <summary>Gets the singular store record from the store info table.</summary>
    ''' <returns>The store info if successful, null (Nothing) otherwise.</returns>
    Public Shared Function GetStoreInfo() As StoreInfo

        Dim storeInfoValue As StoreInfo = Nothing

        Try
            Using reader As IDataReader = StoreData.qryRENVATECStoreInfo_Select_Reader(Nothing)

                ' Only the first row is read; any further rows are ignored.
                If reader.Read Then
                    storeInfoValue = New StoreInfo(reader, True)
                End If

            End Using

        Catch ex As Exception
            ' If the policy does not rethrow, a failed read returns Nothing, the same as an empty
            ' table.
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
        End Try

        Return storeInfoValue

    End Function

#End Region

#Region "Check Unsynced"

    ''' <summary>Gets the last time the given table was unsynced (sent back online).  May include multiple unsyncs at once  If never unsynced, null is returned.</summary>
    ''' <returns>The last time the given table was unsynced (sent back online) or null (Nothing).</returns>
    Public Shared Function GetLastUnsynced() As Date?
        Dim unsynced? As Date = Nothing

        Try
            unsynced = StoreData.qryRENVATECSalesMain_CheckLastUnsynced_Scalar(Nothing)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
        End Try

        Return unsynced

    End Function

#End Region

End Class
