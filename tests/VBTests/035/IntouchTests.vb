Imports System.IO
Imports Brinofen.POS.Common
Imports Brinofen.POS.InTouch
Imports LiveLink.VBTests.PosImports
Imports Xunit

Namespace InTouchImport

    ''' <summary>
    ''' The InTouch job as 056 runs it: a new Intouch on the configured export folder, Process(),
    ''' then LatestInTouchExport. The export utility runs on its own (IntouchAutomatedExport), so
    ''' the test writes its pipe-separated batch files.
    ''' </summary>
    Public Class IntouchTests

        ''' <summary>
        ''' Order headers, items and payments are built as pipe-separated positional lines. They are
        ''' written as one EXPORT1 batch of .MMH, .MMI, .MMM, .MMG and .MMP files with a closing
        ''' .MMT, then imported by Intouch.Process into tbSalesMain. A second Process on the same
        ''' batch must add nothing. The menu package tests seed a command in tbPOSCommandData and
        ''' write .OUT response files into the configured folder. They check which responses are
        ''' recorded and whether each file is archived, sent to Errors or left in place.
        ''' </summary>
        Private Shared Function Header(record As Integer, closeTime As String, terminal As Integer, total As String, tax As String) As String
            ' The record number appears twice, once less 5000; the stored TransactionID 5001
            ' matches the unreduced one.
            Return String.Join("|", "20200301", "1", record - 5000, "2", "Closed", "12:00:00 03/01/2020", closeTime, terminal, "7", "3", "EAT IN",
                               "0", "0", tax, "0", "0", "0", total, "0", "0", "", "0", "", "", "0", "0", "5", "2", "0", "", record, "1", "", "0",
                               "12:01:00", "00:00:00", "", "00:00:00", "12:04:00", "Ann Lee", "", "0", "0", "0", "", "0")
        End Function

        Private Shared Function Item(record As Integer, number As Integer, code As Integer, text As String, price As String, tax As String) As String
            ' record ties the item to its header's record number, so Burger and Fries land under
            ' order 5001.
            Return String.Join("|", "20200301", "1", code, "", text, "1", price, "0", "", "0", "0", "0", "", "1", tax, "0", "0", "", record, number,
                               "1", "Food", "1", "Food", "0", "", "0", price, "0", "", "1")
        End Function

        Private Shared Function Payment(number As Integer, type As Integer, text As String, amount As String) As String
            ' number is the payment key that the .MMG lines pair with an order:
            ' 20200301|1|5001|901|1 puts payment 901, Cash 10.80, under order 5001.
            Return String.Join("|", "20200301", "1", type, "1", "7", "12:05:00 03/01/2020", amount, "0", amount, amount, "0", "0", "", "", "", "", "",
                               "0", "0", "0", "0", number, text, "2", "ON", "0", "0")
        End Function

        Private Shared Function Process(database As SalesDatabase, ParamArray files() As String) As Intouch
            Dim export As String = Path.Combine(database.Folder, "export")
            Directory.CreateDirectory(export)
            ' files holds extension and content pairs, so it must have an even length; an odd one
            ' makes files(i + 1) run past the end.
            For i As Integer = 0 To files.Length - 1 Step 2
                File.WriteAllText(Path.Combine(export, "EXPORT1" & files(i)), files(i + 1))
            Next
            ' The batch is complete once its check file (IntouchTimeStampCheckFile, .MMT) is written.
            File.WriteAllText(Path.Combine(export, "EXPORT1.MMT"), "")
            Dim import As New Intouch(database.ConnectionString, "", export, 42, LiveLinkConfiguration.IntouchServiceTypeMappings, True, False, "", "", "", "", 30)
            import.Process()
            ' The Intouch is returned so the test can run Process again and read
            ' LatestInTouchExport.
            Return import
        End Function

        <Fact>
        Public Sub ClosedOrdersAreStoredWithTheirItemsAndPayments()
            Using database As New SalesDatabase()
                Dim import = Process(database,
                    ".MMH", Header(5001, "12:05:00 03/01/2020", 2, "10.80", "0.80") & vbCrLf & Header(5002, "not a time", 2, "1.00", "0") & vbCrLf & Header(5003, "12:10:00 03/01/2020", 3, "4.32", "0.32") & vbCrLf,
                    ".MMI", Item(5001, 1, 101, "Burger", "6.00", "0.48") & vbCrLf & Item(5001, 2, 102, "Fries", "4.00", "0.32") & vbCrLf & Item(5002, 3, 103, "Water", "1.00", "0") & vbCrLf & Item(5003, 4, 104, "Shake", "4.00", "0.32") & vbCrLf,
                    ".MMM", "",
                    ".MMG", "20200301|1|5001|901|1" & vbCrLf & "20200301|1|5003|902|2" & vbCrLf,
                    ".MMP", Payment(901, 1, "Cash", "10.80") & vbCrLf & Payment(902, 2, "Visa", "4.32") & vbCrLf)

                ' This is a lambda, so each call runs the query again and sees any rows the second
                ' Process adds.
                Dim stored = Function() database.Rows("SELECT RecordType, RecordSubType, TransactionID, PLUCode, PollAmount FROM tbSalesMain ORDER BY SalesMainID").
                    Rows.Cast(Of DataRow)().Select(Function(row) String.Join("|", SalesDatabase.Fields(row))).ToArray()
                ' Order 5002 has an unreadable close time: its header is logged and skipped, with its item.
                Assert.Equal({
                    "H||5001|20200301|10.8", "I||5001|Burger|6", "I||5001|Fries|4", "F|TaxRateCategory1|5001||0.8", "F|Tax|5001||0.8", "F|Payment|5001|Cash|10.8",
                    "S|FirstItem|5001|2020-Mar-01 12:01:00|0", "S|OrderTotal|5001|2020-Mar-01 12:00:00|0", "S|OrderTendered|5001|2020-Mar-01 12:05:00|0", "S|PrepVideoBump|5001|2020-Mar-01 12:04:00|0", "F|Rounding|5001||0",
                    "H||5003|20200301|4.32", "I||5003|Shake|4", "F|TaxRateCategory1|5003||0.32", "F|Tax|5003||0.32", "F|Payment|5003|Visa|4.32",
                    "S|FirstItem|5003|2020-Mar-01 12:01:00|0", "S|OrderTotal|5003|2020-Mar-01 12:00:00|0", "S|OrderTendered|5003|2020-Mar-01 12:10:00|0", "S|PrepVideoBump|5003|2020-Mar-01 12:04:00|0", "F|Rounding|5003||0"},
                    stored())
                ' The recorded export time is the .MMH file's last write time.
                Assert.Equal(File.GetLastWriteTime(Path.Combine(database.Folder, "export", "EXPORT1.MMH")), import.LatestInTouchExport)

                ' The next poll finds the same export already imported.
                import.Process()
                ' 21 is the 11 rows of order 5001 plus the 10 of order 5003, so the second run
                ' wrote nothing.
                Assert.Equal(21, stored().Length)
            End Using
        End Sub

        ''' <summary>The .OUT folder, with a command sent for package PKG1 (options 77).</summary>
        Private Shared Function MenuPackageOutFolder(database As SalesDatabase) As String
            Brinofen.Data.LiveLink.LiveLinkFactory.RegisterRepositories()
            ' Options 77 is what the response is later recorded under as SessionCommandID. The
            ' PKG1 before the semicolon is the package that the PKG1.OUT file names.
            database.Execute("INSERT INTO tbPOSCommandData (Type, Options, CommandData, ApplyDate) VALUES ('MenuPackage', '77', 'PKG1;menu.zip', '2020-03-01')")
            LiveLinkConfiguration.IntouchMenuPackageOutputFilePath = Path.Combine(database.Folder, "out")
            ' CreateDirectory returns the folder's DirectoryInfo, so the full path comes back in
            ' one step.
            Return Directory.CreateDirectory(LiveLinkConfiguration.IntouchMenuPackageOutputFilePath).FullName
        End Function

        ''' <summary>
        ''' The menu package job as 056 runs it: IntouchMenuPackage.ProcessOutputFile records each
        ''' .OUT response against the command sent for its package, then archives the file.
        ''' </summary>
        <Fact>
        Public Sub MenuPackageResponsesAreRecordedForTheirCommand()
            Using database As New SalesDatabase()
                Dim out As String = MenuPackageOutFolder(database)
                ' Each line is KEY=VALUE; the date-time is stored reformatted into ISO form, as
                ' the assertion below shows.
                File.WriteAllText(Path.Combine(out, "PKG1.OUT"), "PACKAGE ID=PKG1" & vbCrLf & "RESPONSE=Loaded" & vbCrLf & "RESPONSE DATETIME=2020-03-01 10:00:00" & vbCrLf & "RESPONSE STORE NUMBER=42" & vbCrLf)
                ' No command was sent for this package: the file stays for a later poll.
                File.WriteAllText(Path.Combine(out, "PKG2.OUT"), "PACKAGE ID=PKG2" & vbCrLf & "RESPONSE=Loaded" & vbCrLf)

                ' The result is True here even though PKG2.OUT is left behind.
                Assert.True(New IntouchMenuPackage().ProcessOutputFile())

                Dim response = database.Rows("SELECT SessionCommandID, Response FROM tbSessionCommandResponse").Rows.Cast(Of DataRow)().Single()
                Assert.Equal(77, CInt(response("SessionCommandID")))
                ' The response is stored as XML built from the four keys, with 2020-03-01 10:00:00
                ' written as 2020-03-01T10:00:00.
                Assert.Equal("<IntouchMenuPackageResponse><PackageID>PKG1</PackageID><Response>Loaded</Response><ResponseDateTime>2020-03-01T10:00:00</ResponseDateTime><ResponseStoreNumber>42</ResponseStoreNumber></IntouchMenuPackageResponse>", CStr(response("Response")))
                ' Only PKG2.OUT remains at the top level; PKG1.OUT has moved to Archive.
                Assert.Equal({"PKG2.OUT"}, Directory.GetFiles(out).Select(AddressOf Path.GetFileName).ToArray())
                Assert.Single(Directory.GetFiles(Path.Combine(out, "Archive")))
            End Using
        End Sub

        <Fact>
        Public Sub MenuPackage_ABadFileGoesToErrors_AndTheRestOfTheBatchIsRecorded()
            Using database As New SalesDatabase()
                Dim out As String = MenuPackageOutFolder(database)
                ' A key line with no value.
                File.WriteAllText(Path.Combine(out, "BAD.OUT"), "PACKAGE ID" & vbCrLf)
                File.WriteAllText(Path.Combine(out, "PKG1.OUT"), "PACKAGE ID=PKG1" & vbCrLf & "RESPONSE=Loaded" & vbCrLf)

                ' The result is False once any file in the batch fails, yet PKG1.OUT is still
                ' recorded below.
                Assert.False(New IntouchMenuPackage().ProcessOutputFile())

                Assert.Equal(1, database.Rows("SELECT * FROM tbSessionCommandResponse").Rows.Count)
                ' Nothing is left at the top level: the bad file is in Errors and PKG1.OUT has
                ' also gone.
                Assert.Empty(Directory.GetFiles(out))
                Assert.Single(Directory.GetFiles(Path.Combine(out, "Errors")))
            End Using
        End Sub

    End Class

End Namespace
