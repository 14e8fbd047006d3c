' Reads product mix report files and stores each one as a summary row plus one item row per
' product in the transaction database. LoadReports builds one ProductMixSales per matching file in
' a folder. The constructor registers a shared handler map and passes itself to ParseReport, where
' the handler for ReportDataCode.PLUs adds a ProductMixItem per record to Products. Add then
' writes the whole report in a single transaction keyed on the report date and register, so it is
' stored completely or not at all.
Imports System.IO
Imports BRINOFEN.POS.Common
Imports BRINOFEN.POS.Uniwell.Uniwell.DataHelper

Namespace Uniwell

    ''' <summary>
    ''' One product line: its PLU code with the quantity and amount read from a record.
    ''' </summary>
    Public Class ProductMixItem

        Private _plu As String = String.Empty
        Private _quantity As Decimal
        Private _amount As Decimal = 0

        Public Property Amount() As Decimal
            Get
                Return _amount
            End Get
            Set(ByVal value As Decimal)
                _amount = value
            End Set
        End Property

        Public Property PLU() As String
            Get
                Return _plu
            End Get
            Set(ByVal value As String)
                _plu = value
            End Set
        End Property

        Public Property Quantity As Decimal
            Get

                Return _quantity

            End Get
            Set(value As Decimal)
                _quantity = value
            End Set
        End Property

    End Class

    Public Class ProductMixSales : Implements ISalesReport

        ''' <summary>
        ''' File name prefix: LoadReports searches for "Z41*.REP".
        ''' </summary>
        Private Const _reportFileMask As String = "Z41"

        ''' <summary>
        ''' Shared across instances and built once, with only the PLUs code mapped.
        ''' </summary>
        Private Shared _reportHandlers As Dictionary(Of ReportDataCode, ReportDataHandler)

        Private _fileName As String
        Private _reportDate As Date
        Private _batchNumber As Integer
        Private _registerID As Integer
        Private _products As New List(Of ProductMixItem)

        Public Property BatchNumber As Integer Implements ISalesReport.BatchNumber
            Get
                Return _batchNumber
            End Get
            Set(ByVal value As Integer)
                _batchNumber = value
            End Set
        End Property

        Public Property RegisterID As Integer Implements ISalesReport.RegisterID
            Get
                Return _registerID
            End Get
            Set(value As Integer)
                _registerID = value
            End Set
        End Property

        Public Property ReportDate As Date Implements ISalesReport.ReportDate
            Get
                Return _reportDate
            End Get
            Set(ByVal value As Date)
                _reportDate = value
            End Set
        End Property

        Public ReadOnly Property FileName As String Implements ISalesReport.FileName
            Get
                Return _fileName
            End Get
        End Property

        Public ReadOnly Property FileMask As String Implements ISalesReport.FileMask
            Get
                Return _reportFileMask
            End Get
        End Property

        ''' <summary>
        ''' Settable, so the whole list can be replaced; PLUHandler appends to whichever list is
        ''' current.
        ''' </summary>
        Public Property Products As List(Of ProductMixItem)
            Get
                Return _products
            End Get
            Set(ByVal value As List(Of ProductMixItem))
                _products = value
            End Set
        End Property

        ''' <summary>
        ''' The handler map must exist before ParseReport runs. Parse exceptions escape to the
        ''' caller, which LoadReports logs.
        ''' </summary>
        Public Sub New(fileName As String)

            InitialiseHandlers()
            _fileName = fileName
            ParseReport(Me, _reportHandlers)

        End Sub

        ''' <summary>
        ''' Only the folder of filePath is searched, and results are appended to reports without
        ''' clearing it.
        ''' </summary>
        Public Shared Sub LoadReports(filePath As String, ByVal reports As List(Of ISalesReport))

            ' Load the matching report files from the folder of the given file path
            Dim files = (New DirectoryInfo(Path.GetDirectoryName(filePath))).GetFiles(Path.GetFileName($"{_reportFileMask}*.REP"))

            If Not files.Length = 0 Then

                For Each file In files

                    Try
                        reports.Add(New ProductMixSales(file.FullName))
                    Catch ex As Exception

                        LogEvent(EventLogEntryType.Error, "Uniwell: Exception occurred parsing product mix report (File: {0}). Exception: {1}", file.FullName, ex.ToString)

                    End Try

                Next

            End If

        End Sub

        Private Shared Sub InitialiseHandlers()
            If _reportHandlers Is Nothing OrElse _reportHandlers.Count <= 0 Then

                _reportHandlers = New Dictionary(Of ReportDataCode, ReportDataHandler)

                _reportHandlers.Add(ReportDataCode.PLUs, AddressOf PLUHandler)

            End If
        End Sub

        ''' <summary>
        ''' Reads fields 1 to 3 into PLU, quantity and amount, passing an empty string and zeros as
        ''' defaults. It throws for any other report type and otherwise always returns True.
        ''' </summary>
        Friend Shared Function PLUHandler(ByVal saleReport As ISalesReport, ByVal reportData As List(Of String)) As Boolean

            If Not TypeOf saleReport Is ProductMixSales Then Throw New InvalidCastException("The 'saleReport' argument is not a ProductMixSales object.")

            Dim mixReport = CType(saleReport, ProductMixSales)

            Dim product As New ProductMixItem

            GetValue(reportData, 1, product.PLU, String.Empty)
            GetValue(reportData, 2, product.Quantity, 0D)
            GetValue(reportData, 3, product.Amount, 0D)

            mixReport.Products.Add(product)

            Return True
        End Function

        ''' <summary>
        ''' Add the product mix report to the transaction database
        ''' </summary>
        ''' <param name="entityID">Entity ID</param>
        ''' <returns>Boolean success</returns>
        Public Function Add(entityID As Integer) As Boolean Implements ISalesReport.Add

            ' A report whose date was never set is not written and reports failure.
            If _reportDate = Date.MinValue Then

                Return False

            End If

            ' The same report type always yields the ID used below for the duplicate check and for
            ' every row.
            Dim transactionID As Integer = CreateTransactionID(ReportType.ProductMix, 0)

            ' Check if we already have this report logged - if so, we can ignore this one
            If Not CheckUnique(transactionID, _reportDate, 0, _registerID) Then

                ' A report already stored for this transaction ID, date and register counts as
                ' success, so reloading a file adds no duplicate rows.
                Return True

            End If

            Dim atomic As Boolean = True

            Try

                OpenSqlConnection()
                OpenSqlTransaction()
                ' The summary row carries zero for amount and quantity; the figures are in the
                ' item rows written after it under the same transaction ID.
                AddRowDB(RecordType.Summary, "Close", entityID, transactionID,
                         _registerID, _reportDate, 0, String.Empty, 0D, 0D,
                         String.Empty, 0L, 0, _reportDate, 0, 0D)

                ' Every item uses the report date as its time. An empty Products list still writes
                ' the summary row.
                For Each item In _products

                    AddRowDB(RecordType.Item, String.Empty, entityID, transactionID,
                             _registerID, _reportDate, 0, String.Empty, item.Amount, item.Quantity,
                             item.PLU, 0L, 0, _reportDate, 0, 0D)

                Next

            Catch ex As Exception

                LogEvent(EventLogEntryType.Error, "Uniwell: Exception occurred adding product mix report (date: {0} Batch # {1}). Exception: {2}",
                         _reportDate.ToString($"yyyy-MM-dd HH:mm:ss"), _batchNumber, ex.ToString)
                atomic = False

            Finally

                ' Commits only when no step failed, so one failing item also undoes the summary
                ' row and all other items.
                CloseSqlTransaction(atomic)
                CloseSqlConnection()

            End Try

            Return atomic

        End Function

    End Class

End Namespace
