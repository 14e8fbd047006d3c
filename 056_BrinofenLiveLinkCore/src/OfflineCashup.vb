' Moves offline cash-management sync data between this client and the server. Data and settings
' arriving from the server go to OfflineServiceClient with the current entity id. Uploads are
' gathered into a list whose size is the smaller of the configured batch size and the ready-sync
' count. After sending, MarkBatchAsSent marks the sync record carried by each item in that list as
' complete.
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.Repository
Imports Brinofen.BusinessObjects
Imports Brinofen.Services
Imports RENVATEC.Utilities
Public Class OfflineCashup
    Public Shared Function ProcessOfflineCashupFromServer(ByVal offlineCashupInfo As Brinofen.BusinessObjects.OfflineCashManagementServerToClient) As Boolean
        Return OfflineServiceClient.ProcessOfflineData(GetEntityId(), offlineCashupInfo)
    End Function

    Public Shared Function ProcessOfflineSettingsFromServer(ByVal offlineCashupInfo As Brinofen.BusinessObjects.OfflineCashManagementServerToClient) As Boolean
        Return OfflineServiceClient.ProcessOfflineSettings(GetEntityId(), offlineCashupInfo)
    End Function

    Public Shared Function AreAnyOfflineSyncsReady(ByVal entityId As Long) As Boolean
        Return (Brinofen.Services.OfflineServiceShared.GetNumberOfOfflineSyncsReady(entityId) > 0)
    End Function

    ''' <summary>
    ''' searchFromSyncId is passed ByRef so the callee can change it, and GetBatchToSend passes the
    ''' same variable on every call.
    ''' </summary>
    Public Shared Function RetrieveOfflineCashupInfoToSend(ByRef searchFromSyncId As Long) As Brinofen.BusinessObjects.OfflineCashManagementClientToServer
        Return OfflineServiceClient.GetOfflineCashManagementDataForUploading(GetEntityId(), searchFromSyncId)
    End Function

    Public Shared Sub MarkOfflineCashupInfoAsSent(ByVal offlineCashupInfo As Brinofen.BusinessObjects.OfflineCashManagementClientToServer)
        Brinofen.Services.OfflineServiceShared.SetSyncRecordComplete(offlineCashupInfo.OfflineSync)
    End Sub

    Public Shared Function GetBatchToSend() As Brinofen.BusinessObjects.OfflineCashManagementClientToServerList
        ' For example, a configured size of 50 with 12 ready syncs gives 12 iterations. With zero
        ' ready syncs the loop does not run and an empty list is returned.
        Dim batchSize As Integer = Math.Min(Brinofen.POS.Common.LiveLinkConfiguration.OfflineCashupBatchSize, OfflineServiceShared.GetNumberOfOfflineSyncsReady(GetEntityId()))

        Dim batch As New Brinofen.BusinessObjects.OfflineCashManagementClientToServerList
        ' Starts at -1 and is shared by every retrieval in the loop.
        Dim lastblobid As Long = -1

        ' Get offline sync blobs one at a time and add them to the batch
        For i As Integer = 1 To batchSize
            Dim offlineCashupInfo As Brinofen.BusinessObjects.OfflineCashManagementClientToServer = RetrieveOfflineCashupInfoToSend(lastblobid)

            batch.Add(offlineCashupInfo)
        Next

        Return batch
    End Function

    Public Shared Sub MarkBatchAsSent(ByVal batch As Brinofen.BusinessObjects.OfflineCashManagementClientToServerList)
        ' Mark each offline sync blob in the batch as complete
        For Each offlineSyncBlob As Brinofen.BusinessObjects.OfflineCashManagementClientToServer In batch
            MarkOfflineCashupInfoAsSent(offlineSyncBlob)
        Next

    End Sub

End Class
