' Rewrites item PLU codes in POS data sets from an XML mapping file, and pushes batches of a
' configurable data type to the LiveLink web service. PLUMap loads the mapping document into
' _pluMapXmlDoc on first use and reuses it on later calls. It reads each mapping's modifier,
' service type and replacement through GetNodeAttribute, which returns -1 for anything absent.
' SendConfigurableData checks access, pending data and the session key, applies the shared proxy
' through LoadProxy, and then runs up to _flowIterations batches. Each batch is gathered into one
' DataSet, compressed, sent, and every returned result is written back to its matching
' transaction.
Imports Microsoft.AspNet.SignalR.Client
Imports RENVATEC.Utilities
Imports Brinofen.BusinessObjects.DORLEZA
Imports Brinofen.LiveLink.Data
Imports Brinofen.LiveLink.Data.Entity
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Aloha
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.eRetailer
Imports Brinofen.POS.Compris
Imports Brinofen.POS.EasyClock
Imports Brinofen.POS.Gaap
Imports Brinofen.POS.HomeService
Imports Brinofen.POS.Icg
Imports Brinofen.POS.Micros
Imports Brinofen.POS.Octane
Imports Brinofen.POS.PAR
Imports Brinofen.POS.Panasonic
Imports Brinofen.POS.POSi
Imports Brinofen.POS.POSixml
Imports Brinofen.POS.Radiant
Imports Brinofen.POS.iPOS
Imports Brinofen.POS.Uniwell
Imports Brinofen.POS.Evralin
Imports Brinofen.POS.ZKSoftware
Imports Brinofen.POS.TimePunchImport
Imports Brinofen.POS.Obrerix
Imports Brinofen.POS.SUS
Imports Brinofen.TrafficData.AlertSystems
Imports Brinofen.POS.InTouch
Imports Brinofen.POS.NewPOSTLD
Imports Brinofen.POS.NewPOSSummary
Imports Brinofen.POS.NewPOSSOS
Imports Brinofen.POS.ARTS
Imports Brinofen.POS.MicrosoftRMS
Imports Brinofen.Services.BaseSystem.Polling
Imports Brinofen.Services.LiveLink
Imports MxClient.BusinessObjects
Imports MxClient.Services
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports Brinofen.POS.Common.Composite
Imports Brinofen.POS.NewPOSS
Imports Newtonsoft.Json.Linq
Imports MXServer.Udo
Imports Brinofen.POS.Common.Abstract
Imports Brinofen.POS.Common.LiveLinkEntity
Imports Brinofen.POS.RPOS


Partial Public Class LiveLinkCore
    Implements ILiveLinkCore

#Region "Declarations"

#End Region

    ''' <summary>
    ''' Changes ds in place. Each item row is looked up in the map, and its child nodes are tried in
    ''' document order. The first candidate that passes the modifier and service-type checks
    ''' replaces the row's PLUCodeId.
    ''' </summary>
    Private Sub PLUMap(ByRef ds As DataSet)
        Dim xTable, xRow As Integer
        Dim PluNode As XmlNode
        Dim ItemMapNode As XmlNode
        Dim ItemModifier As Integer
        Dim ItemServiceType As Integer
        Dim ItemReplacement As Integer

        Try

            ' A failed load leaves _pluMapXmlDoc as Nothing, so the next call tries the file
            ' again; this call returns with ds unchanged.
            If _pluMapXmlDoc Is Nothing Then
                Try
                    _pluMapXmlDoc = New XmlDocument
                    _pluMapXmlDoc.Load(IO.Path.Combine(Application.StartupPath, _pluMapFile))
                Catch eX As Exception
                    LogEvent("Error: Failed to read PLU Mappings from file:[" & IO.Path.Combine(Application.StartupPath, _pluMapFile) & "] - Exception: " & eX.Message, EventLogEntryType.Error, 0)
                    _pluMapXmlDoc = Nothing
                    Exit Sub
                End Try
            End If

            For xTable = 0 To ds.Tables.Count - 1
                With ds.Tables(xTable)
                    For xRow = 0 To .Rows.Count - 1
                        ' Only item rows ("I") are remapped. Header and other record types are
                        ' passed over, though PLUMap still reads the table's first row as a
                        ' header.
                        If EvalNull(.Rows(xRow).Item("RecordType")) = "I" Then
                            Try
                                'search the PLU Map for the current PLU.
                                PluNode = _pluMapXmlDoc.SelectSingleNode("plumap/plu[@value=""" & EvalNull(.Rows(xRow).Item("PLUCodeId")) & """]")
                                If Not PluNode Is Nothing Then
                                    For Each ItemMapNode In PluNode.ChildNodes
                                        ' Each of these three values is -1 when its subnode is
                                        ' missing or its attribute is not an integer.
                                        ItemModifier = GetNodeAttribute(ItemMapNode, "modifier")
                                        ItemServiceType = GetNodeAttribute(ItemMapNode, "servicetype")
                                        ItemReplacement = GetNodeAttribute(ItemMapNode, "replacement")

                                        ' A mapping without a replacement ends the search for this
                                        ' PLU, so any later candidates under the same plu node are
                                        ' never tried.
                                        If ItemReplacement = -1 Then
                                            LogEvent("Warning [PLUMap]: replacement PLU is not set for PLU=[" & EvalNull(.Rows(xRow).Item("PLUCodeId")) & "]", EventLogEntryType.Warning, 0)
                                            Exit For
                                        Else
                                            ' A mapping with a modifier applies only when the next
                                            ' row is an item whose PLUCodeId equals that modifier.
                                            ' With modifier 500, item 100 followed by item 500
                                            ' matches, but item 100 followed by item 501 does not.
                                            ' On the last row there is no next row, so every
                                            ' modifier mapping is skipped.
                                            If xRow + 1 < .Rows.Count Then
                                                ' And evaluates both sides, so the next item's
                                                ' PLUCodeId goes through CDbl even when no modifier
                                                ' is set. A non-numeric value there throws to the
                                                ' row's Catch, and no mapping is applied to that
                                                ' row.
                                                If ItemModifier >= 0 And
                                                    (EvalNull(.Rows(xRow + 1).Item("RecordType")) <> "I" OrElse
                                                     CDbl(EvalNull(.Rows(xRow + 1).Item("PLUCodeId"))) <> ItemModifier) Then
                                                    Continue For
                                                End If
                                            Else
                                                If ItemModifier >= 0 Then
                                                    Continue For
                                                End If
                                            End If

                                            ' A service-type mapping needs the table's first row
                                            ' to be a header ("H") whose non-null Flag equals the
                                            ' service type. For example, servicetype 2 applies
                                            ' only when that header's Flag is 2.
                                            If ItemServiceType >= 0 And
                                                (ds.Tables(xTable).Rows(0).Item("Flag") Is DBNull.Value OrElse
                                                    EvalNull(ds.Tables(xTable).Rows(0).Item("RecordType")) <> "H" OrElse
                                                    ds.Tables(xTable).Rows(0).Item("Flag") <> ItemServiceType) Then
                                                Continue For
                                            End If

                                            'replace the item
                                            .Rows(xRow).Item("PLUCodeId") = ItemReplacement
                                            Exit For
                                        End If
                                    Next
                                End If
                            Catch eX As Exception
                                ' A failure here affects only this row, and the loop goes on to
                                ' the next one.
                                LogEvent("Error: Failed to check for PLU mappings, Item PLU=[" & EvalNull(.Rows(xRow).Item("PLUCodeId")) & "] - Exception: " & eX.Message, EventLogEntryType.Error, 0)
                            End Try
                        End If
                    Next
                End With
            Next
        Catch eX As Exception
            LogEvent("Error: Failed to check for PLU mappings - Exception: " & eX.Message, EventLogEntryType.Error, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Returns -1 by default and takes the first attribute of the named child element, whatever
    ''' that attribute is called. A subnode like &lt;modifier x="500"/&gt; yields 500, while a
    ''' missing subnode, no attributes or a non-integer value leaves -1.
    ''' </summary>
    Private Function GetNodeAttribute(ByVal Node As XmlNode, ByVal NodeName As String) As Integer
        GetNodeAttribute = -1
        Try
            Dim ItemNode As XmlNode = Node.SelectSingleNode(NodeName)
            If Not ItemNode Is Nothing AndAlso ItemNode.Attributes.Count > 0 Then
                Return CInt(ItemNode.Attributes(0).Value)
            End If
        Catch eX As Exception

        End Try
    End Function

    ''' <summary>
    ''' The same Proxy is applied to both the web service and the SignalR connection, so both
    ''' channels go out through one route.
    ''' </summary>
    Private Sub LoadProxy(ByRef WebService As LiveLinkWebService)
        WebService.Proxy = Proxy
        SetSignalRProxy(Proxy)
    End Sub

    Private Sub SendConfigurableData()

        ' An empty SendDataType turns the whole routine off.
        If Not String.IsNullOrEmpty(LiveLinkConfiguration.SendDataType) Then
            Dim dataType As SendDataHelper.LiveLinkDataType
            Try
                ' Parsing ignores case. An unrecognised name logs a warning and nothing is sent.
                dataType = [Enum].Parse(GetType(SendDataHelper.LiveLinkDataType), LiveLinkConfiguration.SendDataType, True)
            Catch ex As Exception
                LogEvent(EventLogEntryType.Warning, "Warning: Failed to parse send data type from value ({0}). Exception: {1}", LiveLinkConfiguration.SendDataType, ex.ToString)
                Exit Sub
            End Try
            Try
                UserAccess(False)
                If Not Is_OK_To_Send() Then Exit Sub
                ' This first header check avoids taking a lease and building the web service when
                ' nothing is pending. Headers are fetched again for every batch.
                Dim headers As DataTable = SendDataHelper.GetHeaders(dataType, _flowTxInBatch)

                If headers Is Nothing OrElse headers.Rows.Count <= 0 Then
                    LogStatus("Waiting...", String.Format("No data ({0}) to send.", dataType))
                    Exit Sub
                End If


                ' The lease is taken before the session-key check, so it is obtained even when
                ' this call then exits for want of a session.
                CancelFlag = False
                GetLease(True)

                If String.IsNullOrEmpty(_sessionKey) Then
                    ' The "not yet activated" status appears only when a conditional key exists;
                    ' otherwise the routine exits silently.
                    If Not _conditionalSessionKey = "" And _sessionKey = String.Empty Then
                        LogStatus("", "Site not yet activated.")
                    End If
                    Exit Sub
                End If

                Dim posType As String = LiveLinkConfiguration.POSType

                Dim WebService As New LiveLinkWebService
                Dim successCount As Integer = 0
                WebService.Url = LiveLinkConfiguration.WebService_URL
                LoadProxy(WebService)

                LogStatus("Started", String.Format("Preparing ({0}) batches - {1} batches of {2} transactions.", dataType, _flowIterations, _flowTxInBatch))

                ' Batches stop early once GetHeaders returns no rows, so _flowIterations is an
                ' upper limit on the number of batches.
                For batch As Integer = 1 To _flowIterations
                    Dim ds As New DataSet
                    Dim resultCount As Integer = 0
                    Dim resultList As New List(Of ILiveLinkData)
                    headers = SendDataHelper.GetHeaders(dataType, _flowTxInBatch)
                    If headers Is Nothing OrElse headers.Rows.Count <= 0 Then
                        LogStatus("Waiting...", String.Format("No data ({0}) to send for batch number {1}", dataType, batch))
                        Exit For
                    End If
                    For Each hdr As DataRow In headers.Rows
                        Dim resultData = SendDataHelper.Create(dataType, hdr)
                        Application.DoEvents()
                        ' Each transaction becomes one table named by TableName. A second table
                        ' with the same name is marked DuplicateTransaction and left out, so every
                        ' table sent maps to exactly one item in resultList.
                        If ds.Tables.Contains(resultData.TableName) Then
                            LogEvent(EventLogEntryType.Error, "Error [SendData]: Duplicate ({0}) table created ({1}). Marking as error and continueing", dataType, resultData.TableName)
                            LogStatus("Error", String.Format("Duplicate ({0}) table ({1}). Skipping transaction.", dataType, resultData.TableName))
                            resultData.UpdateSynced(SendDataHelper.Synced.DuplicateTransaction)
                            Continue For
                        End If
                        ' Clone adds an empty copy of the schema, and Merge then fills it by
                        ' matching the table name. resultCount totals rows across all tables, for
                        ' example 3 transactions of 4 rows each give 12 records.
                        ds.Tables.Add(resultData.Data.Clone)
                        ds.Merge(resultData.Data)
                        resultCount += resultData.Data.Rows.Count
                        resultList.Add(resultData)
                    Next
                    ' If every header in the batch was a duplicate, nothing is sent and the loop
                    ' moves on to the next batch.
                    If ds.Tables.Count > 0 Then
                        LogStatus("Sending data...", String.Format("Batch {0}. Sending {1} transactions ({2} records).", batch, ds.Tables.Count, resultCount))
                        GetLease(True)
                        Application.DoEvents()
                        ' The first item's DataFormat labels the whole batch. The lease is renewed
                        ' just before the call, and the DataSet is sent Deflate-compressed.
                        Dim code As LiveLinkResponse = WebService.Send_POSData2(_liveLinkID, _sessionKey, resultList(0).DataFormat, CompressDataSet(ds, CompressionFormat.Compression, Xceed.Compression.CompressionMethod.Deflated), EntityID, posType)

                        Select Case code.ResponseCode
                            Case POS.Common.eRetailer.LiveLinkResponseCode.NoError 'successfuly transmitted record, reset the error count
                                _messageWaiting = code.ResponseMessageWaiting
                                ' With no result tables, transaction states cannot be updated, so
                                ' communications back off and all remaining batches are abandoned.
                                If code.ResponseData Is Nothing Then
                                    LogStatus("Error ...", "No results were returned")
                                    BackOffCommunications(False, -1)
                                    Exit For
                                End If
                                ' A count mismatch, such as 10 tables sent and 9 results returned,
                                ' only warns and backs off. The results that did arrive are still
                                ' applied.
                                If code.ResponseData.Tables(resultList(0).ResultDataFormat).Rows.Count <> ds.Tables.Count Then
                                    LogStatus("Warning...", "Response count differs from transactions sent")
                                    BackOffCommunications(False, -1)
                                End If
                                For Each result As DataRow In code.ResponseData.Tables(resultList(0).ResultDataFormat).Rows
                                    ' Results are matched back to sent items through
                                    ' CompareResultList. A result with no matching item is logged
                                    ' and skipped, and it does not count as a successful
                                    ' communication.
                                    Dim item As ILiveLinkData = SendDataHelper.CompareResultList(resultList, result)
                                    If item Is Nothing Then
                                        LogStatus("Warning...", String.Format("Failed to match result to transaction ({0}). TransactionID: {1}", dataType, result("TransactionID")))
                                    Else
                                        ' Every matched result is marked synced, except
                                        ' Unsynced, which stays unsynced. Only Sync adds to
                                        ' successCount.
                                        If result("Result") <> LiveLinkTransactionResponseCode.Unsynced Then item.UpdateSynced()
                                        ' Select Case True runs the first branch whose comparison
                                        ' is true. Result codes not listed here only get the
                                        ' synced update above.
                                        Select Case True
                                            Case result("Result") = LiveLinkTransactionResponseCode.Unsynced
                                                LogStatus("", String.Format("Warning: Transaction [{0}] remains unsynced.", item.TransactionID))
                                            Case result("Result") = LiveLinkTransactionResponseCode.DataError
                                                LogStatus("", String.Format("Warning: Transaction [{0}] is invalid.", item.TransactionID))
                                            Case result("Result") = LiveLinkTransactionResponseCode.WrongEntity
                                                LogStatus("", String.Format("Warning: Transaction [{0}] is for the wrong store.", item.TransactionID))
                                            Case result("Result") = LiveLinkTransactionResponseCode.Sync
                                                successCount += 1
                                        End Select
                                        ' Called once for each matched result, not once per batch.
                                        SuccessfulCommunications()
                                    End If
                                Next
                                code = Nothing
                            Case Else
                                ' Any response code other than NoError goes to ProcessResponse,
                                ' and the remaining batches are not sent.
                                ProcessResponse(code, True)
                                Exit For
                        End Select
                    End If
                Next
                ' successCount counts only results returned as Sync across all batches, so a run
                ' where every transaction was rejected reports no success figure.
                If successCount > 0 Then
                    LogStatus("Waiting...", String.Format("Transmission complete ({0}) - {1} successful transactions.", dataType, successCount))
                Else
                    LogStatus("Waiting...", String.Format("Transmission complete ({0})", dataType))
                End If
            Catch ex As Exception
                LogEvent(EventLogEntryType.Error, "Error [SendData]: Occurred sending data ({0}) to server. Exception: {1}", dataType, ex.ToString)
                LogStatus("Error", ex.Message)
                BackOffCommunications(True, -1)
            End Try
        End If
    End Sub



End Class
