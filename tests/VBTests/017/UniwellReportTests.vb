Imports System.IO
Imports Brinofen.POS.Common
Imports LiveLink.VBTests.PosImports
Imports Xunit
Imports DataHelper = BRINOFEN.POS.Uniwell.Uniwell.DataHelper

Namespace Uniwell

    ''' <summary>
    ''' The Uniwell job as 056 runs it: DataHelper.ProcessReports reads the poll reports in
    ''' UniwellReportFilePath, stores them and archives each file.
    ''' </summary>
    Public Class UniwellReportTests

        ' Closing report: two major groups, a void and a discount summary line, media, two tax records,
        ' a paid-out and one clerk. The trailing "@@" line ends the file.
        Private Const Z01 As String = "@@,Z01" & vbCrLf & "85,1,3,25.50" & vbCrLf & "85,2,2,10.00" & vbCrLf & "42,1,1.50,1" & vbCrLf &
            "42,3,2.00,2" & vbCrLf & "4B,1,5,35.50" & vbCrLf & "12,1.00,0.50,0,0.25" & vbCrLf & "12,0.20,0,0,0.05" & vbCrLf & "44,1,1,5.00" & vbCrLf & "51,5,12.00,3.00" & vbCrLf & "@@" & vbCrLf
        ''' <summary>
        ''' Hourly report: the assertions below show segment 48 stored at 12:00 with 12.5 and
        ''' segment 49 at 12:15 with 4.
        ''' </summary>
        Private Const Z06 As String = "@@,Z06" & vbCrLf & "31,48,3,12.50,2" & vbCrLf & "31,49,1,4.00,1" & vbCrLf & "@@" & vbCrLf

        ''' <summary>
        ''' Writes each name/content pair into the folder, sets the report path with a trailing
        ''' separator, and runs the job for entity 42.
        ''' </summary>
        Private Shared Sub Process(database As SalesDatabase, ParamArray files() As String)
            For i As Integer = 0 To files.Length - 1 Step 2
                File.WriteAllText(Path.Combine(database.Folder, files(i)), files(i + 1))
            Next
            LiveLinkConfiguration.UniwellReportFilePath = database.Folder & Path.DirectorySeparatorChar
            DataHelper.ProcessReports(42)
        End Sub

        Private Shared Function Stored(database As SalesDatabase) As String()
            ' The stored rows as pipe-joined columns, in insertion order.
            Return database.Rows("SELECT RecordType, RecordSubType, PluCode, TransactionID, RegisterID, ClerkID, PollDate, PollAmount, PollCount, SequenceNo, ItemTax FROM tbSalesMain ORDER BY SalesMainID").
                Rows.Cast(Of DataRow)().Select(Function(row) String.Join("|", SalesDatabase.Fields(row))).ToArray()
        End Function

        <Fact>
        Public Sub ClosingAndHourlyReportsAreStoredOnceAndArchived()
            Using database As New SalesDatabase()
                Process(database, "Z01_0123045_20200301_000000.REP", Z01, "Z06_0124045_20200301_000000.REP", Z06)

                ' The store close carries the major groups' total and the tax of both records.
                Assert.Equal({
                    "Summary|Close||1|45|0|2020-03-01 00:00:00|35.5|5|0|2",
                    "Control|Void||1|45|0|2020-03-01 00:00:00|1.5|1|0|0",
                    "Control|Discount||1|45|0|2020-03-01 00:00:00|2|2|1|0",
                    "Control|Tax||1|45|0|2020-03-01 00:00:00|1.75|0|2|0",
                    "Control|Tax||1|45|0|2020-03-01 00:00:00|0.25|0|3|0",
                    "Control|PaidOut||1|45|0|2020-03-01 00:00:00|5|1|4|0",
                    "Summary|Close||1005|45|5|2020-03-01 00:00:00|0|0|0|0",
                    "Control|CashierSales|Type1|1005|45|5|2020-03-01 00:00:00|12|0|0|0",
                    "Control|CashierSales|Type2|1005|45|5|2020-03-01 00:00:00|3|0|1|0",
                    "Event|CashierClose||1005|45|5|2020-03-01 00:00:00|0|0|2|0",
                    "Summary|Close||3|45|0|2020-03-01 12:00:00|12.5|0|48|0",
                    "Summary|Close||3|45|0|2020-03-01 12:15:00|4|0|49|0"}, Stored(database))
                ' Both files leave the folder for an archive named by the current month (yyMM),
                ' not by the report's date.
                Assert.Empty(Directory.GetFiles(database.Folder, "*.REP"))
                Assert.Equal(2, Directory.GetFiles(Path.Combine(database.Folder, "Archive_bkp_" & Now.ToString("yyMM"))).Length)

                ' The same closing report polled again is already stored.
                Process(database, "Z01_0123045_20200301_000000.REP", Z01)
                ' Polling the same file again leaves the count at 12.
                Assert.Equal(12, Stored(database).Length)
            End Using
        End Sub

        <Fact>
        Public Sub AnHourlySegmentThatFailsIsTheOnlyOneLost()
            Using database As New SalesDatabase()
                ' The database refuses the first segment's row (48); the second (49) is stored alone.
                database.Execute("CREATE TABLE tbRefused (SequenceNo int NOT NULL)")
                ' For segment 48, the trigger inserts NULL into a NOT NULL column, so that row's
                ' insert fails while 49's succeeds.
                database.Execute("CREATE TRIGGER RefuseSegment ON tbSalesMain FOR INSERT AS INSERT INTO tbRefused (SequenceNo) SELECT NULL FROM inserted WHERE SequenceNo = 48")
                Process(database, "Z06_0124045_20200301_000000.REP", Z06)

                Assert.Equal({"Summary|Close||3|45|0|2020-03-01 12:15:00|4|0|49|0"}, Stored(database))
                ' The file with the failed segment goes to the month's error folder rather than
                ' the archive.
                Assert.Single(Directory.GetFiles(Path.Combine(database.Folder, "Errors_bkp_" & Now.ToString("yyMM"))))
            End Using
        End Sub

        <Fact>
        Public Sub TheLastLineOfAReportWithoutTheClosingLineIsStored()
            Using database As New SalesDatabase()
                ' Drops the closing @@ line, so the file ends on segment 49's record, which is
                ' still stored.
                Process(database, "Z06_0124045_20200301_000000.REP", Z06.Replace(vbCrLf & "@@" & vbCrLf, vbCrLf))

                Assert.Equal({"Summary|Close||3|45|0|2020-03-01 12:00:00|12.5|0|48|0",
                              "Summary|Close||3|45|0|2020-03-01 12:15:00|4|0|49|0"}, Stored(database))
            End Using
        End Sub

        <Fact>
        Public Sub AReportWhoseNameHoldsNoDateGoesToErrors()
            Using database As New SalesDatabase()
                ' The third part of the name is not a date, so nothing is stored and the file goes
                ' to the error folder.
                Process(database, "Z01_0123045_latest.REP", Z01)

                Assert.Empty(Stored(database))
                Assert.Single(Directory.GetFiles(Path.Combine(database.Folder, "Errors_bkp_" & Now.ToString("yyMM"))))
            End Using
        End Sub

    End Class

End Namespace
