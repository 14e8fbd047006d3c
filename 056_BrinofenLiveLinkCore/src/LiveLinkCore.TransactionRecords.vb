#Region " Imports "
Imports Microsoft.VisualBasic
Imports System.Text
Imports System.Security.Cryptography
Imports System.Web
Imports System.Data
Imports System.Data.Sql
Imports System.Security.Principal
Imports System.Diagnostics

Imports Brinofen.POS.Common
Imports RENVATEC.Utilities
Imports Brinofen.Configuration
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.BusinessObjects.DORLEZA
Imports Brinofen.LiveLink.Interface
Imports Brinofen.LiveLink.Core.LiveLinkCore
Imports SR = Microsoft.AspNet.SignalR
Imports LL = Brinofen.Services.LiveLink

#End Region

Partial Public Class LiveLinkCore
    Implements Brinofen.LiveLink.Interface.ILiveLinkCore

#Region " Methods "

    ''' <summary>
    ''' Builds the SELECT text that returns the unsynced (Synced = 0) tbSalesMain rows of the
    ''' transaction described by HeaderRow. The SQL dialect and filter keys depend on the POS type.
    ''' Most branches tag the header ('H') row with myOrder 1 and the other rows with higher values,
    ''' then sort by ParentID and SalesMainID so that parents come before children. sFieldList is
    ''' inserted verbatim as the column list; the QUICKEN branch ignores it and selects *.
    ''' </summary>
    Public Shared Function sqlSelectAllRecordsForTransaction _
    ( _
        ByVal sPosType As String, _
        ByVal UseODBC As Boolean, _
        ByVal HeaderRow As DataRow, _
        ByVal sFieldList As String _
    ) As String
        Dim sRC As String
        Try
            ' TransactionID is concatenated without quotes, so its text must be numeric. A missing
            ' column throws, which the Catch below turns into an empty result.
            Dim lTransactionID As String = HeaderRow("TransactionID").ToString
            ' The POS type match ignores case and surrounding spaces, so " aloha " selects the
            ' ALOHA branch. A Nothing sPosType throws and yields "" through the Catch.
            Select Case sPosType.Trim.ToUpper

                Case "QUICKEN"

                    ' QUICKEN uses #...# date delimiters around Date_Time, formatted as day,
                    ' abbreviated month and four-digit year with 24-hour time. The month
                    ' abbreviation comes from the current thread culture.
                    sRC = "Select * from tbSalesMain Where (TransactionID=" & lTransactionID & ") AND (Synced = 0) "
                    sRC = sRC & " AND  (Date_Time=#" & Format(HeaderRow("Date_Time"), "dd-MMM-yyyy HH:mm:ss") & "#) "
                    'Need sort in order to build the hierarchical structure on the web. 
                    sRC = sRC & "Order by Sequence_Number"

                Case "ALOHA"
                    ' Two halves are joined by UNION ALL: the header row tagged 1, everything else
                    ' tagged 2. Each half repeats the TransactionID, TransactionVersion, PollDate
                    ' and BusinessDay filters. The RecordType IN list is appended after the second
                    ' half, so it only restricts the non-header rows.
                    sRC = "Select 1 as myOrder, " & sFieldList & " from tbSalesMain Where (TransactionID=" & lTransactionID & ") AND (TransactionVersion=" & HeaderRow("TransactionVersion").ToString & ") and (RecordType = 'H') AND (Synced = 0) "
                    ' PollDate is converted to DATETIME on the server and compared with the
                    ' header's value re-formatted as text. This means the stored text and the
                    ' header value only need to describe the same instant, not match character for
                    ' character.
                    sRC = sRC & "AND (CONVERT(DATETIME, PollDate)='" & Format(CDate(HeaderRow("PollDate")), "dd-MMM-yyyy HH:mm:ss") & "') "
                    sRC = sRC & $" AND (BusinessDay = '{HeaderRow("BusinessDay"):yyyy-MM-dd}')"
                    sRC = sRC & "UNION ALL Select 2 as myOrder, " & sFieldList & " from tbSalesMain Where (TransactionID=" & lTransactionID & ") AND (TransactionVersion=" & HeaderRow("TransactionVersion").ToString & ") and (RecordType <> 'H') AND (Synced = 0) "
                    sRC = sRC & "AND (CONVERT(DATETIME, PollDate)='" & Format(CDate(HeaderRow("PollDate")), "dd-MMM-yyyy HH:mm:ss") & "') "
                    'Need all the IV record for the transaction.
                    sRC = sRC & " AND (RecordType IN ('H', 'I', 'F', 'C', 'X', 'S', 'V', 'M', 'IM', 'SI', 'TLD', 'FUEL', 'VALIDATION', 'P', 'IV', 'STOREDVALUE', 'DELIVERYGRID')) "
                    sRC = sRC & $" AND (BusinessDay = '{HeaderRow("BusinessDay"):yyyy-MM-dd}')"
                    'Need sort in order to build the hierarchical structure on the web. 
                    If UseODBC Then
                        ' Under ODBC the first sort key is given by position; position 1 is the
                        ' myOrder column, so the ordering matches the non-ODBC branch.
                        sRC = sRC & "Order by 1, ParentID, SalesMainID"
                    Else
                        sRC = sRC & "Order by myOrder, ParentID, SalesMainID"
                    End If

                ' These types key only on TransactionId and TransactionVersion, with no PollDate
                ' or BusinessDay filter. Otherwise the query has the same two-part shape as ALOHA.
                Case "MICROS", "PIXELPOINT", "PCAMERICA", "SIGNATURE", "COMPRIS", "INTOUCH", "PAREXALT4", "SILVERWARE", "OCTANE"

                    sRC = "Select 1 as myOrder, " & sFieldList & " from tbSalesMain Where (TransactionId =" & lTransactionID & ") AND (TransactionVersion = " & HeaderRow("TransactionVersion").ToString & ") AND (RecordType = 'H') AND (Synced = 0) "
                    sRC = sRC & "UNION ALL Select 2 as myOrder, " & sFieldList & " from tbSalesMain Where (TransactionId =" & lTransactionID & ") AND (TransactionVersion = " & HeaderRow("TransactionVersion").ToString & ") AND (RecordType <> 'H') AND (Synced = 0) "
                    sRC = sRC & " AND (RecordType IN ('H', 'I', 'F', 'C', 'X', 'S', 'V', 'M', 'IM', 'SI', 'TLD', 'FUEL', 'VALIDATION', 'P', 'IV', 'STOREDVALUE', 'DELIVERYGRID')) "
                    'Need sort in order to build the hierarchical structure on the web. 
                    If UseODBC Then
                        ' Output column 1 is myOrder, so ordinals 22 and 2 mean the 21st and 1st
                        ' fields of sFieldList. The ODBC ordering therefore depends on the order
                        ' of sFieldList, while the other path sorts on ParentId and SalesMainID by
                        ' name.
                        sRC = sRC & "Order by 1, 22, 2"
                    Else
                        sRC = sRC & "Order by myOrder, ParentId, SalesMainID"
                    End If

                ' This is a single SELECT whose CASE ranks H=1, I=2, IM=3, F=4 and anything else
                ' 5. For example, an 'F' row sorts after an 'IM' row even if its SalesMainID is
                ' lower. This branch also filters on RegisterID.
                Case "NEWPOS", "IPOS"
                    Dim sbTransactionSql As New StringBuilder(1024)
                    Dim sPollDateString As String = EscapeSqlLiteral(HeaderRow("PollDate").ToString)
                    Dim lRegisterID As Integer = MxDataUtility.IntegerValue(HeaderRow("RegisterID"), 0)
                    ' The version and register come from MxDataUtility.IntegerValue with 0 as the
                    ' fallback argument, so they are emitted as bare integers.
                    Dim lTransactionVersion As Integer = MxDataUtility.IntegerValue(HeaderRow("TransactionVersion"), 0)

                    sbTransactionSql.AppendFormat("select (case recordtype when 'H' then 1 when 'I' then 2 when 'IM' then 3 when 'F' then 4 else 5 end) as myOrder, {0} {1}", sFieldList, vbNewLine)
                    sbTransactionSql.AppendFormat("FROM tbSalesMain WHERE (TransactionID = {0} AND PollDate = '{1}' AND RegisterID = {2} AND TransactionVersion = {3}) {4}", lTransactionID, sPollDateString, lRegisterID, lTransactionVersion, vbNewLine)
                    sbTransactionSql.AppendFormat("AND (Synced = 0) {0}", vbNewLine)
                    sbTransactionSql.AppendFormat("ORDER BY myOrder, ParentId, SalesMainID {0}", vbNewLine)
                    sRC = sbTransactionSql.ToString

                Case "MICROSOFTRMS"
                    Dim sbTransactionSql As New StringBuilder(1024)

                    Dim sPollDateString As String = EscapeSqlLiteral(HeaderRow("PollDate").ToString)
                    Dim lTransactionVersion As Integer = MxDataUtility.IntegerValue(HeaderRow("TransactionVersion"), 0)

                    sbTransactionSql.AppendFormat("SELECT 1 AS myOrder, {0} {1}", sFieldList, vbNewLine)
                    ' TransactionVersion is written as a quoted literal, which leaves the
                    ' comparison to the server's implicit conversion. There is no RegisterID
                    ' filter, and the sort is by alias whatever UseODBC is.
                    sbTransactionSql.AppendFormat("FROM tbSalesMain WHERE (TransactionID = {0} AND PollDate = '{1}' AND TransactionVersion = '{2}') {3}", lTransactionID, sPollDateString, lTransactionVersion, vbNewLine)
                    sbTransactionSql.AppendFormat("AND (RecordType = 'H') AND (Synced = 0) {0}", vbNewLine)
                    sbTransactionSql.AppendFormat("UNION ALL Select 2 as myOrder, {0} {1}", sFieldList, vbNewLine)
                    sbTransactionSql.AppendFormat("FROM tbSalesMain WHERE (TransactionID = {0} AND PollDate = '{1}' AND TransactionVersion = '{2}') {3}", lTransactionID, sPollDateString, lTransactionVersion, vbNewLine)
                    sbTransactionSql.AppendFormat("AND (RecordType <> 'H') AND (Synced = 0) {0}", vbNewLine)
                    sbTransactionSql.AppendFormat("ORDER BY myOrder, ParentId, SalesMainID {0}", vbNewLine)

                    sRC = sbTransactionSql.ToString
                Case "ICG"
                    '-- ICG can split a transaction into multiple subtypes. The fix is we need send new sales to PosBO
                    '-- based on different subtype.
                    Dim sbTransactionSql As New StringBuilder(1024)

                    Dim sPollDateString As String = EscapeSqlLiteral(HeaderRow("PollDate").ToString)
                    ' SubTypeDescription is escaped like PollDate because it is placed inside
                    ' quotes.
                    Dim sSubTypeDescription As String = EscapeSqlLiteral(HeaderRow("SubTypeDescription").ToString)
                    Dim lTransactionVersion As Integer = MxDataUtility.IntegerValue(HeaderRow("TransactionVersion"), 0)
                    sbTransactionSql.AppendFormat("SELECT 1 AS myOrder, {0} {1}", sFieldList, vbNewLine)
                    sbTransactionSql.AppendFormat("FROM tbSalesMain WHERE (TransactionID = {0} AND TransactionVersion = {1} AND PollDate = '{2}' AND SubTypeDescription = '{3}') {4}", lTransactionID, lTransactionVersion, sPollDateString, sSubTypeDescription, vbNewLine)
                    sbTransactionSql.AppendFormat("AND (RecordType = 'H') AND (Synced = 0) {0}", vbNewLine)
                    sbTransactionSql.AppendFormat("UNION ALL Select 2 as myOrder, {0} {1}", sFieldList, vbNewLine)
                    sbTransactionSql.AppendFormat("FROM tbSalesMain WHERE (TransactionID = {0} AND TransactionVersion = {1} AND PollDate = '{2}' AND SubTypeDescription = '{3}') {4}", lTransactionID, lTransactionVersion, sPollDateString, sSubTypeDescription, vbNewLine)
                    sbTransactionSql.AppendFormat("AND (RecordType <> 'H') AND (Synced = 0) {0}", vbNewLine)
                    ' Only myOrder is sorted here, so the query itself sets no order among the
                    ' non-header rows of one subtype.
                    sbTransactionSql.AppendFormat("ORDER BY myOrder {0}", vbNewLine)

                    sRC = sbTransactionSql.ToString

                Case "PARJOURNAL", "PAN7700"
                    Dim sbTransactionSql As New StringBuilder(1024)

                    sbTransactionSql.AppendFormat("SELECT 1 AS myOrder, {0} {1}", sFieldList, vbNewLine)
                    ' Only TransactionID and Synced = 0 are filtered, so every unsynced row with
                    ' that ID is returned whatever its poll date or version.
                    sbTransactionSql.AppendFormat("FROM tbSalesMain WHERE (TransactionID = {0}) {1}", lTransactionID, vbNewLine)
                    sbTransactionSql.AppendFormat("AND (RecordType = 'H') AND (Synced = 0) {0}", vbNewLine)
                    sbTransactionSql.AppendFormat("UNION ALL Select 2 as myOrder, {0} {1}", sFieldList, vbNewLine)
                    sbTransactionSql.AppendFormat("FROM tbSalesMain WHERE (TransactionID = {0}) {1}", lTransactionID, vbNewLine)
                    sbTransactionSql.AppendFormat("AND (RecordType <> 'H') AND (Synced = 0) {0}", vbNewLine)
                    If UseODBC Then
                        sbTransactionSql.AppendFormat("ORDER BY 1, ParentId, SalesMainID {0}", vbNewLine)
                    Else
                        sbTransactionSql.AppendFormat("ORDER BY myOrder, ParentId, SalesMainID {0}", vbNewLine)
                    End If

                    sRC = sbTransactionSql.ToString

                Case "RADIANT", "RPOS"
                    Dim sbTransactionSql As New StringBuilder(1024)
                    Dim sPollDateString As String = EscapeSqlLiteral(HeaderRow("PollDate").ToString)
                    Dim lTransactionVersion As Integer = MxDataUtility.IntegerValue(HeaderRow("TransactionVersion"), 0)

                    ' There is no UNION here; the CASE gives the header rank 1 and all other rows
                    ' rank 2 within one SELECT.
                    sbTransactionSql.AppendFormat("SELECT (CASE RecordType WHEN 'H' THEN 1 ELSE 2 END) AS myOrder, {0} {1}", sFieldList, vbNewLine)
                    sbTransactionSql.AppendFormat("FROM tbSalesMain WHERE (TransactionID = {0} AND PollDate = '{1}' AND TransactionVersion = '{2}') AND (Synced = 0) {3}", lTransactionID, sPollDateString, lTransactionVersion, vbNewLine)
                    'Radiant has multi sales in one pollrecord
                    If MxDataUtility.TryGetValueFromRow(Of DateTime)(HeaderRow, "BusinessDay", DateTime.MinValue) <> Nothing Then
                        sbTransactionSql.AppendFormat(" AND (BusinessDay = '{0:yyyy-MM-dd}')", HeaderRow("BusinessDay"))
                    End If
                    sbTransactionSql.AppendFormat("ORDER BY myOrder, ParentId, SalesMainID {0}", vbNewLine)

                    sRC = sbTransactionSql.ToString
                Case Else

                    Dim sbTransactionSql As New StringBuilder(1024)
                    Dim sPollDateString As String = EscapeSqlLiteral(HeaderRow("PollDate").ToString)
                    Dim lTransactionVersion As Integer = MxDataUtility.IntegerValue(HeaderRow("TransactionVersion"), 0) ' PCA 1.7 solved the problem of up to 3 sales in one polling.

                    ' The default shape is used for every POS type not named above: TransactionID,
                    ' PollDate and TransactionVersion with the two-rank CASE. ODBC sorts by
                    ' position 1, which is myOrder.
                    sbTransactionSql.AppendFormat("SELECT (CASE RecordType WHEN 'H' THEN 1 ELSE 2 END) AS myOrder, {0} {1}", sFieldList, vbNewLine)
                    sbTransactionSql.AppendFormat("FROM tbSalesMain WHERE (TransactionID = {0} AND PollDate = '{1}' AND TransactionVersion = '{2}') AND (Synced = 0) {3}", lTransactionID, sPollDateString, lTransactionVersion, vbNewLine)
                    If UseODBC Then
                        sbTransactionSql.AppendFormat("ORDER BY 1, ParentId, SalesMainID {0}", vbNewLine)
                    Else
                        sbTransactionSql.AppendFormat("ORDER BY myOrder, ParentId, SalesMainID {0}", vbNewLine)
                    End If

                    sRC = sbTransactionSql.ToString()
            End Select
        Catch ex As Exception
            ' The failure is logged as a warning, not rethrown. Callers receive "" and must check
            ' for it before executing the text.
            LogEvent("Error building transaction select for POS type " & sPosType & vbNewLine & "Exception: " & ex.Message, EventLogEntryType.Warning, 0)
            sRC = ""
        End Try
        Return sRC
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' literal; for example, ab'c
    ''' becomes ab''c. Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function EscapeSqlLiteral(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Remove the first Duplicate TransactionIDs By TransactionID and datetime (year ,month and day.)
    ''' </summary>
    ''' <param name="sPosType"></param>
    ''' <param name="UseODBC"></param>
    ''' <remarks></remarks>
    Public Shared Sub MarkDuplicateTransactionIdsAsErrors(ByVal sPosType As String, ByVal UseODBC As Boolean)
        ' Only CRATOS and RADIANT/RPOS do anything; any other POS type returns without work. The
        ' match ignores case and surrounding spaces.
        Select Case sPosType.ToUpper.Trim
            Case "CRATOS"
                Dim sSql As String = String.Empty
                Dim sErrorMessage As String = String.Empty
                Try
                    ' SET NOCOUNT ON suppresses the row-count messages of the batch's loop and
                    ' updates.
                    sSql = "SET NOCOUNT ON "
                    ' Step one copies PollDate into a NULL row from the row whose SalesMainId is
                    ' one lower with the same TransactionId, repeating while such pairs remain.
                    ' For example, with row 10 dated and rows 11 and 12 NULL, pass one fills 11
                    ' and pass two fills 12. This is needed because rows with a NULL PollDate
                    ' could never match the day comparison in step two.
                    sSql = sSql & "WHILE EXISTS("
                    sSql = sSql & "  SELECT A.SalesMainId "
                    sSql = sSql & "  FROM  tbSalesMain A JOIN tbSalesMain B "
                    sSql = sSql & "  ON A.SalesMainId = B.SalesMainId + 1 "
                    sSql = sSql & "  WHERE A.TransactionId = B.TransactionId "
                    sSql = sSql & "  AND A.PollDate IS NULL "
                    sSql = sSql & "  AND B.PollDate IS NOT NULL) "
                    sSql = sSql & "    UPDATE A SET PollDate = B.PollDate  "
                    sSql = sSql & "    FROM tbSalesMain A JOIN tbSalesMain B "
                    sSql = sSql & "    ON A.SalesMainId = B.SalesMainId + 1 "
                    sSql = sSql & "    WHERE A.TransactionId = B.TransactionId "
                    sSql = sSql & "    AND A.PollDate IS NULL "
                    sSql = sSql & "    AND B.PollDate IS NOT NULL "
                    ' Step two sets Synced=11 on every row, of any RecordType or Synced value,
                    ' whose SalesMainId is below the highest unsynced header of the same
                    ' TransactionId and day. The HAVING clause applies this only when that day has
                    ' more than one such header. For example, with unsynced headers 100 and 150
                    ' for one ID on one day, rows below 150 for that ID and day are marked and 150
                    ' is kept.
                    sSql = sSql & "Update tbSalesMain "
                    sSql = sSql & "SET Synced=11 "
                    sSql = sSql & "WHERE SalesMainId IN ( "
                    sSql = sSql & "  Select SalesMainId "
                    sSql = sSql & "  FROM tbSalesMain A "
                    sSql = sSql & "  WHERE SalesMainId < ( "
                    sSql = sSql & "    SELECT MAX(SalesMainId) As SalesMainId "
                    sSql = sSql & "    FROM tbsalesmain B "
                    sSql = sSql & "    Where Synced=0 AND RecordType = 'H' "
                    sSql = sSql & "    AND "
                    ' The day key concatenates the year, the month name from DateName and the
                    ' unpadded day number, so rows with different times on the same calendar day
                    ' compare equal.
                    sSql = sSql & "    (Convert(VarChar(15), DatePart(year, Convert(datetime, A.PollDate))) + "
                    sSql = sSql & "     DateName(month, Convert(datetime, A.PollDate)) + "
                    sSql = sSql & "     Convert(VarChar(15), DatePart(Day, Convert(datetime, A.PollDate)))) = "
                    sSql = sSql & "    (Convert(VarChar(15), DatePart(year, Convert(datetime, B.PollDate))) + "
                    sSql = sSql & "     DateName(month, Convert(datetime, B.PollDate)) + "
                    sSql = sSql & "     Convert(VarChar(15), DatePart(Day, Convert(datetime, B.PollDate)))) "
                    sSql = sSql & "    AND A.TransactionId = B.TransactionId "
                    sSql = sSql & "    GROUP BY TransactionId, "
                    sSql = sSql & "    Convert(VarChar(15), DatePart(year, Convert(datetime, PollDate))) + "
                    sSql = sSql & "    DateName(month, Convert(datetime, PollDate)) + "
                    sSql = sSql & "    Convert(VarChar(15), DatePart(Day, Convert(datetime, PollDate))) "
                    sSql = sSql & "    HAVING Count(TransactionId) > 1 "
                    sSql = sSql & "  ) "
                    sSql = sSql & ") "
                    If sSql <> String.Empty Then
                        ' A False result is logged with the error text and the full SQL. Neither
                        ' this nor an exception is passed back to the caller.
                        If Not RENVATECGeneric_Execute(UseODBC, sSql, sErrorMessage) Then
                            LogEvent("Error clearing duplicate TransactionIds" & vbNewLine & "Error: " & sErrorMessage & vbNewLine & "SQL: " & sSql, EventLogEntryType.Warning, 0)
                        End If
                    End If
                Catch ex As Exception
                    LogEvent("Error clearing duplicate TransactionIds" & vbNewLine & "Exception: " & ex.Message & vbNewLine & "SQL: " & sSql, EventLogEntryType.Warning, 0)
                End Try
            Case "RADIANT", "RPOS"
                ' For RADIANT/RPOS, duplicate detection is done by SalesMainService. Each returned
                ' entry is marked DuplicateTransaction using its EntityID, BusinessDay, PollDate,
                ' TransactionID and TransactionVersion, and is then reported through
                ' POSHelper.OnError. This branch has no Try, so an exception reaches the caller.
                Dim sales = LL.SalesMainService.ListDuplicateTransactions()
                For Each sl In sales
                    LL.SalesMainService.SetTransactionsSyncedStatus(sl.EntityID, sl.BusinessDay, sl.PollDate, sl.TransactionID, sl.TransactionVersion, Global.Brinofen.LiveLink.Data.SendDataHelper.Synced.DuplicateTransaction, Nothing)
                    POSHelper.OnError(sl.EntityID, "Duplicated Transactions Found in LiveLink Database", $"Found Duplicated Transactions with EntityID:{sl.EntityID}, BusinessDay:{sl.BusinessDay}, PollDate:{sl.PollDate}, TransactionID:{sl.TransactionID}, TransactionVersion:{sl.TransactionVersion}.", String.Empty)
                Next
        End Select
    End Sub

#End Region

End Class
