' Turns Micros 3700 employee shift totals into cashier open and close records for the sales
' import. The shared GetShifts queries the shift totals table for shifts that start or end within
' one day and adds one object per row to a list the caller owns. Add, called later through
' IMicros3700, writes an open record at the shift start with zero sales, then a close record at
' the shift end carrying the net sales total. Both records share one transaction ID, which is
' derived only from the shift's replication sequence.
Imports System.Data
Imports System.Text
Imports Brinofen.POS.Common
Imports RENVATEC.Utilities

Namespace Micros3700
   Friend Class MicrosEmpShift
      Implements IMicros3700

#Region " Declarations "

      ''' <summary>
      ''' Member names become the stored record subtype text through ToString, so renaming a member
      ''' changes the subtype written as 'CashierOpen' or 'CashierClose'.
      ''' </summary>
      Private Enum RecordSubType
         CashierOpen
         CashierClose
      End Enum

      ''' <summary>
      ''' Base offset for shift transaction IDs; CreateTransactionID combines it with the negated
      ''' sequence below.
      ''' </summary>
      Private Const _shiftTransactionIDStart As Integer = 2000000
      Private _employeeShiftSequenceNo As Integer
      Private _employeeNumber As Integer
      Private _openTime As DateTime
      Private _closeTime As DateTime
      Private _shiftNumber As Integer
      Private _totalSales As Decimal

#End Region

#Region " Properties "

      Public ReadOnly Property EmployeeNumber As Integer
         Get
            Return Me._employeeNumber
         End Get
      End Property
      Public ReadOnly Property ShiftNumber As Integer
         Get
            Return Me._shiftNumber
         End Get
      End Property
      Public ReadOnly Property TotalSales As Decimal
         Get
            Return Me._totalSales
         End Get
      End Property
      Public ReadOnly Property OpenTime As DateTime
         Get
            Return Me._openTime
         End Get
      End Property
      Public ReadOnly Property CloseTime As DateTime
         Get
            Return Me._closeTime
         End Get
      End Property

#End Region

#Region " Construction and Destructions "

      Public Sub New(row As DataRow)
         ' Stored negated so that CreateTransactionID can add it to the offset; a missing value
         ' defaults to 0, which gives the ID -2000000.
         Me._employeeShiftSequenceNo = (MxDataUtility.IntegerValue(row.Item("em_ttl_repl_seq"), 0) * -1)
            Me._employeeNumber = MxDataUtility.IntegerValue(row.Item("emp_seq"), 0)
            Me._shiftNumber = MxDataUtility.IntegerValue(row.Item("shift_seq"), 0)
            Me._openTime = MxDataUtility.DateTimeValue(row.Item("shift_start_time"))
            Me._closeTime = MxDataUtility.DateTimeValue(row.Item("shift_end_time"))
            Me._totalSales = MxDataUtility.DecimalValue(row.Item("net_sls_ttl"))
      End Sub

#End Region

#Region " Public Methods "
      Public Sub Add(entityId As Integer) Implements IMicros3700.Add
         ' Open is written before close; each goes through its own uniqueness check and import, so
         ' one can succeed while the other is skipped or marked as error.
         Add(entityId, RecordSubType.CashierOpen, Me._openTime, decimal.Zero)
         Add(entityId, RecordSubType.CashierClose, Me._closeTime, Me._totalSales)
      End Sub

#End Region

#Region " Private Methods "
      Private Sub Add(entityId As Integer, subType As RecordSubType, pollDate As DateTime, sales As Decimal)
         Dim result As Boolean = True

         Dim transactionId = CreateTransactionID()

         ' Imports only when CheckMicrosUnique returns True for a 'C' record with this subtype and
         ' ID; otherwise nothing is written or marked.
         If Micros.CheckMicrosUnique("C", subType.ToString(), transactionId, entityId, 0, pollDate, 0) Then
            ' A header row ('H', 'VER2') precedes the detail row under the same ID. And, unlike
            ' AndAlso, still runs the second import after the first fails, and result stays False.
            result = result And Micros.ImportMicrosRow("H", "VER2", transactionId, entityId, 0, pollDate, 0, 0, 0, String.Empty, String.Empty, 0, 0, String.Empty, 0, 0, 0, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            ' Count 1 with the sales amount, which is zero for the open record.
            result = result And Micros.ImportMicrosRow("C", subType.ToString(), transactionId, entityId, 0, pollDate, 1, sales, 0, String.Empty, String.Empty, 0, 0, String.Empty, 0, 0, 0, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)


            ' A failed import marks the transaction as error; a successful one marks it ready to
            ' send.
            If Not result Then
               LogEvent(EventLogEntryType.Error, "Micros 3700: Failed to add '{0}' transaction to tbSalesMain", subType.ToString())
               Micros.MarkAsError(transactionId, 0)
            Else
               Micros.MarkReadytoSend(transactionId)
            End If
         End If
      End Sub

      Private Function CreateTransactionID() As Integer
         ' Because the sequence is already negated, this equals sequence minus 2000000. For
         ' example, em_ttl_repl_seq 15 gives (2000000 + -15) * -1 = -1999985, so any positive
         ' sequence up to 1999999 yields a negative ID at or below -1.
         Return ((Me._shiftTransactionIDStart + Me._employeeShiftSequenceNo) * -1)
      End Function
      ''' <summary>
      ''' GetShift gets the Employee Shift data from Database. 
      ''' </summary>
      Public Shared Sub GetShifts(dataList As Generic.List(Of IMicros3700), queryDate As DateTime, tablePrefix As String)

         Dim list As New StringBuilder(1024)
         Dim errMsg As String = String.Empty

         Dim data As DataSet = Nothing

         ' The window is [queryDate, queryDate + 1 day). A shift is selected when either its start
         ' or its end falls inside it, so a shift crossing midnight is returned on both days.
         Dim methodParamEndDate = queryDate.AddDays(1)
         list.AppendLine("SELECT em_ttl_repl_seq ")
         list.AppendLine(",   emp_seq ")
         list.AppendLine(",   shift_seq ")
         list.AppendLine(",   shift_start_time ")
         list.AppendLine(",   shift_end_time ")
         list.AppendLine(",   net_sls_ttl ")
         list.AppendFormat("FROM {0}shift_rvc_emp_ttl ", tablePrefix)
         list.AppendLine("WHERE ")
         list.AppendFormat("   (shift_start_time>='{0}' AND shift_start_time<'{1}') {2}", queryDate.ToString("yyyyMMdd HH:mm:ss"), methodParamEndDate.ToString("yyyyMMdd HH:mm:ss"), vbCrLf)
         list.AppendFormat("OR (shift_end_time>='{0}' AND shift_end_time<'{1}') {2}", queryDate.ToString("yyyyMMdd HH:mm:ss"), methodParamEndDate.ToString("yyyyMMdd HH:mm:ss"), vbCrLf)
         list.AppendLine("ORDER BY ")
         list.AppendLine("    shift_seq")
         list.AppendLine(",   shift_start_time")
         ' A failed query throws with the driver's error text; an empty result leaves the list
         ' unchanged.
         If Not RENVATECGeneric_ListAll(True, list.ToString, "shift_rvc_emp_ttl", data, errMsg, True) Then
            Throw New MxException($"Failed to get employee shifts from table: shift_rvc_emp_ttl (Date: {queryDate.ToString("yyyyMMdd HH:mm:ss")}). Sybase error: {errMsg}")
         Else
            If (Not data Is Nothing) AndAlso (data.Tables.Count > 0) AndAlso (data.Tables(0).Rows.Count > 0) Then
               For Each row As DataRow In data.Tables(0).Rows
                  ' A row that fails to convert is logged and skipped, so the remaining shifts are
                  ' still collected.
                  Try
                     Dim s As New MicrosEmpShift(row)
                     dataList.Add(s)
                  Catch ex As Exception
                     LogEvent(EventLogEntryType.Error, "Micros3700: Exception occurred creating new Employee Shift object. Exception: {0}", ex.ToString)
                  End Try
               Next
            End If
         End If
      End Sub

#End Region

   End Class
End Namespace
