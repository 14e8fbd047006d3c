Imports Brinofen.LiveLink.Data
Imports LiveLink.VBTests.PosImports
Imports Xunit

Namespace LiveLinkData

    ''' <summary>
    ''' The sends of 046 as 056 runs them (SendConfigurableData, SendLiveSync) on a fresh local
    ''' database of the SQL Server stand-in.
    ''' </summary>
    Public Class LiveLinkDataTests

        Private Shared Function ResultRow(transactionId As Long, pollDate As String, registerId As Integer, version As Integer, code As Integer) As DataRow
            Dim table As New DataTable("SummaryResultsData")
            For Each column As String In {"SalesMainID", "TransactionID", "PollDate", "RegisterID", "TransactionVersion", "Result"}
                table.Columns.Add(column)
            Next
            Return table.Rows.Add(0, transactionId, pollDate, registerId, version, code)
        End Function

        <Fact>
        Public Sub UnsentSummaryIsPreparedWithOneTokenAndMarkedWithTheServersResult()
            Using database As New SalesDatabase()
                database.Execute("INSERT INTO tbSalesMain (RecordType, TransactionID, TransactionVersion, PollDate, RegisterID, PollAmount, Synced, DateAdded) VALUES ('Summary', 501, 0, '2026-12-14 10:00:00', 2, 30, 0, '2026-12-14 10:05:00')")
                database.Execute("INSERT INTO tbSalesMain (RecordType, TransactionID, TransactionVersion, PollDate, RegisterID, PollAmount, Synced, DateAdded) VALUES ('Item', 501, 0, '2026-12-14 10:00:00', 2, 10, 0, '2026-12-14 10:05:00')")
                database.Execute("INSERT INTO tbSalesMain (RecordType, TransactionID, TransactionVersion, PollDate, RegisterID, PollAmount, Synced, DateAdded) VALUES ('Item', 501, 0, '2026-12-14 10:00:00', 2, 20, 0, '2026-12-14 10:05:00')")
                database.Execute("INSERT INTO tbSalesMain (RecordType, TransactionID, TransactionVersion, PollDate, RegisterID, PollAmount, Synced, DateAdded) VALUES ('Summary', 502, 0, '2026-12-14 11:00:00', 2, 40, 1, '2026-12-14 11:05:00')")

                Dim headers As DataTable = SendDataHelper.GetHeaders(SendDataHelper.LiveLinkDataType.SummaryBasic, 10)
                Assert.Equal(1, headers.Rows.Count)
                Dim item As ILiveLinkData = SendDataHelper.Create(SendDataHelper.LiveLinkDataType.SummaryBasic, headers.Rows(0))

                Assert.Equal("summary-" & headers.Rows(0)("SalesMainID").ToString(), item.TableName)
                Assert.Equal({"Summary", "Item", "Item"}, item.Data.Rows.Cast(Of DataRow).Select(Function(r) r("RecordType").ToString()).ToArray())
                Assert.Equal(1, database.Rows("SELECT DISTINCT SyncToken FROM tbSalesMain WHERE TransactionID=501 AND SyncToken IS NOT NULL").Rows.Count)

                Dim items As New List(Of ILiveLinkData) From {item}
                Assert.Null(SendDataHelper.CompareResultList(items, ResultRow(501, "2026-12-14 10:00:00", 3, 0, 1)))
                Assert.Same(item, SendDataHelper.CompareResultList(items, ResultRow(501, "2026-12-14 10:00:00", 2, 0, 1)))
                item.UpdateSynced()

                Assert.Equal({"1", "1", "1", "1"}, database.Rows("SELECT Synced FROM tbSalesMain ORDER BY SalesMainID").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()).ToArray())
            End Using
        End Sub

        <Fact>
        Public Sub SummaryAddedWithMillisecondsIsLoadedAndMarkedSynced()
            Using database As New SalesDatabase()
                database.Execute("INSERT INTO tbSalesMain (RecordType, TransactionID, TransactionVersion, PollDate, RegisterID, PollAmount, Synced, DateAdded) VALUES ('Summary', 501, 0, '2026-12-14 10:00:00', 2, 30, 0, '2026-12-14 10:05:00.250')")
                database.Execute("INSERT INTO tbSalesMain (RecordType, TransactionID, TransactionVersion, PollDate, RegisterID, PollAmount, Synced, DateAdded) VALUES ('Item', 501, 0, '2026-12-14 10:00:00', 2, 30, 0, '2026-12-14 10:05:00.250')")

                Dim headers As DataTable = SendDataHelper.GetHeaders(SendDataHelper.LiveLinkDataType.SummaryWithDateAdded, 10)
                Dim item As ILiveLinkData = SendDataHelper.Create(SendDataHelper.LiveLinkDataType.SummaryWithDateAdded, headers.Rows(0))
                Assert.Equal({"Summary", "Item"}, item.Data.Rows.Cast(Of DataRow).Select(Function(r) r("RecordType").ToString()).ToArray())

                item.UpdateSynced(SendDataHelper.Synced.Success)
                Assert.Equal({"1", "1"}, database.Rows("SELECT Synced FROM tbSalesMain ORDER BY SalesMainID").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()).ToArray())
            End Using
        End Sub

        <Fact>
        Public Sub AlertStampedOnAnEarlierPassKeepsItsTokenAndIsMatchedBySalesMainID()
            Using database As New SalesDatabase()
                database.Execute("INSERT INTO tbSalesMain (RecordType, RecordSubType, TransactionID, PollDate, Synced, SyncToken, DateAdded) VALUES ('Alert', 'Door', 7, '2026-12-14 09:00:00', 0, 'earlier-token', '2026-12-14 09:00:00')")

                Dim headers As DataTable = SendDataHelper.GetHeaders(SendDataHelper.LiveLinkDataType.Alert, 10)
                Dim item As ILiveLinkData = SendDataHelper.Create(SendDataHelper.LiveLinkDataType.Alert, headers.Rows(0))
                Assert.Equal("earlier-token", item.Data.Rows(0)("SyncToken").ToString())

                Dim result As DataRow = ResultRow(7, "", 0, 0, 3)
                result("SalesMainID") = headers.Rows(0)("SalesMainID")
                Assert.Same(item, SendDataHelper.CompareResultList(New List(Of ILiveLinkData) From {item}, result))
                item.UpdateSynced()
                Assert.Equal("3", database.Rows("SELECT Synced FROM tbSalesMain").Rows(0)(0).ToString())
            End Using
        End Sub

        <Fact>
        Public Sub LiveSyncMarksAMissingResponseAndAnUnknownTypeAsErrorAndLeavesAResponseTheLicenceStopsUnsynced()
            Using database As New SalesDatabase(), central As New StandIn("eRetailer", """" & IO.Path.Combine(database.Folder, "eRetailer.log") & """")
                Brinofen.POS.Common.LiveLinkConfiguration.WebService_URL = String.Format("http://127.0.0.1:{0}/eRetailer.asmx", central.Port)
                Brinofen.Data.LiveLink.LiveLinkFactory.RegisterRepositories()
                database.Execute("INSERT INTO tbSessionCommandResponse (SessionCommandID, EntityID, ResponseID, Response, Status, DateAdded) VALUES (12, 42, 3, 'done', 1, '2026-12-14 10:00:00')")
                database.Execute("INSERT INTO tbLiveSync (EntityID, Type, HeaderID, Created, Synced) VALUES (42, 'SessionCommandResponse', 99, '2026-12-14 10:00:00', 0)")
                database.Execute("INSERT INTO tbLiveSync (EntityID, Type, HeaderID, Created, Synced) VALUES (42, 'SessionCommandResponse', 1, '2026-12-14 10:00:00', 0)")
                database.Execute("INSERT INTO tbLiveSync (EntityID, Type, HeaderID, Created, Synced) VALUES (42, 'Bogus', 1, '2026-12-14 10:00:00', 0)")
                Dim statuses As New List(Of String)

                Dim sent As Boolean = LiveSyncDataSend.SendLiveSync("machine-1", "session", 42, Sub(status, message) statuses.Add(status & ": " & message))

                Assert.False(sent)
                Assert.Equal({"2", "0", "2"}, database.Rows("SELECT Synced FROM tbLiveSync ORDER BY LiveSyncID").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()).ToArray())
                Assert.Contains(statuses, Function(s) s.StartsWith("Error: Exception sending") AndAlso s.Contains("license key"))
            End Using
        End Sub

    End Class

End Namespace
