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

        Private Shared Function Sale(transaction As Integer, time As String, plu As Integer, text As String, price As String, tax As String, total As String, tender As String) As String
            Return "<sale type=""tendered"">" &
                "<store-id>42</store-id><transaction-id>" & transaction & "</transaction-id><terminal-id>2</terminal-id><guest-count>1</guest-count>" &
                "<time>" & time & "</time><date>2020-03-01</date><business-date>2020-03-01</business-date><order-unique-id>ORD" & transaction & "</order-unique-id>" &
                "<operator><operator-id>7</operator-id><operator-name>Ann</operator-name><shift-id>1</shift-id></operator>" &
                "<sale-item><noun><quantity>1</quantity><description>" & text & "</description><unit-price>" & price & "</unit-price><ext-price>" & price & "</ext-price><ext-link-id>" & plu & "</ext-link-id></noun></sale-item>" &
                "<tax><amount>" & tax & "</amount></tax>" &
                "<total type=""DINE IN""><amount>" & total & "</amount></total>" &
                "<tender type=""" & tender & """><tender-detail><amount>" & total & "</amount><quantity>1</quantity></tender-detail></tender>" &
                "</sale>"
        End Function

        <Fact>
        Public Sub SalesAreStoredAndEachFileArchived()
            Using database As New SalesDatabase()
                database.Execute("INSERT INTO tbStoreInfo (StoreID, RegisterID) VALUES (42, 1)")
                ' The trigger the program's setup (056 modSetup, POSType COMPRIS) puts on tbSalesMain: a
                ' header written with PriceLevel 1 takes its own SalesMainID as TransactionID.
                database.Execute("CREATE TRIGGER MxComprisTransactionId ON tbSalesMain FOR INSERT AS BEGIN UPDATE tbSalesMain SET tbSalesMain.TransactionID=tbSalesMain.SalesMainId FROM tbSalesMain JOIN inserted ON tbSalesMain.SalesMainID=Inserted.SalesMainId WHERE tbSalesMain.RecordType='H' AND tbSalesMain.PriceLevel=1 END")
                Dim folder As String = Path.Combine(database.Folder, "xml")
                Directory.CreateDirectory(folder)
                File.WriteAllText(Path.Combine(folder, "sale1.xml"), Sale(101, "2020-03-01T12:05:00", 11, "Burger", "6.00", "0.48", "6.48", "cash"))
                File.WriteAllText(Path.Combine(folder, "sale2.xml"), Sale(102, "2020-03-01T12:10:00", 12, "Fries", "3.00", "0.24", "3.24", "credit"))
                File.WriteAllText(Path.Combine(folder, "sale3.xml"), "<sale type=""tendered""><transaction-id>103</transaction-id>")
                LiveLinkConfiguration.ComprisXMLFilePath = folder

                Dim import = New ComprisLoader(LiveLinkConfiguration.ComprisVariantType).LoadPos(LiveLinkConfiguration.ConnectionString, LiveLinkConfiguration.ComprisXMLFilePath, LiveLinkConfiguration.DaysBeforeObsolete)
                import.ImportXmlData()
                import.Dispose()

                Assert.Equal(2, Directory.GetFiles(Path.Combine(folder, "Archive"), "*.xml", SearchOption.AllDirectories).Length)
                Assert.Single(Directory.GetFiles(Path.Combine(folder, "Errors"), "*.xml", SearchOption.AllDirectories))
                Dim rows = database.Rows("SELECT RecordType, RecordSubType, TransactionID, PLUCode, PLUCodeID, PollAmount, PollCount, Synced FROM tbSalesMain ORDER BY SalesMainID").
                    Rows.Cast(Of DataRow)().Select(Function(row) String.Join("|", SalesDatabase.Fields(row))).ToArray()
                ' sale3.xml is cut short: it goes to Errors and stores nothing.
                Assert.Equal({
                    "H||1|ORD101|0|6.48|1|0", "C|OperatorShift|1||1|1|1|0", "I||1|Burger|11|6|1|0", "F|T|1||0|0.48|0|0", "F|P|1||0|6.48|1|0",
                    "H||6|ORD102|0|3.24|1|0", "C|OperatorShift|6||1|1|1|0", "I||6|Fries|12|3|1|0", "F|T|6||0|0.24|0|0", "F|P|6||0|3.24|1|0"}, rows)
            End Using
        End Sub

    End Class

End Namespace
