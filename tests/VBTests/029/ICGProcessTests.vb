Imports Brinofen.POS.ICG
Imports Brinofen.POS.ICG.ICG
Imports Xunit

''' <summary>
''' The ICG import as 056 runs it: modSetup's CreateTables and CreateStoredProcedures, then
''' ICGConfiguration.Import = New ICGProcess(entity) and Process(), on an ICG database held by the
''' SQL Server stand-in. The staging rows are put in as the POS triggers would put them.
''' </summary>
Public Class ICGProcessTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each fact, so each test gets its own freshly seeded database,
    ''' which Dispose releases.
    ''' </summary>
    Private ReadOnly _db As New SqlStandIn()

    Public Sub New()
        ' Seeds the POS tables the process looks up. The series rows chain A1 under C1 under T01
        ' through idparent, and T01 is the PLUCode the expected headers carry. Client 0, salesman
        ' 7, the two payment forms, and the close and payout rows all match the staged keys below.
        _db.Execute(
            "CREATE TABLE series (id int, serie nvarchar(4), idparent int, posicion int)",
            "INSERT INTO series VALUES (1, 'T01', 0, 0), (2, 'C1', 1, 1), (3, 'A1', 2, 0)",
            "CREATE TABLE clientes (codcliente int, nombrecliente nvarchar(40))",
            "INSERT INTO clientes VALUES (0, 'CONTADO'), (5, 'BAR PEPE')",
            "CREATE TABLE vendedores (codvendedor int, nomvendedor nvarchar(40))",
            "INSERT INTO vendedores VALUES (7, 'ANA')",
            "CREATE TABLE albventacab (numserie nvarchar(4), numalbaran int, n nvarchar(1), totdtocomercial float, totdtopp float)",
            "INSERT INTO albventacab VALUES ('A1', 100, 'B', 0, 0), ('A1', 101, 'B', 0, 0)",
            "CREATE TABLE albventalin (numserie nvarchar(4), numalbaran int, n nvarchar(1), numlin int, codarticulo int, descripcion nvarchar(40), " &
            "unidadestotal float, precio float, precioiva float, preciodefecto float, iva float)",
            "INSERT INTO albventalin VALUES ('A1', 100, 'B', 1, 501, 'CAFE', 2, 5.0, 5.5, 5.5, 10), ('A1', 100, 'B', 2, 502, 'AGUA', 1, 0, 0, 1.1, 10), " &
            "('A1', 101, 'B', 1, 503, 'MENU', 1, 20.0, 22.0, 24.2, 10)",
            "CREATE TABLE formaspago (codformapago int, descripcion nvarchar(40))",
            "INSERT INTO formaspago VALUES (1, 'EFECTIVO'), (2, 'ON ACCOUNT')",
            "CREATE TABLE tesoreria (serie nvarchar(4), numero int, n nvarchar(1), codformapago int, fecha datetime, importe float)",
            "INSERT INTO tesoreria VALUES ('A1', 100, 'B', 1, '2024-03-04', 11.1), ('A1', 101, 'B', 2, '2024-03-04', 22.0)",
            "CREATE TABLE arqueos (fo smallint, arqueo nvarchar(1), caja nvarchar(3), numero int, fecha datetime, hora datetime, codvendedor int, total float, sesion int)",
            "INSERT INTO arqueos VALUES (1, 'Z', 'C1', 5, '2024-03-04', '1899-12-30 23:00:00', 7, 33.1, 5)",
            "CREATE TABLE pagos (caja nvarchar(3), tipo int, numero int, n nvarchar(1), fecha datetime, hora datetime, codvendedor int, importe float, comentario nvarchar(40))",
            "INSERT INTO pagos VALUES ('C1', 1, 3, 'B', '2024-03-04', '1899-12-30 18:00:00', 7, 50, 'RETIRADA')",
            "INSERT INTO tbStoreInfo (StoreID) VALUES (12)")
        ' The POS tables stand before LiveLink's setup puts its triggers on them.
        Assert.True(ICGProcess.CreateTables())
        Assert.True(ICGProcess.CreateStoredProcedures())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _db.Dispose()
    End Sub

    ''' <summary>
    ''' Puts a header in the staging table the way the POS triggers would: series A1, salesman 7,
    ''' Synced 0. Updated = 1 marks a re-edited sale. Invariant culture keeps total and tax written
    ''' with a dot.
    ''' </summary>
    Private Sub StageSale(transactionId As Integer, clientId As Integer, total As Double, tax As Double, Optional updated As Integer = 0)
        _db.Execute(String.Format(Globalization.CultureInfo.InvariantCulture,
            "INSERT INTO tbMxALBVENTACAB (NUMSERIE, NUMALBARAN, N, FECHA, HORA, CODCLIENTE, CODVENDEDOR, TOTALNETO, TOTALIMPUESTOS, Updated, Synced) " &
            "VALUES ('A1', {0}, 'B', '2024-03-04', '1899-12-30 12:30:00', {1}, 7, {2}, {3}, {4}, 0)", transactionId, clientId, total, tax, updated))
    End Sub

    ''' <summary>
    ''' Formats each written row for one transaction as type/subtype/amount with two
    ''' decimals/PLU/version, in SalesMainID order. An empty subtype shows as "//".
    ''' </summary>
    Private Function Rows(transactionId As Integer) As String()
        Return _db.Query("SELECT RecordType, RecordSubType, PollAmount, PLUCode, TransactionVersion FROM tbSalesMain WHERE TransactionID = " & transactionId & " ORDER BY SalesMainID").
            Rows.Cast(Of DataRow)().Select(Function(r) String.Format(Globalization.CultureInfo.InvariantCulture, "{0}/{1}/{2:0.00}/{3}/v{4}", r(0), r(1), r(2), r(3), r(4))).ToArray()
    End Function

    <Fact>
    Public Sub Process_WritesSalesCloseAndSkim_AndLeavesABadSaleUnsynced()
        ' Sale 100 is CAFE at 2 × 5.00 = 10.00, plus AGUA at price 0 with a default price of 1.10,
        ' which becomes the 1.10 Compliments row.
        StageSale(100, 0, 11.1, 1.1)
        ' Sale 101 is MENU at 22.00 with tax against a default of 24.20. The difference, 24.20 −
        ' 22.00 = 2.20, is the GroupDiscount amount.
        StageSale(101, 5, 22.0, 2.0)
        StageSale(102, 99, 5.0, 0.5) ' client 99 is not in clientes: the header lookup finds nothing
        ' These staged keys match arqueo 5 (total 33.1) and payout 3 (amount 50). They become
        ' transactions 5 and 3, as RegisterClose 33.10 and DrawerSkim 50.00.
        _db.Execute("INSERT INTO tbMxARQUEOS (FO, ARQUEO, CAJA, NUMERO, Synced) VALUES (1, 'Z', 'C1', 5, 0)",
                    "INSERT INTO tbMxPAGOS (CAJA, TIPO, NUMERO, N, Synced) VALUES ('C1', 1, 3, 'B', 0)")
        Dim configuration As New ICGConfiguration()

        configuration.Import = New ICGProcess(12)
        Assert.True(configuration.Import.Process())

        ' A complimentary line is written at 0 with its value as a Compliments row; the header
        ' total less net items less tax (11.10 - 10.00 - 1.10) leaves no rounding row.
        Assert.Equal({"H//11.10/T01/v0", "I//10.00/CAFE/v0", "I//0.00/AGUA/v0", "F/Compliments/1.10/AGUA/v0", "F/Payment/11.10/EFECTIVO/v0", "F/Tax/1.10//v0"}, Rows(100))
        ' Sold below its default price: a GroupDiscount row; paid on account: an AccountClient row.
        Assert.Equal({"H//22.00/T01/v0", "I//20.00/MENU/v0", "F/GroupDiscount/2.20/BAR PEPE/v0", "F/Payment/22.00/ON ACCOUNT/v0",
                      "F/AccountClient/22.00/BAR PEPE/v0", "F/Tax/2.00//v0"}, Rows(101))
        ' Sale 102 writes nothing. It stays at Synced 0 (checked below), so a later run tries it
        ' again.
        Assert.Empty(Rows(102))
        Assert.Equal({"H//0.00/T01/v0", "C/RegisterClose/33.10/T01/v0"}, Rows(5))
        Assert.Equal({"H//0.00/T01/v0", "C/DrawerSkim/50.00/RETIRADA/v0"}, Rows(3))
        Dim header As DataRow = _db.Query("SELECT EntityID, RegisterID, PollDate, ClerkName, SubTypeDescription, CustomerID FROM tbSalesMain WHERE TransactionID = 101 AND RecordType = 'H'").Rows(0)
        Assert.Equal({"12", "1", "2024-03-04 12:30:00", "ANA", "A1", "5"}, header.ItemArray.Select(Function(v) v.ToString()).ToArray())
        ' Ordering by NUMALBARAN lists sales 100, 101 and 102, so only the failed sale 102 reads
        ' 0.
        Assert.Equal({"1", "1", "0"}, _db.Query("SELECT Synced FROM tbMxALBVENTACAB ORDER BY NUMALBARAN").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToArray())
    End Sub

    <Fact>
    Public Sub AStagedSaleAlreadyWritten_IsOnlyMarkedSynced_AndAnUpdatedOneGetsTheNextVersion()
        StageSale(100, 0, 11.1, 1.1)
        ' The first run writes sale 100's six rows at v0 and marks its staging row synced.
        Call New ICGProcess(12).Process()
        ' Staging the sale again unchanged (Updated 0) adds no rows, because the sale is already
        ' written. This run only marks it synced.
        StageSale(100, 0, 11.1, 1.1)
        ' The updated copy writes a second set of six rows at v1, so the total is 6 + 6 = 12.
        StageSale(100, 0, 11.1, 1.1, updated:=1)

        Call New ICGProcess(12).Process()

        Assert.Equal(12, Rows(100).Length)
        Assert.Equal(6, Rows(100).Count(Function(r) r.EndsWith("/v1")))
        Assert.Equal(0, _db.Query("SELECT * FROM tbMxALBVENTACAB WHERE Synced = 0").Rows.Count)
    End Sub

    <Fact>
    Public Sub AnUpdatedSaleWithNoEarlierVersion_StaysUnsynced()
        ' Without an earlier v0 for sale 101 there is nothing to update. No rows are written and
        ' the staging row stays unsynced.
        StageSale(101, 5, 22.0, 2.0, updated:=1)

        Call New ICGProcess(12).Process()

        Assert.Empty(Rows(101))
        Assert.Equal(1, _db.Query("SELECT * FROM tbMxALBVENTACAB WHERE Synced = 0").Rows.Count)
    End Sub

End Class
