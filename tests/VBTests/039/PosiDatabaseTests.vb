Imports System.Data.Odbc
Imports System.IO
Imports BRINOFEN.POS.POSI
Imports LiveLink.VBTests.PosImports
Imports Xunit

Namespace Posi

    ''' <summary>
    ''' The POSI job as 056 runs it: POSIConfiguration holds a PosiDatabase on the local database that
    ''' imports the check headers and items of the POSI database, here a SQLite file read through
    ''' unixODBC with the SQLite ODBC driver.
    ''' </summary>
    Public Class PosiDatabaseTests

        ''' <summary>
        ''' Checks are written into a SQLite file through ODBC as CHKHDR and CHKITEMS rows.
        ''' PosiDatabase imports them through a new POSIConfiguration each run, and the test reads
        ''' them back from tbSalesMain. The second run, after one more check is added, must import
        ''' only that check's rows.
        ''' </summary>
        Private Shared Function PosiFile(database As SalesDatabase) As String
            Dim odbc As String = "Driver=/usr/lib/x86_64-linux-gnu/odbc/libsqlite3odbc.so;Database=" & Path.Combine(database.Folder, "posi.db")
            ' IF NOT EXISTS lets PosiFile be called on a file that already has the tables without
            ' losing their rows.
            PosiSql(odbc, "CREATE TABLE IF NOT EXISTS CHKHDR (SEQ_NUM INTEGER, CHECK_NUM INTEGER, DATE TIMESTAMP, AMOUNT NUMERIC)")
            PosiSql(odbc, "CREATE TABLE IF NOT EXISTS CHKITEMS (SEQ_NUM INTEGER, CHECK_NUM INTEGER, DATE TIMESTAMP, ITEM_NUM INTEGER, NUM_SOLD NUMERIC)")
            Return odbc
        End Function

        Private Shared Sub PosiSql(odbc As String, sql As String)
            ' Each statement opens and closes its own connection.
            Using connection As New OdbcConnection(odbc)
                connection.Open()
                Using command As New OdbcCommand(sql, connection)
                    command.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        Private Shared Function Import(database As SalesDatabase, odbc As String) As Integer
            Dim configuration As New POSIConfiguration()
            configuration.ImportDatabase = New PosiDatabase(database.ConnectionString)
            configuration.ImportDatabase.Import(odbc)
            ' A new configuration is made each time, so ImportedCount covers this run only. The
            ' first run's 5 is two headers and three items; the second run's 2 is one header and
            ' one item.
            Return configuration.ImportedCount
        End Function

        <Fact>
        Public Sub ChecksAreStoredAsHeadersWithTheirItemsAndANewRunTakesOnlyNewChecks()
            Using database As New SalesDatabase()
                database.Execute("INSERT INTO tbStoreInfo (StoreID, RegisterID) VALUES (7, 1)")
                Dim odbc As String = PosiFile(database)
                PosiSql(odbc, "INSERT INTO CHKHDR VALUES (1, 501, '2026-12-14 12:00:00', 10.50), (4, 502, '2026-12-14 12:30:00', 4.25)")
                PosiSql(odbc, "INSERT INTO CHKITEMS VALUES (2, 501, '2026-12-14 12:00:00', 1001, 2), (3, 501, '2026-12-14 12:00:00', 1002, 1), (5, 502, '2026-12-14 12:30:00', 1001, 1)")

                Assert.Equal(5, Import(database, odbc))

                ' Sequence numbers 6 and 7 follow the highest one already imported, which is 5.
                PosiSql(odbc, "INSERT INTO CHKHDR VALUES (6, 503, '2026-12-14 13:00:00', 3.00)")
                PosiSql(odbc, "INSERT INTO CHKITEMS VALUES (7, 503, '2026-12-14 13:00:00', 1003, 3)")
                Assert.Equal(2, Import(database, odbc))

                ' SEQ_NUM becomes SequenceNo and sets the row order. Headers take AMOUNT as
                ' PollAmount; items take ITEM_NUM as PLUCodeID and NUM_SOLD as PollCount. EntityID
                ' is the StoreID 7 inserted above.
                Dim rows = database.Rows("SELECT RecordType, EntityID, SequenceNo, PLUCodeID, PollCount, PollAmount FROM tbSalesMain ORDER BY SalesMainID")
                Assert.Equal({
                    "H 7 1 0 0 10.5", "I 7 2 1001 2 0", "I 7 3 1002 1 0",
                    "H 7 4 0 0 4.25", "I 7 5 1001 1 0",
                    "H 7 6 0 0 3", "I 7 7 1003 3 0"},
                    rows.Rows.Cast(Of DataRow)().Select(Function(row) String.Join(" ", SalesDatabase.Fields(row))).ToArray())
            End Using
        End Sub

    End Class

End Namespace
