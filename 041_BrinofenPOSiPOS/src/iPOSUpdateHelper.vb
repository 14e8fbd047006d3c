' Turns a remote update request into a fetch, apply and optional rebuild sequence, logging every
' failure and returning False instead of throwing. The string overload parses the command name
' into the enum and hands off to the typed overload. The typed overload picks a handler, calls
' GetUpdate before ApplyUpdate, and asks for a rebuild only when the handler requests one. The
' remaining helpers format dates, strings and booleans as literal text for query statements.
Imports Brinofen.POS.Common

Public Class iPOSUpdateHelper
    Private Const nullValue As String = "NULL"

    Public Enum UpdateType
        iPOSProductUpdate
        iPOSStaffUpdate
    End Enum

    Public Shared Function ProcessUpdate(ByVal updateCommand As String, ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityId As Integer) As Boolean
        Try
            ' Parsing ignores case, so "iposstaffupdate" matches. An unknown name throws and ends
            ' in the Catch. A numeric string such as "7" parses to an undefined value and is
            ' rejected later as not handled.
            Dim updateKind As UpdateType = CType([Enum].Parse(GetType(UpdateType), updateCommand, True), UpdateType)
            Return ProcessUpdate(updateKind, uniqueId, sessionKey, entityId)
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Error: Exception occurred processing remote iPOS update command ({0}). Exception: {1}", updateCommand, ex.ToString)
            Return False
        End Try
    End Function

    Public Shared Function ProcessUpdate(ByVal type As UpdateType, ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityId As Integer) As Boolean
        Try
            'Create the update class to handle the action required...
            Dim iPOSUpdate As IiPOSUpdate = Nothing
            Select Case type
                Case UpdateType.iPOSStaffUpdate
                    iPOSUpdate = New iPOSStaff
                Case UpdateType.iPOSProductUpdate
                    iPOSUpdate = New iPOSProduct
            End Select

            ' Nothing here means no case matched, for example an undefined numeric value from the
            ' string overload.
            If iPOSUpdate Is Nothing Then
                LogEvent(EventLogEntryType.Error, "Error: iPOS update type ({0}) not handled.", type)
                Return False
            End If

            'Get the update data...
            If Not iPOSUpdate.GetUpdate(uniqueId, sessionKey, entityId) Then
                LogEvent(EventLogEntryType.Error, "Error: Failed to get iPOS update of type ({0}).", type)
                Return False
            End If

            'Now apply the update...
            If Not iPOSUpdate.ApplyUpdate() Then
                LogEvent(EventLogEntryType.Error, "Error: Failed to apply iPOS update of type ({0}).", type)
                Return False
            End If

            'Re-generate the data rebuild for the bolt-ons...
            If iPOSUpdate.RunRebuild Then
                RebuildData()
            End If

            LogEvent(EventLogEntryType.Information, "iPOS update succeeded of type ({0})", type)

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Error: Exception occurred processing iPOS update command ({0}). Exception: {1}", type, ex.ToString)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' The browser is started on the configured rebuild URL and is not waited on. Dispose frees
    ''' only this handle and leaves the process running. Errors are logged but not rethrown, so the
    ''' caller still reports success.
    ''' </summary>
    Friend Shared Sub RebuildData()
        LogEvent(EventLogEntryType.Information, "iPOS running rebuild command to apply update")
        Try
            Dim myProcess As New Process
            With myProcess
                .StartInfo.FileName = "IExplore"
                .StartInfo.Arguments = LiveLinkConfiguration.iPOSRebuildURL
                .StartInfo.UseShellExecute = True
                .StartInfo.CreateNoWindow = True
                .StartInfo.RedirectStandardOutput = False

                .Start()
                .Dispose()
            End With
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Error: Exception occurred re-building iPOS data after update. Exception: {0}", ex.ToString)
        End Try
    End Sub

    Friend Shared Function AccessEncode(ByVal value As Date) As String
        ' For a Date, comparing with Nothing tests for Date.MinValue, so a default date encodes as
        ' NULL.
        If value = Nothing Then
            Return nullValue
        End If
        ' The invariant culture is passed, so the date text is always month-first.
        Return String.Format(System.Globalization.CultureInfo.InvariantCulture, "#{0:MM/dd/yyyy HH:mm:ss}#", value)
    End Function

    Friend Shared Function AccessEncode(ByVal value As String) As String
        If String.IsNullOrEmpty(value) Then
            Return nullValue
        End If
        ' Quotes are doubled, so "it's" becomes 'it''s'. CRLF is first collapsed to LF and every
        ' LF is then expanded, so both endings come out as a single CRLF.
        Return String.Format("'{0}'", value.Replace("'", "''")).Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
    End Function

    Friend Shared Function GetBooleanValue(ByVal value As Boolean) As String
        ' Boolean formatting gives True or False, which is quoted as 'True' only when this setting
        ' is enabled.
        If LiveLinkConfiguration.iPOSSQLDataAccessEnabled = True Then
            Return String.Format("'{0}'", value)
        Else
            Return String.Format("{0}", value)
        End If
    End Function
End Class
