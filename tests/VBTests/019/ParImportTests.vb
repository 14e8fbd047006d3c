Imports System.IO
Imports Brinofen.POS.Common
Imports Brinofen.POS.PAR
Imports LiveLink.VBTests.PosImports
Imports Xunit

Namespace Par

    ''' <summary>
    ''' 019: the PAR import into tbSalesMain through the SQL stand-in, as the core runs it: an exported PAR
    ''' file through ParFile.Import (056 ProcessPar), and the TLD server's days through
    ''' PARExaltConfiguration.Start (the listener; stubs/TLDServ stands in for the TLD server).
    ''' </summary>
    Public Class ParImportTests
        Implements IDisposable

        Private ReadOnly _db As New SalesDatabase()

        ''' <summary>Two orders of 15 March 2024, and between them a message code PAR does not define.</summary>
        Private Shared ReadOnly Packets As String() = {
            "|90,1,1,20240315120000",
            "|111,1,501,2,0,0,0", "|47,1,7,ANN", "|3,1,1,024,3,15,11,58,0", "|1,1,1,0,0,0,0,0,BURGER,7.50", "|1,1,2,0,0,0,0,0,COLA,1.25",
            "|7,1,0.91", "|8,1,10.00", "|9,1,10.00", "|11,1",
            "|145,1,0",
            "|111,1,502,2,0,0,0", "|47,1,8,BOB", "|3,1,1,024,3,15,12,4,0", "|1,1,1,0,0,0,0,0,FRIES,3.00", "|8,1,3.50", "|9,1,5.00", "|11,1"}

        Public Sub New()
            ' The store row and the unique id procedure, as the program's setup (056 modSetup) creates them.
            _db.Execute("INSERT INTO tbStoreInfo (StoreID, RegisterID, UniqueIDCount) VALUES (12, 0, 0)")
            _db.Execute("CREATE PROCEDURE [dbo].[qryRENVATECStoreInfo_GetUniqueID] AS " & vbNewLine &
                        "BEGIN TRANSACTION " & vbNewLine &
                        "    Update tbStoreInfo Set UniqueIDCount = UniqueIDCount + 1 " & vbNewLine &
                        "    Select UniqueIDCount from tbStoreInfo " & vbNewLine &
                        "COMMIT TRANSACTION ")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _db.Dispose()
        End Sub

        ''' <summary>
        ''' The rows as RecordType|RecordSubType|POSTransactionID|ClerkID|PluCode (a service row's
        ''' SubTypeDescription)|PollCount|PollAmount|Synced.
        ''' </summary>
        Private Function Rows() As String()
            Return _db.Rows("SELECT RecordType, RecordSubType, POSTransactionID, ClerkID, CASE RecordType WHEN 'S' THEN SubTypeDescription ELSE PluCode END, PollCount, PollAmount, Synced FROM tbSalesMain WHERE EntityID = 12 ORDER BY SalesMainID") _
                .Rows.Cast(Of DataRow)().Select(Function(row) String.Join("|", SalesDatabase.Fields(row))).ToArray()
        End Function

        <Fact>
        Public Sub ParFile_ImportsEachOrder_AndAnUnknownMessageFailsOnlyItsLine()
            Dim file As String = Path.Combine(_db.Folder, "export.txt")
            IO.File.WriteAllLines(file, Packets)

            Assert.True(New ParFile(_db.ConnectionString).Import(file))

            ' 502's items come to 3.00 of its 3.50 total: the difference is its variance row (F|U).
            Assert.Equal({
                "H||501|7||0|0|0", "S|F|501|7|FirstItem|1|0|0", "I||501|7|BURGER|1|7.5|0", "I||501|7|COLA|2|2.5|0", "F|T|501|7||0|0.91|0", "C|Q|501|7||0|10|0", "C|8|501|7||1|0|0",
                "H||502|8||0|0|0", "S|F|502|8|FirstItem|1|0|0", "I||502|8|FRIES|1|3|0", "C|Q|502|8||0|3.5|0", "F|U|502|8||0|0.5|0", "C|8|502|8||1|0|0"}, Rows())
        End Sub

        <Fact>
        Public Sub ParFile_SkipsTheOrdersItImportedBefore()
            Dim file As String = Path.Combine(_db.Folder, "export.txt")
            IO.File.WriteAllLines(file, Packets)
            Assert.True(New ParFile(_db.ConnectionString).Import(file))
            Dim once As String() = Rows()

            Assert.True(New ParFile(_db.ConnectionString).Import(file))

            Assert.Equal(once, Rows())
        End Sub

        <Fact>
        Public Sub ParFile_SkipsTheOrdersItImportedBefore_OnAThreadWithAGermanCulture()
            Dim file As String = Path.Combine(_db.Folder, "export.txt")
            IO.File.WriteAllLines(file, Packets)
            For run As Integer = 1 To 2
                Dim importer As New ParFile(_db.ConnectionString)
                Dim imported As Boolean
                ' As with the TLD server's events, the import runs on a thread other than the one that built the importer.
                Dim worker As New Threading.Thread(Sub() imported = importer.Import(file))
                worker.CurrentCulture = RENVATEC.Utilities.General.CreateCulture("de-CH")
                worker.Start()
                worker.Join()
                Assert.True(imported)
            Next

            Assert.Equal(13, Rows().Length)
        End Sub

        <Fact>
        Public Sub ParFile_KeepsTheBlockDateForAnOrderAfterACashierClose()
            Dim file As String = Path.Combine(_db.Folder, "export.txt")
            ' Ann closes her shift at 18:30 between the two orders of the 12:00 block.
            IO.File.WriteAllLines(file, Packets.Take(11).Concat({"|149,1,7,ANN,024,3,15,18,30,0,100.00,5.00"}).Concat(Packets.Skip(11)))

            Assert.True(New ParFile(_db.ConnectionString).Import(file))

            Assert.Equal(#3/15/2024 12:00:00 PM#, CDate(_db.Rows("SELECT PollDate FROM tbSalesMain WHERE RecordType = 'H' AND POSTransactionID = 502").Rows(0)(0)))
        End Sub

        <Fact>
        Public Sub ParFile_StoresAnOrderNumberAboveSixteenMillionAsItIs()
            Dim file As String = Path.Combine(_db.Folder, "export.txt")
            IO.File.WriteAllLines(file, Packets.Take(11).Select(Function(packet) packet.Replace("|111,1,501,", "|111,1,20000001,")))

            Assert.True(New ParFile(_db.ConnectionString).Import(file))

            Assert.Equal(20000001L, CLng(_db.Rows("SELECT POSTransactionID FROM tbSalesMain WHERE RecordType = 'H'").Rows(0)(0)))
        End Sub

        <Fact>
        Public Sub TldServerListener_RecoversTheServersDays_OnStart_ThroughTheExalt4Parser()
            ' The server's day: one packet an order, and the undefined message as a packet of its own.
            TLDServ.PARTld.DayFolder = Path.Combine(_db.Folder, "TLD")
            Directory.CreateDirectory(TLDServ.PARTld.DayFolder)
            IO.File.WriteAllLines(Path.Combine(TLDServ.PARTld.DayFolder, "20240315.tld"), {String.Concat(Packets.Take(10)), Packets(10), String.Concat(Packets.Skip(11))})
            LiveLinkConfiguration.PAREnabled = True
            LiveLinkConfiguration.PARTLDUseServer = True
            LiveLinkConfiguration.PARTLDListen = True
            LiveLinkConfiguration.POSType = "PAREXALT4"
            Dim configuration As New PARExaltConfiguration()

            Try
                Assert.True(configuration.Start(12, "", ""))
                ' The server hands the recovered day over once StartRecovery has returned.
                Threading.SpinWait.SpinUntil(Function() Rows().Length = 9, 10000)
            Finally
                configuration.Stop(12)
            End Try

            Assert.Equal({
                "RegisterModeCheck||0|0||0|0|444",
                "H||501|7||1|10|0", "I||501|7|BURGER|1|7.5|0", "I||501|7|COLA|2|2.5|0", "F|TaxAmount|501|7||0|0.91|0", "S|FirstItem|501|7|FirstItem|0|0|0",
                "H||502|8||1|3.5|0", "I||502|8|FRIES|1|3|0", "S|FirstItem|502|8|FirstItem|0|0|0"}, Rows())
        End Sub

        <Fact>
        Public Sub Exalt4_TakesTheOrderTotalsTimeAsPollDate_WhenItIsMoreThanTheThresholdAfterTheFirstItem()
            ' The order is totalled 26 hours after its first item: more than the threshold of 6, though its hours part is 2.
            LiveLinkConfiguration.ParExaltValidateTransactionTime = True
            Try
                Assert.True(New ParExalt4(12, _db.ConnectionString).ProcessDataPacket(String.Concat(Packets.Take(10)).Replace("|11,1", "|3,1,6,024,3,16,13,58,0|11,1")))
            Finally
                LiveLinkConfiguration.ParExaltValidateTransactionTime = False
            End Try

            Assert.Equal(#3/16/2024 1:58:00 PM#, CDate(_db.Rows("SELECT PollDate FROM tbSalesMain WHERE RecordType = 'H'").Rows(0)(0)))
        End Sub

        <Fact>
        Public Sub Exalt4_WritesTheVoucherExcessOfAnOrder()
            Assert.True(New ParExalt4(12, _db.ConnectionString).ProcessDataPacket(String.Concat(Packets.Take(10)).Replace("|11,1", "|38,1,2.00|11,1")))

            Assert.Contains("C|VoucherExcess|501|7||0|2|0", Rows())
        End Sub

        <Fact>
        Public Sub Exalt4_ReturnsFalseForAPacketItCouldNotWrite_SoThatItIsGivenAgain()
            Dim packet As String = String.Concat(Packets.Take(10))
            Dim parser As New ParExalt4(12, _db.ConnectionString)
            ' The store row that hands out transaction ids cannot be read.
            _db.Execute("ALTER TABLE tbStoreInfo RENAME TO tbStoreInfoAway")

            Assert.False(parser.ProcessDataPacket(packet))

            _db.Execute("ALTER TABLE tbStoreInfoAway RENAME TO tbStoreInfo")
            Assert.True(parser.ProcessDataPacket(packet))
            Assert.Equal(1, _db.Rows("SELECT * FROM tbSalesMain WHERE RecordType = 'H' AND Synced = 0").Rows.Count)
        End Sub

        <Fact>
        Public Sub Exalt4_PromotesEveryTransactionOfAPacket()
            ' A start of business at 06:00 and an order in one packet.
            Assert.True(New ParExalt4(12, _db.ConnectionString).ProcessDataPacket("|53,1,1,024,3,15,6,0,0" & String.Concat(Packets.Take(10))))

            Assert.Equal(0, _db.Rows("SELECT * FROM tbSalesMain WHERE Synced = 100").Rows.Count)
            Assert.Equal(1, _db.Rows("SELECT * FROM tbSalesMain WHERE RecordSubType = 'StartOfBusiness' AND Synced = 0").Rows.Count)
        End Sub

    End Class

End Namespace
