Imports System.IO
Imports Brinofen.POS.Common
Imports Brinofen.POS.SpeedOfService
Imports LiveLink.VBTests.PosImports
Imports Xunit

Namespace ServiceReports

    ''' <summary>
    ''' The speed of service job as 056 runs it: ServiceReport.GetServiceTimes starts cscript (the
    ''' stubs/cscript stand-in on PATH) on the configured script and stores what it prints.
    ''' </summary>
    Public Class ServiceReportTests

        ''' <summary>
        ''' Writes a script that echoes the given output and points the report settings at it. The
        ''' stubs folder is put at the front of PATH only if it is not already there, so repeated
        ''' runs do not add it again. The result for entity 42 is returned.
        ''' </summary>
        Private Shared Function Run(database As SalesDatabase, scriptOutput As String) As Boolean
            ' The script is a single echo line ending in LF.
            File.WriteAllText(Path.Combine(database.Folder, "Dashboard.vbs"), "echo '" & scriptOutput & "'" & vbLf)
            LiveLinkConfiguration.ServiceReportPath = database.Folder
            LiveLinkConfiguration.ServiceReportScript = "Dashboard.vbs"
            Dim stubs As String = Path.Combine(SalesDatabase.RepositoryRoot(), "stubs", "cscript")
            If Not Environment.GetEnvironmentVariable("PATH").StartsWith(stubs) Then
                Environment.SetEnvironmentVariable("PATH", stubs & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
            End If
            Return ServiceReport.GetServiceTimes(42)
        End Function

        <Fact>
        Public Sub EachReportIsStoredAsHeaderAndAverageUnderTheNextVersion()
            Using database As New SalesDatabase()
                ' Two runs with different output, so the second report is stored under the next
                ' version.
                Assert.True(Run(database, "14/12/2026 10:30:00,123.45"))
                Assert.True(Run(database, "14/12/2026 10:45:00,98.5"))

                Dim rows = database.Rows("SELECT RecordType, RecordSubType, EntityID, TransactionID, TransactionVersion, PollAmount FROM tbSalesMain ORDER BY SalesMainID")
                Assert.Equal(4, rows.Rows.Count)
                ' Both runs share TransactionID 1000000000000, while TransactionVersion goes 0
                ' then 1; Fields gives the amounts as 123.45 and 98.5.
                Assert.Equal({"H", "", "42", "1000000000000", "0", "0"}, SalesDatabase.Fields(rows.Rows(0)))
                Assert.Equal({"C", "AverageServiceTime", "42", "1000000000000", "0", "123.45"}, SalesDatabase.Fields(rows.Rows(1)))
                Assert.Equal({"H", "", "42", "1000000000000", "1", "0"}, SalesDatabase.Fields(rows.Rows(2)))
                Assert.Equal({"C", "AverageServiceTime", "42", "1000000000000", "1", "98.5"}, SalesDatabase.Fields(rows.Rows(3)))
            End Using
        End Sub

        <Fact>
        Public Sub OutputWithoutBothFieldsIsRejectedAndNothingStored()
            Using database As New SalesDatabase()
                ' Output with a date but no average after a comma makes the run return False, and
                ' no row is written.
                Assert.False(Run(database, "14/12/2026 10:30:00"))
                Assert.Equal(0, database.Rows("SELECT * FROM tbSalesMain").Rows.Count)
            End Using
        End Sub


    End Class

End Namespace
