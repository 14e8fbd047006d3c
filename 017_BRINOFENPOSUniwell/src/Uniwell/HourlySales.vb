' Reads hourly sales report files and stores their time segments as summary rows in the
' transaction database. LoadReports scans a folder for matching files and builds one HourlySales
' per file. The constructor registers a shared handler map and passes itself to ParseReport, where
' the handler for ReportDataCode.Hourly turns each record into an HourlySalesSegment in Segments.
' Add must then be called with ReportDate already set: it converts each segment number into a
' clock time and inserts one row per segment not already stored, each in its own transaction.
Imports System.IO
Imports BRINOFEN.POS.Common
Imports BRINOFEN.POS.Uniwell.Uniwell.DataHelper

Namespace Uniwell

    Public Class HourlySales : Implements ISalesReport

        ''' <summary>
        ''' File name prefix: LoadReports searches for "Z06*.REP", and FileMask returns this value.
        ''' </summary>
        Private Const _reportFileMask As String = "Z06"

        ''' <summary>
        ''' Shared by all instances and filled on first construction, mapping a report data code to
        ''' the routine that reads it. Only the Hourly code is registered here.
        ''' </summary>
        Private Shared _reportHandlers As Dictionary(Of ReportDataCode, ReportDataHandler)
        ''' <summary>
        ''' Minutes per segment; GetDateSegment multiplies segment numbers by this.
        ''' </summary>
        Private Const _segmentDuration As Integer = 15

        Private _fileName As String
        Private _reportDate As DateTime
        Private _batchNumber As Integer
        Private _registerID As Integer
        ''' <summary>
        ''' Filled in file order by HourlySegmentHandler, including segments whose values are all
        ''' zero.
        ''' </summary>
        Private _segments As New List(Of HourlySalesSegment)

        ''' <summary>
        ''' Offset from the report date: a report date at midnight and segment 5 give 5 × 15 = 75
        ''' minutes, so 01:15. Segment 0 maps to the report date itself.
        ''' </summary>
        Private Function GetDateSegment(segmentNo As Integer) As DateTime
            'Converting segment number to time by working out time in minutes from the current report date/time
            Dim minutes = segmentNo * _segmentDuration
            Return _reportDate.AddMinutes(minutes)
        End Function

        Public Property BatchNumber As Integer Implements ISalesReport.BatchNumber
            Get
                Return _batchNumber
            End Get
            Set(value As Integer)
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

        Public ReadOnly Property Segments As List(Of HourlySalesSegment)
            Get
                Return _segments
            End Get
        End Property

        Public Property ReportDate As Date Implements ISalesReport.ReportDate
            Get
                Return _reportDate
            End Get
            Set(ByVal value As Date)
                _reportDate = value
            End Set
        End Property

        ''' <summary>
        ''' The handler map must exist before ParseReport runs, so InitialiseHandlers comes first,
        ''' and _fileName is set before parsing because ParseReport receives the whole instance. A
        ''' parse exception escapes the constructor.
        ''' </summary>
        Public Sub New(fileName As String)

            InitialiseHandlers()
            _fileName = fileName
            ParseReport(Me, _reportHandlers)

        End Sub

        ''' <summary>
        ''' The file name part of filePath is ignored and only its folder is searched. New reports
        ''' are appended to reports, which is not cleared first.
        ''' </summary>
        Public Shared Sub LoadReports(filePath As String, ByVal reports As List(Of ISalesReport))

            ' Load the matching report files from the folder of the given file path
            Dim files = (New DirectoryInfo(Path.GetDirectoryName(filePath))).GetFiles(Path.GetFileName($"{_reportFileMask}*.REP"))

            If Not files.Length = 0 Then

                For Each file In files

                    ' A file that fails to parse is logged and skipped, so the remaining files
                    ' still load.
                    Try
                        reports.Add(New HourlySales(file.FullName))
                    Catch ex As Exception

                        LogEvent(EventLogEntryType.Error, "Uniwell: Exception occurred parsing hourly sales report (File: {0}). Exception: {1}", file.FullName, ex.ToString)

                    End Try

                Next

            End If

        End Sub

        Private Shared Sub InitialiseHandlers()
            ' Runs on every construction but builds the map only when it is absent or empty.
            If _reportHandlers Is Nothing OrElse _reportHandlers.Count <= 0 Then

                _reportHandlers = New Dictionary(Of ReportDataCode, ReportDataHandler)

                _reportHandlers.Add(ReportDataCode.Hourly, AddressOf HourlySegmentHandler)

            End If
        End Sub

        ''' <summary>
        ''' Reads fields 1 to 4 of a record into segment number, quantity, amount and person count,
        ''' passing zero as the default for each. It throws for any other report type and otherwise
        ''' always returns True.
        ''' </summary>
        Friend Shared Function HourlySegmentHandler(ByVal saleReport As ISalesReport, ByVal reportData As List(Of String)) As Boolean

            If Not TypeOf saleReport Is HourlySales Then Throw New InvalidCastException("The 'saleReport' argument is not a HourlySales object.")

            Dim hourlySaleReport = CType(saleReport, HourlySales)

            Dim segment As New HourlySalesSegment

            GetValue(reportData, 1, segment.SegmentNumber, 0)
            GetValue(reportData, 2, segment.Quantity, 0D)
            GetValue(reportData, 3, segment.Amount, 0D)
            GetValue(reportData, 4, segment.PersonCount, 0)

            'We will add all segments so 0 in all values so we keep them in order
            'That way they can be used for the reset.
            hourlySaleReport.Segments.Add(segment)

            Return True
        End Function

        ''' <summary>
        ''' Add the hourly sales report to the transaction database
        ''' </summary>
        ''' <param name="entityID">Entity ID</param>
        ''' <returns>Boolean success</returns>
        Public Function Add(entityID As Integer) As Boolean Implements ISalesReport.Add

            ' A report whose date was never set is not written and reports failure.
            If _reportDate = Date.MinValue Then

                Return False

            End If

            ' One transaction ID serves every segment of the report; segments are told apart by
            ' their computed time.
            Dim transactionID As Integer = CreateTransactionID(ReportType.HourlySales, 0)
            Dim atomic As Boolean = True

            Try

                For Each segment As HourlySalesSegment In _segments

                    ' The uniqueness check below keys on transaction ID, segment time and
                    ' register, so re-importing a file skips segments already stored without
                    ' counting as a failure.
                    Dim time = GetDateSegment(segment.SegmentNumber)

                    'Check if the data already exists before inserting it.
                    If Not CheckUnique(transactionID, time, 0, _registerID) Then Continue For

                    Dim commitSegment As Boolean = True
                    ' Each segment gets its own connection and transaction, so segments stored
                    ' earlier stay committed when a later one fails.
                    Try

                        OpenSqlConnection()
                        OpenSqlTransaction()
                        ' Only the segment's amount and number are written; Quantity and
                        ' PersonCount are not passed.
                        AddRowDB(RecordType.Summary, "Close", entityID, transactionID,
                                 _registerID, time, 0, String.Empty, segment.Amount, 0D,
                                 String.Empty, 0L, segment.SegmentNumber, _reportDate, 0, 0D)

                    Catch ex As Exception

                        LogEvent(EventLogEntryType.Error, "Uniwell: Exception occurred adding hourly segment (segment time: {0} Batch # {1}). Exception: {2}",
                                 time.ToString($"yyyy-MM-dd HH:mm:ss"), _batchNumber, ex.ToString)
                        ' Only this segment is rolled back; the method still returns False.
                        commitSegment = False
                        atomic = False

                    Finally

                        ' Runs on success and failure alike, so the connection is closed before
                        ' the next segment opens another.
                        CloseSqlTransaction(commitSegment)
                        CloseSqlConnection()

                    End Try

                Next

            Catch ex As Exception

                ' Reached for failures outside the per-segment try, such as in the uniqueness
                ' check; these end the loop for the remaining segments.
                LogEvent(EventLogEntryType.Error, "Uniwell: Exception occurred adding hourly sales report (date: {0} Batch # {1}). Exception: {2}",
                         _reportDate.ToString($"yyyy-MM-dd HH:mm:ss"), _batchNumber, ex.ToString)
                atomic = False

            End Try

            ' True when every segment was stored or already present, which includes a report with
            ' no segments.
            Return atomic

        End Function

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

    End Class

    ''' <summary>
    ''' One time slot of an hourly report. SegmentNumber counts slots of fifteen minutes from the
    ''' report date, and all values start at zero.
    ''' </summary>
    Public Class HourlySalesSegment

        Private _segmentNumber As Integer = 0
        Private _quantity As Decimal = 0
        Private _amount As Decimal = 0
        Private _personCount As Integer = 0

        Private _pollDate As Date = Date.MinValue

        Public Property Quantity As Decimal
            Get
                Return _quantity
            End Get
            Set(ByVal value As Decimal)
                _quantity = value
            End Set
        End Property

        Public Property Amount() As Decimal
            Get
                Return _amount
            End Get
            Set(ByVal value As Decimal)
                _amount = value
            End Set
        End Property

        Public Property PersonCount() As Integer
            Get
                Return _personCount
            End Get
            Set(ByVal value As Integer)
                _personCount = value
            End Set
        End Property

        Public Property SegmentNumber() As Integer
            Get
                Return _segmentNumber
            End Get
            Set(ByVal value As Integer)
                _segmentNumber = value
            End Set
        End Property

    End Class

End Namespace
