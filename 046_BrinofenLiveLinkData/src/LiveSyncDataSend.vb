' Pushes pending LiveSync entries to the LiveLink web service one at a time and records each
' outcome back through LiveSyncService. For each entry a LiveData object is built and its Type is
' checked against LiveData.LiveDataType. Only session command responses are filled from
' SessionCommandService, serialised, compressed and sent; any other type is marked Error without
' sending. The response code from the service decides whether the entry is marked Success, marked
' Error, or left as it was. PurgeData is a separate call that removes entries older than the
' configured number of days.
Imports Brinofen.POS.Common.eRetailer
Imports Brinofen.BusinessObjects
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.Services.LiveLink
Imports RENVATEC.Utilities
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common
Imports System
Imports Brinofen.BusinessObjects.BaseSystem.Polling

''' <summary>
''' This class handles the business logic to send LiveSync data to Brinofen.
''' </summary>
Public Class LiveSyncDataSend

    ''' <summary>
    ''' Read the LiveSync table and send all data to Brinofen.
    ''' </summary>
    Public Shared Function SendLiveSync(uniqueID As String, sessionKey As String, entityID As Integer, setStatus As LogController) As Boolean
        ' Becomes False whenever an entry is marked Error or the list cannot be read. A per-entry
        ' exception or an unrecognised response code does not change it.
        Dim successful As Boolean = True
        Try
            Dim liveSyncList As LiveSyncList = LiveSyncService.ListUnsynced
            ' A Nothing or empty list returns True at once, skipping the final "Send complete."
            ' status.
            If liveSyncList Is Nothing Then
                Return True
            End If
            If liveSyncList.Count <= 0 Then
                Return True
            End If
            setStatus("Info", $"Sending {liveSyncList.Count} client records to server")
            ' One service proxy is reused for every entry in the batch, and the URL and proxy
            ' settings are read only once.
            Dim ws As New LiveLinkWebService
            Dim response As LiveLinkResponse = Nothing
            ws.Url = LiveLinkConfiguration.WebService_URL
            ws.Proxy = modLiveLink.ConfigProxy()
            Dim count As Integer = 0

            For Each item As LiveSync In liveSyncList
                Try
                    count += 1
                    setStatus("Info", $"Sending {count} of {liveSyncList.Count} client records to server")
                    'Create the live data object
                    Dim liveDataToSend As New LiveData
                    liveDataToSend.EntityID = item.EntityID
                    liveDataToSend.SyncToken = item.SyncToken
                    liveDataToSend.HeaderID = item.HeaderID
                    liveDataToSend.Type = item.Type
                    liveDataToSend.Created = item.Created

                    'Build the data to send.
                    If Not [Enum].IsDefined(GetType(LiveData.LiveDataType), liveDataToSend.Type) Then
                        'Contents are not recognized
                        modLiveLink.LogEvent(EventLogEntryType.Error, "Unknown type of data to sync: {0}", liveDataToSend.Type)
                        LiveSyncService.UpdateSynced(item.LiveSyncID.Value, LiveSyncService.SyncStatus.[Error])
                        successful = False
                        Continue For
                    End If

                    'We recognize this data...Send it.
                    Dim dataType As LiveData.LiveDataType = DirectCast([Enum].Parse(GetType(LiveData.LiveDataType), liveDataToSend.Type, True), LiveData.LiveDataType)
                    ' Type has already passed the case-sensitive IsDefined check, so the
                    ' case-insensitive Parse cannot fail on it. Only SessionCommandResponse is
                    ' sent; every other defined type falls to the Else branch and is marked Error.
                    If dataType = LiveData.LiveDataType.SessionCommandResponse Then
                        'we will send directly to LiveSuite Server
                        Dim response4BO As Brinofen.BusinessObjects.SessionCommandResponse = SessionCommandService.GetResponseByID(liveDataToSend.HeaderID)
                        ' HeaderID names the stored command response; if no response is found, the
                        ' entry is marked Error and skipped.
                        If response4BO Is Nothing Then
                            'Invalid ID.  Nothing to send.
                            LiveSyncService.UpdateSynced(item.LiveSyncID.Value, LiveSyncService.SyncStatus.Error)
                            successful = False
                            Continue For
                        End If
                        ' A new object is filled in: MachineID comes from the caller's uniqueID,
                        ' EntityID comes from the entry, and the remaining fields are copied from
                        ' the stored response.
                        liveDataToSend.CommandResponse = New Brinofen.BusinessObjects.SessionCommandResponse
                        liveDataToSend.CommandResponse.SessionCommandID = response4BO.SessionCommandId
                        liveDataToSend.CommandResponse.ResponseID = response4BO.SessionCommandResponseID.Value
                        liveDataToSend.CommandResponse.EntityID = liveDataToSend.EntityID
                        liveDataToSend.CommandResponse.MachineID = uniqueID
                        liveDataToSend.CommandResponse.Response = response4BO.Response
                        liveDataToSend.CommandResponse.ResponseDate = response4BO.DateAdded
                        liveDataToSend.CommandResponse.Status = response4BO.Status
                    Else
                        modLiveLink.LogEvent(EventLogEntryType.Error, "Unhandled type of data to sync: {0}", liveDataToSend.Type)
                        LiveSyncService.UpdateSynced(item.LiveSyncID.Value, LiveSyncService.SyncStatus.Error)
                        successful = False
                        Continue For
                    End If

                    ' The serialised LiveData bytes are compressed with Deflate using the Xceed
                    ' library. The caller's entityID is passed with the call, while the payload
                    ' keeps the entry's own EntityID.
                    response = ws.SendLiveData(uniqueID, sessionKey, entityID, RENVATEC.Utilities.mod_RENVATEC_Compression.CompressByteArray(liveDataToSend.Serialise, RENVATEC.Utilities.CompressionFormat.Xceed, Xceed.Compression.CompressionMethod.Deflated))
                    Select Case response.ResponseCode
                        Case LiveLinkResponseCode.Success
                            LiveSyncService.UpdateSynced(item.LiveSyncID.Value, LiveSyncService.SyncStatus.Success)
                        Case LiveLinkResponseCode.DatabaseException, LiveLinkResponseCode.RENVATECException
                            setStatus("Error", $"Error syncing data. Response:[{response.ResponseCode}]")
                            LiveSyncService.UpdateSynced(item.LiveSyncID.Value, LiveSyncService.SyncStatus.[Error])
                            successful = False
                        ' Any other code only reports a status; the entry's sync state is not
                        ' updated and successful keeps its current value.
                        Case Else
                            setStatus("Error", $"Invalid response:[{response.ResponseCode}]")
                    End Select
                Catch ex As Exception
                    ' An exception for one entry is reported and logged, and the loop moves on to
                    ' the next entry; that entry's sync state is left unchanged.
                    setStatus("Error", $"Exception sending: {ex.Message}")
                    modLiveLink.LogEvent(Diagnostics.EventLogEntryType.Error, "Exception occurred sending LiveSync data to server. Exception: {0}", ex.ToString())
                End Try
            Next
        Catch ex As Exception
            ' Reached when listing the entries or setting up the service fails, in which case no
            ' entry is sent.
            setStatus("Error", $"Exception attempting to send data: {ex.Message}")
            modLiveLink.LogEvent(Diagnostics.EventLogEntryType.Error, "Exception occurred getting LiveSync data to send. Exception: {0}", ex.ToString())
            successful = False
        End Try
        ' Reported after the loop or after an outer failure, but not after the early returns for
        ' an empty list.
        setStatus("Info", "Send complete.")
        Return successful
    End Function

    Public Shared Sub PurgeData()
        Try
            ' Failures are logged and swallowed, so purging never throws to the caller.
            LiveSyncService.PurgeOld(LiveLinkConfiguration.DaysBeforeObsolete)
        Catch ex As Exception
            modLiveLink.LogEvent(Diagnostics.EventLogEntryType.Error, "Exception occurred purging old LiveSync data. Exception: {0}", ex.ToString())
        End Try
    End Sub

End Class
