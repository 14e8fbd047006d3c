' Loads Micros 3700 transaction details of one detail type and one tender media type for a day,
' and imports each as a header row plus a detail row. GetDetail builds and runs the query,
' skipping training transactions and any whose header already exists in tbSalesmain. It wraps
' every returned row in an object added to the caller's list. Add then writes that object's rows,
' using the negated Micros transaction sequence as the ID and the record type and subtype the
' caller supplied.
Imports System.Data
Imports System.Text
Imports Brinofen.POS.Common
Imports RENVATEC.Utilities

Namespace Micros3700
   Public Class MicrosTransDetail
      Implements IMicros3700

#Region " Declarations "

      ''' <summary>
      ''' Each member's EnumClassName code is inserted into the query as the trans_dtl type filter.
      ''' </summary>
      Public Enum DtlType
         <EnumClassName("P")> PaidInOut
      End Enum

      ''' <summary>
      ''' These EnumClassName codes are matched against tmed_def.type to select paid-in, paid-out or
      ''' payment tender media.
      ''' </summary>
      Public Enum TmedType
         <EnumClassName("L")> PaidIn
         <EnumClassName("P")> PaidOut
         <EnumClassName("T")> Payment
      End Enum

      Private _transactionID As Integer
      Private _registerId As Integer
      Private _empSeq As Integer
      Private _firstName As String
      Private _lastName As String
      Private _startDateTime As Date
      Private _businessDate As Date
      Private _revenueCentreID As Integer
      Private _total As Decimal
      Private _count As Integer
      Private _detailID As Integer
      Private _detailName As String
      Private _refDetail As String
      Private _clerkName As String
      Private _recordType As String
      Private _recordSubType As String
      Private _category As String

#End Region

#Region " Construction and Destructions "
      Public Sub New(row As DataRow, recordType As String, recordSubType As String)

         ' The RegisterId column exists only when MicrosRegisterIdUseObjectNumber adds the
         ' workstation join, so it is read with a default of 0.
         Me._registerId = MxDataUtility.TryGetValueFromRow(row, "RegisterId", 0)
         Me._transactionID = MxDataUtility.IntegerValue(row.Item("TransactionID"), 0)
         Me._empSeq = MxDataUtility.IntegerValue(row.Item("emp_seq"), 0)
         Me._firstName = MxDataUtility.StringValue(row.Item("first_name"))
         Me._lastName = MxDataUtility.StringValue(row.Item("last_name"))
         Me._startDateTime = MxDataUtility.DateTimeValue(row.Item("start_date_tm"))
         Me._businessDate = MxDataUtility.DateTimeValue(row.Item("business_date"))
         Me._revenueCentreID = MxDataUtility.IntegerValue(row.Item("rvc_seq"))
         Me._total = MxDataUtility.DecimalValue(row.Item("chk_ttl"), 0D)
         Me._count = MxDataUtility.IntegerValue(row.Item("chk_cnt"), 0)
         Me._detailName = MxDataUtility.StringValue(row.Item("dtl_name"))
         Me._detailID = MxDataUtility.IntegerValue(row.Item("dtl_id"), 0)
         Me._refDetail = MxDataUtility.StringValue(row.Item("ref"))
         ' The column name comes from configuration; when the value is absent or empty, Add falls
         ' back to the detail name.
         Me._category = MxDataUtility.TryGetValueFromRow(row, LiveLinkConfiguration.MicrosTransDetailCategoryField, String.Empty)
         Me._recordType = recordType
         Me._recordSubType = recordSubType
         ' Trim removes the separating space when either name part is empty; if both are empty,
         ' the clerk name is empty.
         Me._clerkName = $"{Me._firstName} {Me._lastName}".Trim

      End Sub
#End Region

#Region " Methods "

      Public Sub Add(entityId As Integer) Implements IMicros3700.Add
         Dim result As Boolean = True

         ' Imports only when CheckMicrosUnique returns True for this type, subtype and ID;
         ' otherwise nothing is imported or re-marked.
         If Micros.CheckMicrosUnique(Me._recordType, Me._recordSubType, Me._transactionID, entityId, 0, Me._startDateTime, 0) Then
            ' The header row carries the register, employee, clerk name, revenue centre as text
            ' and business date; the detail row follows under the same ID.
            result = result And Micros.ImportMicrosRow("H", "VER2", Me._transactionID, entityId, Me._registerId, Me._startDateTime, 0, 0, Me._empSeq, Me._clerkName, String.Empty, 0, 0, Me._revenueCentreID.ToString(), 0, 0, 0, Me._businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
            ' Count and total come from the dtl row, and the name column uses the category when
            ' present, otherwise the detail name. And still evaluates the second import after the
            ' first fails.
            result = result And Micros.ImportMicrosRow(Me._recordType, Me._recordSubType, Me._transactionID, entityId, Me._registerId, Me._startDateTime, Me._count, Me._total, Me._empSeq, Me._clerkName, If(String.IsNullOrEmpty(Me._category), Me._detailName, Me._category), Me._detailID, 0, String.Empty, 0, 0, 0, Me._businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)

            ' Failure marks the transaction as error; success marks it ready to send.
            If Not result Then
               LogEvent(EventLogEntryType.Error, "Micros 3700: Failed to add '{0}' transaction to tbSalesMain (ID: {1})", Me._recordSubType, Me._transactionID)
               Micros.MarkAsError(Me._transactionID, 0)
            Else
               Micros.MarkReadytoSend(Me._transactionID)
            End If
         End If
      End Sub

#End Region

#Region " Shared Methods "
      Public Shared Sub GetDetail(dataList As Generic.List(Of IMicros3700), queryDate As DateTime, tablePrefix As String, revenueCentreFilterObjNumList As String, detail As DtlType, [type] As TmedType, recordType As String, recordSubType As String)
         Dim list As New StringBuilder(1024)
         Dim errMsg As String = String.Empty
         Dim data As DataSet = Nothing
         Dim endDate = queryDate.AddDays(1)

         ' IDs are the negated trans_seq, matching both the tbSalesmain anti-join below and the ID
         ' that Add writes. The configurable name columns are aliased to the fixed names the
         ' constructor reads.
         list.AppendFormat("SELECT T.trans_seq * -1 AS TransactionId, E.emp_seq, E.{0} first_name, E.{1} last_name, ", LiveLinkConfiguration.MicrosFirstNameField, LiveLinkConfiguration.MicrosLastNameField)
         list.AppendLine("T.start_date_tm, D.chk_ttl, D.chk_cnt, D.dtl_id, D.dtl_name, R.ref, T.rvc_seq, T.business_date ")
         If LiveLinkConfiguration.MicrosRegisterIdUseObjectNumber Then
            list.AppendLine(", UWS.obj_num as RegisterId ")
         End If
         list.AppendFormat("FROM {0}trans_dtl T {1}", tablePrefix, vbCrLf)
         list.AppendFormat("JOIN {0}dtl D {1}", tablePrefix, vbCrLf)
         list.AppendLine("ON D.trans_seq = T.trans_seq ")
         ' The detail type code sits in the inner join condition, where it filters rows the same
         ' way a WHERE clause would.
         list.AppendFormat("AND T.type='{0}' {1}", EnumUtils(Of DtlType).GetClassName(detail), vbCrLf)
         list.AppendFormat("JOIN {0}tmed_dtl TD {1}", tablePrefix, vbCrLf)
         list.AppendLine("ON TD.trans_seq = D.trans_seq ")
         list.AppendLine("AND TD.dtl_seq = D.dtl_seq ")
         list.AppendFormat("JOIN {0}tmed_def TM {1}", tablePrefix, vbCrLf)
         list.AppendLine("ON TM.tmed_seq = TD.tmed_seq ")
         ' The tender media type code means the inner joins drop any detail without a tender media
         ' record of that type.
         list.AppendFormat("AND TM.type = '{0}' {1}", EnumUtils(Of TmedType).GetClassName([type]), vbCrLf)
         If LiveLinkConfiguration.MicrosRegisterIdUseObjectNumber Then
            list.AppendFormat(" JOIN {0}uws_def UWS on T.uws_seq = UWS.uws_seq {1}", tablePrefix, vbCrLf)
         End If
         ' Outer joins leave reference and employee columns null when no match exists, rather than
         ' dropping the transaction.
         list.AppendFormat("LEFT OUTER JOIN {0}ref_dtl R {1}", tablePrefix, vbCrLf)
         list.AppendLine("ON R.trans_seq = T.trans_seq ")
         list.AppendFormat("LEFT OUTER JOIN {0}emp_def E {1}", tablePrefix, vbCrLf)
         list.AppendLine("ON T.trans_emp_seq = E.emp_seq ")
         ' Anti-join: transactions whose negated sequence already has an 'H' row in tbSalesmain
         ' are excluded, so each poll returns only transactions not yet imported.
         list.AppendLine("LEFT OUTER JOIN tbSalesmain S ")
         list.AppendLine("ON T.trans_seq * -1 = S.TransactionId AND S.RecordType = 'H' ")
         list.AppendLine("WHERE S.Transactionid IS NULL ")
         ' Training transactions are excluded, and the time window is [queryDate, queryDate + 1
         ' day).
         list.AppendLine("AND T.training_status = 0 ")
         list.AppendFormat("AND T.start_Date_tm >= '{0}' {1}", queryDate.ToString("yyyyMMdd HH:mm:ss"), vbCrLf)
         list.AppendFormat("AND T.start_Date_tm < '{0}' {1}", endDate.ToString("yyyyMMdd HH:mm:ss"), vbCrLf)
         ' Appends the revenue centre filter built from the object number list, applied to alias
         ' T.
         list.Append(Micros.GetRevenueCentreFilter(revenueCentreFilterObjNumList, "T"))

         ' A failed query throws with the error text; an empty result adds nothing.
         If Not RENVATECGeneric_ListAll(True, list.ToString, "trans_dtl", data, errMsg, True) Then
            Throw New MxException($"Failed to get transaction detail of type ({detail}) and sub type ({[type]}). (Date: {queryDate.ToString("yyyyMMdd HH:mm:ss")}). Sybase error: {errMsg}")
         Else
            If (Not data Is Nothing) AndAlso (data.Tables.Count > 0) AndAlso (data.Tables(0).Rows.Count > 0) Then
               For Each row As DataRow In data.Tables(0).Rows
                  ' Rows that fail to convert are logged and skipped, so the rest still load.
                  Try
                     Dim cash = New MicrosTransDetail(row, recordType, recordSubType)
                     dataList.Add(cash)
                  Catch ex As Exception
                     LogEvent(EventLogEntryType.Error, "Micros3700: Exception occurred getting transaction detail of type ({0}) and sub type ({1}). Exception: {2}", detail, [type], ex.ToString)
                  End Try
               Next
            End If
         End If
      End Sub

#End Region

   End Class
End Namespace
