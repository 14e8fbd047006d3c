Imports System.IO
Imports Brinofen.POS.Common
Imports Brinofen.POS.Compris
Imports LiveLink.VBTests.PosImports
Imports Xunit

Namespace ComprisImport

    ''' <summary>
    ''' The Compris job as 056 runs it: ComprisLoader loads the configured variant on the XML folder,
    ''' ImportXmlData stores every sale file and moves it to Archive (or Errors).
    ''' </summary>
    Public Class ComprisImportTests

        ''' <summary>
        ''' A tendered sale of one item. nounExtra goes inside the item's noun and itemExtra after it;
        ''' a tax of Nothing leaves the tax element out.
        ''' </summary>
        Private Shared Function Sale(transaction As Integer, time As String, plu As Integer, text As String, price As String, tax As String, total As String, tender As String, Optional nounExtra As String = "", Optional itemExtra As String = "") As String
            ' Tests build Compris XML documents as strings and write them into a new xml folder
            ' beside the test database. They run the configured loader's import on that folder.
            ' They then check how many files landed in Archive and Errors, and the tbSalesMain
            ' rows flattened to pipe-joined fields in SalesMainID order. Import expects a fresh
            ' database, since it inserts the store row and creates the trigger itself. Tests that
            ' change a shared LiveLinkConfiguration setting put it back in Finally, so later tests
            ' see the default.
            Return "<sale type=""tendered"">" &
                "<store-id>42</store-id><transaction-id>" & transaction & "</transaction-id><terminal-id>2</terminal-id><guest-count>1</guest-count>" &
                "<time>" & time & "</time><date>2020-03-01</date><business-date>2020-03-01</business-date><order-unique-id>ORD" & transaction & "</order-unique-id>" &
                "<operator><operator-id>7</operator-id><operator-name>Ann</operator-name><shift-id>1</shift-id></operator>" &
                "<sale-item><noun><quantity>1</quantity><description>" & text & "</description><unit-price>" & price & "</unit-price><ext-price>" & price & "</ext-price><ext-link-id>" & plu & "</ext-link-id>" & nounExtra & "</noun>" & itemExtra & "</sale-item>" &
                If(tax Is Nothing, "", "<tax><amount>" & tax & "</amount></tax>") &
                "<total type=""DINE IN""><amount>" & total & "</amount></total>" &
                "<tender type=""" & tender & """><tender-detail><amount>" & total & "</amount><quantity>1</quantity></tender-detail></tender>" &
                "</sale>"
        End Function

        ''' <summary>
        ''' Sets the database up as the program's setup does, writes each text as file1.xml, file2.xml,
        ''' ... in a new XML folder and runs the import on it; gives the folder.
        ''' </summary>
        Private Shared Function Import(database As SalesDatabase, ParamArray files As String()) As String
            ' StoreID 42 is the same store-id that every Sale document carries.
            database.Execute("INSERT INTO tbStoreInfo (StoreID, RegisterID) VALUES (42, 1)")
            ' The trigger the program's setup (056 modSetup, POSType COMPRIS) puts on tbSalesMain: a
            ' header written with PriceLevel 1 takes its own SalesMainID as TransactionID.
            database.Execute("CREATE TRIGGER MxComprisTransactionId ON tbSalesMain FOR INSERT AS BEGIN UPDATE tbSalesMain SET tbSalesMain.TransactionID=tbSalesMain.SalesMainId FROM tbSalesMain JOIN inserted ON tbSalesMain.SalesMainID=Inserted.SalesMainId WHERE tbSalesMain.RecordType='H' AND tbSalesMain.PriceLevel=1 END")
            Dim folder As String = Path.Combine(database.Folder, "xml")
            Directory.CreateDirectory(folder)
            For i As Integer = 0 To files.Length - 1
                File.WriteAllText(Path.Combine(folder, "file" & (i + 1) & ".xml"), files(i))
            Next
            ' The loader below is handed the folder through this setting, so it has to be set
            ' before LoadPos.
            LiveLinkConfiguration.ComprisXMLFilePath = folder

            ' The variant comes from ComprisVariantType; the returned object is imported once and
            ' disposed before the test reads the folders and rows.
            Dim pos = New ComprisLoader(LiveLinkConfiguration.ComprisVariantType).LoadPos(LiveLinkConfiguration.ConnectionString, LiveLinkConfiguration.ComprisXMLFilePath, LiveLinkConfiguration.DaysBeforeObsolete)
            pos.ImportXmlData()
            pos.Dispose()
            Return folder
        End Function

        ''' <summary>How many files the import moved to Archive and to Errors.</summary>
        Private Shared Function Filed(folder As String) As Integer()
            ' Directory.GetFiles throws when a folder is missing, so every caller relies on the
            ' import creating both Archive and Errors even when one stays empty. The result is
            ' {archived, errored}, each counted through subfolders.
            Return {"Archive", "Errors"}.Select(Function(name) Directory.GetFiles(Path.Combine(folder, name), "*.xml", SearchOption.AllDirectories).Length).ToArray()
        End Function

        ''' <summary>
        ''' Amounts come back without trailing zeros in the expected strings: a 6.00 price reads 6,
        ''' and 6.48 reads 6.48.
        ''' </summary>
        Private Shared Function Rows(database As SalesDatabase, Optional columns As String = "RecordType, RecordSubType, TransactionID, PLUCode, PLUCodeID, PollAmount, PollCount, Synced") As String()
            Return database.Rows("SELECT " & columns & " FROM tbSalesMain ORDER BY SalesMainID").
                Rows.Cast(Of DataRow)().Select(Function(row) String.Join("|", SalesDatabase.Fields(row))).ToArray()
        End Function

        <Fact>
        Public Sub SalesAreStoredAndEachFileArchived()
            Using database As New SalesDatabase()
                ' The third document is truncated XML, opened but never closed.
                Dim folder As String = Import(database,
                    Sale(101, "2020-03-01T12:05:00", 11, "Burger", "6.00", "0.48", "6.48", "cash"),
                    Sale(102, "2020-03-01T12:10:00", 12, "Fries", "3.00", "0.24", "3.24", "credit"),
                    "<sale type=""tendered""><transaction-id>103</transaction-id>")

                ' TransactionID is the header's own SalesMainID, set by the trigger. The first
                ' sale's header is row 1 and its five rows fill 1 to 5, so the second sale's
                ' header is row 6. Every row of a sale carries its header's ID.
                Assert.Equal({2, 1}, Filed(folder))
                ' file3.xml is cut short: it goes to Errors and stores nothing.
                Assert.Equal({
                    "H||1|ORD101|0|6.48|1|0", "C|OperatorShift|1||1|1|1|0", "I||1|Burger|11|6|1|0", "F|T|1||0|0.48|0|0", "F|P|1||0|6.48|1|0",
                    "H||6|ORD102|0|3.24|1|0", "C|OperatorShift|6||1|1|1|0", "I||6|Fries|12|3|1|0", "F|T|6||0|0.24|0|0", "F|P|6||0|3.24|1|0"}, Rows(database))
            End Using
        End Sub

        <Fact>
        Public Sub SiteInfoSentTwiceIsStoredOnceAndBothFilesArchived()
            ' This is a site-info event rather than a sale; its two parameters become the SI rows
            ' expected below.
            Dim siteInfo As String = "<event source=""pos""><store-id>42</store-id><terminal-id>2</terminal-id><time>2020-03-01T08:00:00</time>" &
                "<business-date>2020-03-01</business-date><category>site</category><type-code>update-site-info</type-code>" &
                "<operator><operator-id>7</operator-id><operator-name>Ann</operator-name><shift-id>1</shift-id></operator>" &
                "<parameter name=""name"">High Street</parameter><parameter name=""number"">42</parameter></event>"
            ' Switched on for this test and back off in Finally, so other tests run with it off.
            LiveLinkConfiguration.ComprisSiteInfoUpdateEnabled = True
            Try
                Using database As New SalesDatabase()
                    Dim folder As String = Import(database, siteInfo, siteInfo)

                    ' The second event finds the first one's header: it writes nothing and is handled.
                    Assert.Equal({2, 0}, Filed(folder))
                    ' The header has no PLUCode and zero amounts; the name and number parameters
                    ' become SI rows with subtypes Name and Number under the same TransactionID 1.
                    Assert.Equal({"H||1||0|0|0|0", "C|OperatorShift|1||1|1|1|0", "SI|Name|1|High Street|0|0|0|0", "SI|Number|1|42|0|0|0|0"}, Rows(database))
                End Using
            Finally
                LiveLinkConfiguration.ComprisSiteInfoUpdateEnabled = False
            End Try
        End Sub

        <Fact>
        Public Sub SaleWithoutTaxIsStoredWithNoTax()
            Using database As New SalesDatabase()
                ' Passing Nothing for tax makes Sale leave the tax element out entirely.
                Dim folder As String = Import(database, Sale(101, "2020-03-01T12:05:00", 11, "Burger", "6.00", Nothing, "6.00", "cash"))

                Assert.Equal({1, 0}, Filed(folder))
                ' A tax row is still written, with 0 in place of the missing amount.
                Assert.Equal({"H||1|ORD101|0|6|1|0", "C|OperatorShift|1||1|1|1|0", "I||1|Burger|11|6|1|0", "F|T|1||0|0|0|0", "F|P|1||0|6|1|0"}, Rows(database))
            End Using
        End Sub

        <Fact>
        Public Sub SaleTimesWithAnOffsetAreStoredAsTheSameLocalTime_WithOrWithoutMilliseconds()
            Using database As New SalesDatabase()
                ' 12:05 at +01:00 and 06:05 at -05:00 are both 11:05 UTC; the third sale repeats
                ' the second with milliseconds added.
                Import(database,
                    Sale(101, "2020-03-01T12:05:00.000+01:00", 11, "Burger", "6.00", "0.48", "6.48", "cash"),
                    Sale(102, "2020-03-01T06:05:00-05:00", 11, "Burger", "6.00", "0.48", "6.48", "cash"),
                    Sale(103, "2020-03-01T06:05:00.000-05:00", 11, "Burger", "6.00", "0.48", "6.48", "cash"))

                ' DateTime.Parse turns the Z time into the machine's local time, and the s format
                ' drops the offset, so the expectation holds in any time zone.
                Dim expected As String = DateTime.Parse("2020-03-01T11:05:00Z").ToString("s")
                Assert.Equal({expected, expected, expected}, database.Rows("SELECT PollDate FROM tbSalesMain WHERE RecordType = 'H' ORDER BY SalesMainID").Rows.Cast(Of DataRow)().Select(Function(row) CDate(row(0)).ToString("s")))
            End Using
        End Sub

        <Fact>
        Public Sub ItemWithTheSameAdjectivesInEitherOrderGetsOneCode()
            ' Adjective system-ids 5 and 3, which the two sales place inside the item's noun in
            ' opposite orders.
            Dim large As String = "<adjective><description>Large</description><system-id>5</system-id></adjective>"
            Dim spicy As String = "<adjective><description>Spicy</description><system-id>3</system-id></adjective>"
            ' Builds the item code from adjective ids and the PLU code. It is restored in Finally
            ' to Description, the value the other tests' expected rows rely on.
            LiveLinkConfiguration.ComprisSalesItemPLUCodeField = "AdjectiveIdWithPLUCodeId"
            Try
                Using database As New SalesDatabase()
                    Dim folder As String = Import(database,
                        Sale(101, "2020-03-01T12:05:00", 11, "Burger", "6.00", "0.48", "6.48", "cash", large & spicy),
                        Sale(102, "2020-03-01T12:10:00", 11, "Burger", "6.00", "0.48", "6.48", "cash", spicy & large))

                    Assert.Equal({2, 0}, Filed(folder))
                    ' Both sales give 3-5-11: the ids in ascending order, then the PLU 11, so the
                    ' order in the XML makes no difference. The EndsWith filter keeps only the
                    ' item rows.
                    Assert.Equal({"3-5-11", "3-5-11"}, Rows(database, "PLUCode").Where(Function(code) code.EndsWith("-11")))
                End Using
            Finally
                LiveLinkConfiguration.ComprisSalesItemPLUCodeField = "Description"
            End Try
        End Sub

        <Fact>
        Public Sub CouponAfterOneWithASecurityOperatorIsStoredUnderTheSaleOperator()
            ' The first coupon carries a security operator, Bob; the second has none.
            Dim coupons As String = "<coupon><amount>1.00</amount><quantity>1</quantity><description>Manager</description>" &
                "<security-operator><operator-id>9</operator-id><operator-name>Bob</operator-name></security-operator></coupon>" &
                "<coupon><amount>0.50</amount><quantity>1</quantity><description>Loyalty</description></coupon>"
            Using database As New SalesDatabase()
                ' The coupons are spliced in before the tax element; the total 4.98 is 6.48 less
                ' the 1.00 and 0.50 coupons.
                Import(database, Sale(101, "2020-03-01T12:05:00", 11, "Burger", "6.00", "0.48", "4.98", "cash").Replace("<tax>", coupons & "<tax>"))

                ' The second coupon gets the sale operator Ann, not the Bob of the coupon before
                ' it.
                Assert.Equal({"F|Manager|Bob", "F|Loyalty|Ann"}, Rows(database, "RecordSubType, PLUCode, ClerkName").Where(Function(row) row.StartsWith("F|")))
            End Using
        End Sub

        <Fact>
        Public Sub SaleWithAChargedTipIsStored()
            Using database As New SalesDatabase()
                ' The charged tip goes inside sale-item, after the noun.
                Dim folder As String = Import(database, Sale(101, "2020-03-01T12:05:00", 11, "Burger", "6.00", "0.48", "6.48", "cash", itemExtra:="<charged-tip type=""percent""><amount>1.00</amount></charged-tip>"))

                Assert.Equal({1, 0}, Filed(folder))
                ' These are the same rows as a plain sale of the same item: the tip adds no row
                ' and changes no amount.
                Assert.Equal({"H||1|ORD101|0|6.48|1|0", "C|OperatorShift|1||1|1|1|0", "I||1|Burger|11|6|1|0", "F|T|1||0|0.48|0|0", "F|P|1||0|6.48|1|0"}, Rows(database))
            End Using
        End Sub

    End Class

End Namespace
