' Runs the IXVEVIK update pass. Update opens one shared SQL connection and builds a fixed list of
' updaters. For each one it loads pending rows with GetData and uploads them through SendUpdate.
' Only after every upload for that updater succeeds does it call SaveResult, which comes back to
' UpdateResult to delete or flag the sent rows. SqlCommand_List and SqlExecute both use the shared
' connection, so they work only between OpenConnection and CloseConnection, which Update calls at
' its start and in its Finally.
Imports System.Data.SqlClient
Imports Brinofen.POS.Common
Imports RENVATEC.Utilities

Namespace MxCompris.Updates

Public Class Helper
    Private Const _updateDataSetName As String = "DataImport"

    Public Enum UpdateOperation
        A
        U
        D
    End Enum

    ''' <summary>
    ''' Shared by every call in the process; it is created on first open and reset to Nothing on
    ''' close, so the next OpenConnection builds a fresh one.
    ''' </summary>
    Private Shared _sqlConnection As SqlConnection

    ''' <summary>
    ''' An instance property over the shared field; it returns Nothing outside an Update pass.
    ''' </summary>
    Public ReadOnly Property Connection() As SqlConnection
        Get
            Return _sqlConnection
        End Get
    End Property

    Private Shared Sub OpenConnection()
        If _sqlConnection Is Nothing Then
            _sqlConnection = New SqlConnection(LiveLinkConfiguration.ComprisIXVEVIKConnectionString)
        End If
        ' Creates the connection only when none exists, then opens it with the IXVEVIK connection
        ' string.
        _sqlConnection.Open()
    End Sub

    Private Shared Sub CloseConnection()
        If Not _sqlConnection Is Nothing Then
            _sqlConnection.Close()
            _sqlConnection = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns False when no row was affected, which UpdateResult treats as a failed delete or
    ''' update; SQL exceptions are not caught here and reach the caller.
    ''' </summary>
    Public Shared Function SqlExecute(ByVal sql As String) As Boolean
        Dim command As New SqlCommand(sql, _sqlConnection)
        If command.ExecuteNonQuery <= 0 Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Fills a new DataSet with the query results under tableName and hands it back through data;
    ''' the function name doubles as the result flag, cleared by either Catch. data is assigned
    ''' whenever the DataSet was created, so after a failed Fill the caller may still receive a
    ''' partly filled set; if creation never happened, data keeps its old value.
    ''' </summary>
    Public Shared Function SqlCommand_List(ByVal sql As String, ByVal tableName As String, ByRef sqlErr As String, ByRef data As DataSet) As Boolean
        Dim adapter As SqlDataAdapter = Nothing
        Dim resultSet As DataSet = Nothing

        SqlCommand_List = True

        Try
            Dim command As New SqlCommand(sql, _sqlConnection)
            ' The timeout is in seconds, so 1200 allows twenty minutes.
            command.CommandTimeout = 1200
            adapter = New SqlDataAdapter(command)
            resultSet = New DataSet("DataSetName")
            ' AddWithKey also loads primary key information into the table schema.
            adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adapter.Fill(resultSet, tableName)
        Catch ex As SqlException
            SqlCommand_List = False
            sqlErr = ex.ToString
            LogEvent(EventLogEntryType.Error, "SqlException: [SqlCommand_List] - {0}", ex.ToString)
        Catch ex As Exception
            SqlCommand_List = False
            sqlErr = ex.ToString
            LogEvent(EventLogEntryType.Error, "SqlException: [SqlCommand_List] - {0}", ex.ToString)
        Finally
            If Not resultSet Is Nothing Then
                data = resultSet
                resultSet = Nothing
            End If
            If Not adapter Is Nothing Then adapter.Dispose()
        End Try

        Return SqlCommand_List
    End Function

    ''' <summary>
    ''' Walks every row of the first table and, depending on the sync type setting, either deletes
    ''' the row from resultTable or sets its update_status to the numeric status, matching on
    ''' resultField. For example, table employee_labor_xml, field uid and a row with uid 17 give
    ''' "delete from employee_labor_xml where uid=17" under sync type 1. A statement that affects
    ''' nothing makes the result False, but the loop goes on; no data at all counts as success.
    ''' </summary>
    Public Shared Function UpdateResult(ByVal data As DataSet, ByVal resultTable As String, ByVal resultField As String, ByVal status As UpdateStatus) As Boolean
        Dim sql As String = String.Empty
        Dim success As Boolean = True
        If data Is Nothing OrElse data.Tables.Count <= 0 Then
            Return True
        End If

        For Each row As DataRow In data.Tables(0).Rows
            Dim entryID As Integer = MxDataUtility.IntegerValue(row(resultField), 0)

            Select Case LiveLinkConfiguration.ComprisIXVEVIKUpdatesSyncType
                Case 1
                    LogEvent(EventLogEntryType.Information, "Deleting record:({0}) from table:({1}). Send status:({2})", entryID, resultTable, status)
                    If Not SqlExecute(String.Format("delete from {0} where {1}={2}", resultTable, resultField, entryID)) Then
                        LogEvent(EventLogEntryType.Error, "(IXVEVIK) Failed to delete any rows in table {0}", resultTable)
                        success = False
                        Continue For
                    End If

                Case Else
                    If Not SqlExecute(String.Format("update {0} set update_status={1} where {2}={3}", resultTable, CInt(status), resultField, entryID)) Then
                        LogEvent(EventLogEntryType.Error, "(IXVEVIK) Failed to update any rows in table {0}", resultTable)
                        success = False
                        Continue For
                    End If
            End Select
        Next

        Return success
    End Function

    ''' <summary>
    ''' Returns True without any work when updates are disabled. Inside the loop, a failed GetData
    ''' or a failed upload is only reported through statusUpdater, and the loop moves on, leaving
    ''' that updater's rows pending; only exceptions make the result False.
    ''' </summary>
    Public Shared Function Update(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityId As Integer, ByRef statusUpdater As StatusUpdate) As Boolean
        If Not LiveLinkConfiguration.ComprisIXVEVIKUpdatesEnabled Then
            Return True
        End If

        Dim success As Boolean = True

        Try
            If Not statusUpdater Is Nothing Then statusUpdater("Retrieving IXVEVIK updates")

            Dim ixveVikUpdates As New List(Of IDataUpdate)

            OpenConnection()

            ixveVikUpdates.Add(CreateUpdater(UpdateType.Employee, entityId))
            ixveVikUpdates.Add(CreateUpdater(UpdateType.SalesItem, entityId))
            ixveVikUpdates.Add(CreateUpdater(UpdateType.SalesItemDepartment, entityId))
            ixveVikUpdates.Add(CreateUpdater(UpdateType.InventoryItem, entityId))
            ixveVikUpdates.Add(CreateUpdater(UpdateType.InventoryItemGroup, entityId))
            ixveVikUpdates.Add(CreateUpdater(UpdateType.InventoryItemSubGroup, entityId))

            ' The loop variable is typed Object, so GetData, ItemCount, Type, Data and SaveResult
            ' are resolved by late binding on each updater's own members.
            For Each updater As Object In ixveVikUpdates
                Try
                    If updater Is Nothing Then Continue For

                    If Not updater.GetData Then
                        If Not statusUpdater Is Nothing Then statusUpdater(String.Format("Error retrieving '{0}' updates", updater.Type))
                        Continue For
                    End If

                    ' An empty result also skips SaveResult, since there is nothing to flag.
                    If updater.ItemCount <= 0 Then Continue For

                    If Not statusUpdater Is Nothing Then statusUpdater(String.Format("Sending {0} updates ({1})", updater.ItemCount, updater.Type))

                    ' With the department-category option, a SalesItemDepartment updater sends
                    ' three datasets in order (department, category, group); a failure in any of
                    ' them stops the rest and skips SaveResult.
                    If LiveLinkConfiguration.ComprisIXVEVIKUpdatesUseDepartmentCategory AndAlso TypeOf updater Is SalesItemDepartment Then
                        If Not SendUpdate(uniqueId, sessionKey, entityId, DirectCast(updater, SalesItemDepartment).Type, DirectCast(updater, SalesItemDepartment).Data) Then
                            If Not statusUpdater Is Nothing Then statusUpdater(String.Format("Error sending update ({0})", DirectCast(updater, SalesItemDepartment).Type))
                            Continue For
                        End If

                        If Not SendUpdate(uniqueId, sessionKey, entityId, DirectCast(updater, SalesItemDepartment).CategoryType, DirectCast(updater, SalesItemDepartment).CategoryData) Then
                            If Not statusUpdater Is Nothing Then statusUpdater(String.Format("Error sending update ({0})", DirectCast(updater, SalesItemDepartment).CategoryType))
                            Continue For
                        End If

                        If Not SendUpdate(uniqueId, sessionKey, entityId, DirectCast(updater, SalesItemDepartment).GroupType, DirectCast(updater, SalesItemDepartment).GroupData) Then
                            If Not statusUpdater Is Nothing Then statusUpdater(String.Format("Error sending update ({0})", DirectCast(updater, SalesItemDepartment).GroupType))
                            Continue For
                        End If

                    ElseIf Not SendUpdate(uniqueId, sessionKey, entityId, updater.Type, updater.Data) Then
                        If Not statusUpdater Is Nothing Then statusUpdater(String.Format("Error sending update ({0})", updater.Type))
                        Continue For
                    End If

                    ' Reached only after every upload for this updater succeeded, so rows are
                    ' flagged or deleted only once the server has accepted them.
                    updater.SaveResult(UpdateStatus.Success)

                Catch ex As Exception
                    LogEvent(EventLogEntryType.Error, "(IXVEVIK) Data Update: Exception occurred processing updates. Exception: {0}", ex.ToString)
                    success = False
                End Try
            Next

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "(IXVEVIK) Data Update: Exception occurred creating data updates. Exception: {0}", ex.ToString)
            success = False
        Finally
            If Not statusUpdater Is Nothing Then statusUpdater("IXVEVIK update completed")
            ' Closing in Finally releases the shared connection even when building the list
            ' throws.
            CloseConnection()
        End Try

        Return success
    End Function

    ''' <summary>
    ''' Returns Nothing for any type not listed, and Update skips Nothing entries.
    ''' </summary>
    Private Shared Function CreateUpdater(ByVal type As UpdateType, ByVal entityID As Long) As IDataUpdate
        Dim newUpdateType As IDataUpdate = Nothing

        Select Case type
            Case UpdateType.Employee
                newUpdateType = New EmployeeDetail(entityID)
            Case UpdateType.SalesItem
                newUpdateType = New SalesItem(entityID)
            Case UpdateType.SalesItemDepartment
                newUpdateType = New SalesItemDepartment(entityID)
            Case UpdateType.InventoryItem
                newUpdateType = New InventoryItem(entityID)
            Case UpdateType.InventoryItemGroup
                newUpdateType = New InventoryItemGroup(entityID)
            Case UpdateType.InventoryItemSubGroup
                newUpdateType = New InventoryItemSubGroup(entityID)
        End Select

        Return newUpdateType
    End Function

    ''' <summary>
    ''' Treats missing data or an empty first table as nothing to send and returns True. Otherwise
    ''' it renames the DataSet to "DataImport" and maps every column to an XML attribute, which
    ''' changes the caller's DataSet. It then compresses the set and calls ImportDataSet; no
    ''' response or a non-Success code is logged and returns False.
    ''' </summary>
    Private Shared Function SendUpdate(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityId As Integer, ByVal type As UpdateType, ByVal data As DataSet) As Boolean
        If data Is Nothing OrElse data.Tables(0).Rows.Count <= 0 Then Return True

        Dim retailer As New LiveLinkWebService
        Dim result As eRetailer.LiveLinkResponse = Nothing
        retailer.Url = LiveLinkConfiguration.WebService_URL
        retailer.Proxy = modLiveLink.ConfigProxy()
        data.DataSetName = _updateDataSetName

        For Each column As DataColumn In data.Tables(0).Columns
            ' Attribute mapping makes each row serialize as one element with its column values as
            ' attributes instead of child elements.
            column.ColumnMapping = MappingType.Attribute
        Next

        result = retailer.ImportDataSet(uniqueId, sessionKey, entityId, LiveLinkConfiguration.POSType, MapUpdateType(type), eRetailer.DataImportFileType.DataSet, mod_RENVATEC_Compression.CompressDataSet(data, CompressionFormat.Xceed, Xceed.Compression.CompressionMethod.Deflated))
        If (result Is Nothing) Then
            LogEvent(EventLogEntryType.Error, "(IXVEVIK) Failed to send '{0}' update data to server", type)
            Return False
        End If

        If result.ResponseCode <> eRetailer.LiveLinkResponseCode.Success Then
            LogEvent(EventLogEntryType.Error, "(IXVEVIK) Received failure response from server for '{0}' update. Response Code: {1}", type, result.ResponseCode)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Unlisted types map to Nothing, the enum's zero value.
    ''' </summary>
    Private Shared Function MapUpdateType(ByVal type As UpdateType) As eRetailer.DataImportType
        Select Case type
            Case UpdateType.Employee
                Return eRetailer.DataImportType.IXVEVIKEmployeeLabor
            Case UpdateType.SalesItem
                Return eRetailer.DataImportType.IXVEVIKSalesItem
            Case UpdateType.SalesItemGroup
                Return eRetailer.DataImportType.IXVEVIKSalesItemGroup
            Case UpdateType.SalesItemDepartment
                Return eRetailer.DataImportType.IXVEVIKSalesItemDepartment
            Case UpdateType.SalesItemCategory
                Return eRetailer.DataImportType.IXVEVIKSalesItemCategory
            Case UpdateType.InventoryItem
                Return eRetailer.DataImportType.IXVEVIKInventoryItem
            Case UpdateType.InventoryItemGroup
                Return eRetailer.DataImportType.IXVEVIKInventoryItemGroup
            Case UpdateType.InventoryItemSubGroup
                Return eRetailer.DataImportType.IXVEVIKInventoryItemSubGroup
            Case Else
                Return Nothing
        End Select
    End Function
End Class
End Namespace
