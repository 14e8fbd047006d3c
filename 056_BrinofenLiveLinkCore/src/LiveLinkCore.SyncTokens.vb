Imports RENVATEC.Utilities
Imports Brinofen.LiveLink.Interface

Partial Public Class LiveLinkCore
    Implements ILiveLinkCore

    ''' <summary>
    ''' this will reset the Synctoken in tbsalesmain table
    ''' </summary>
    ''' <param name="sPosType"></param>
    ''' <param name="HeaderRow"></param>
    ''' <param name="DataType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function sqlUpdateSyncToken(sPosType As String, HeaderRow As DataRow, Optional ByVal DataType As DataType = DataType.SalesData) As String
        ' The result starts empty and stays empty for a DataType other than SalesData or
        ' AttendanceData, so callers must treat an empty string as "no statement".
        Dim sql As String = String.Empty
        Try

            'Adding the datatype case
            Select Case DataType

                Case DataType.SalesData

                    ' Only rows whose SyncToken is still null receive the new GUID, so running the
                    ' statement again leaves tokens that were already assigned in place.
                    ' TransactionID is inserted unquoted and must therefore be numeric text.
                    sql = "Update tbSalesMain set SyncToken ='" & Guid.NewGuid().ToString() & "' " & _
                    "where (TransactionId =" & HeaderRow("TransactionID").ToString() & ") And (SyncToken is Null) "
                    ' The POS type is trimmed and upper-cased before matching, so " aloha "
                    ' selects the ALOHA branch. Each branch adds the columns that single out one
                    ' transaction for that POS.
                    Select Case sPosType.Trim.ToUpper
                        Case "QUICKEN"
                            ' This branch is the only one that wraps the date in # delimiters
                            ' instead of quotes. Format renders the month as an abbreviated name
                            ' taken from the current thread culture.
                            sql &= " AND  (Date_Time=#" & Format((HeaderRow("Date_Time")), "dd-MMM-yyyy HH:mm:ss") & "#) "
                        Case "ALOHA"
                            ' CDate throws on a null or non-date PollDate. The Catch below then
                            ' turns the whole result into an empty string.
                            sql &= " AND (CONVERT(DATETIME, PollDate)='" & Format(CDate(HeaderRow("PollDate")), "dd-MMM-yyyy HH:mm:ss") & "') "
                            sql &= " AND (TransactionVersion = " & HeaderRow("TransactionVersion").ToString & ")"
                            ' Filtering based on business day from Polldate 
                            sql &= String.Format(" AND (BusinessDay = '{0}')", SqlText(String.Format("{0:yyyy-MM-dd}", HeaderRow("BusinessDay"))))
                        ' These POS types compare only TransactionID and TransactionVersion, so
                        ' PollDate plays no part in the match.
                        Case "MICROS", "PIXELPOINT", "PCAMERICA", "SIGNATURE", "COMPRIS", "INTOUCH", "PAREXALT4", "SILVERWARE", "OCTANE"
                            sql &= " AND (TransactionVersion = " & HeaderRow("TransactionVersion").ToString & ")"

                        ' RegisterID and TransactionVersion are inserted without quotes, so both
                        ' must be numeric.
                        Case "NEWPOS", "IPOS"
                            ' Special case for NewPOS and iPOS, they use same code
                            ' NewPOS/SOS Multiple rows preference between transaction in Sales Feed
                            sql &= String.Format(" AND (RegisterID = {0})", HeaderRow("RegisterID"))
                            ' SqlText converts the raw PollDate with Convert.ToString. A DateTime
                            ' value is therefore written in the current culture's default format,
                            ' not a fixed pattern, and a DBNull becomes an empty literal.
                            sql &= String.Format(" AND (PollDate = '{0}')", SqlText(HeaderRow("PollDate")))
                            sql &= String.Format(" AND (TransactionVersion = {0})", HeaderRow("TransactionVersion"))

                        Case "MICROSOFTRMS"
                            ' MS RMS : No Offset in PollDate so excluded from processedb filter. For now only filtering on Transaction Version.
                            sql &= String.Format(" AND (PollDate = '{0}')", SqlText(HeaderRow("PollDate")))
                            sql &= String.Format(" AND (TransactionVersion = {0})", HeaderRow("TransactionVersion"))
                        Case "ICG"
                            ' TransactionVersion is passed through MxDataUtility.IntegerValue with
                            ' 0 as the default argument, where the other branches insert the raw
                            ' value. Each ICG clause ends with a trailing space.
                            sql &= String.Format(" AND (TransactionVersion = {0}) ", MxDataUtility.IntegerValue(HeaderRow("TransactionVersion"), 0))
                            sql &= String.Format(" AND (PollDate = '{0}') ", SqlText(HeaderRow("PollDate").ToString))
                            sql &= String.Format(" AND (SubTypeDescription = '{0}') ", SqlText(HeaderRow("SubTypeDescription").ToString))
                        Case "RADIANT", "RPOS"
                            sql &= String.Format(" AND (PollDate = '{0}')", SqlText(HeaderRow("PollDate")))
                            sql &= String.Format(" AND (TransactionVersion = {0})", HeaderRow("TransactionVersion"))
                            ' Filtering based on business day from Polldate 
                            sql &= String.Format(" AND (BusinessDay = '{0}')", SqlText(String.Format("{0:yyyy-MM-dd}", HeaderRow("BusinessDay"))))
                        ' Rows here are matched on TransactionID, a null SyncToken and record type
                        ' only.
                        Case "PARJOURNAL", "PAN7700"
                            ' No additional filter
                        Case Else
                            ' Any POS type not listed above falls through to here, including an
                            ' empty one. It is matched on PollDate and TransactionVersion.
                            sql &= String.Format(" AND (PollDate = '{0}')", SqlText(HeaderRow("PollDate")))
                            sql &= String.Format(" AND (TransactionVersion = {0})", HeaderRow("TransactionVersion"))
                    End Select
                    ' The record-type filter is appended after every sales branch. Rows of the
                    ' same transaction with any other RecordType keep a null SyncToken.
                    sql &= " AND (RecordType IN ('H', 'I', 'F', 'C', 'X', 'S', 'V', 'M', 'IM', 'SI', 'TLD', 'FUEL', 'VALIDATION', 'P', 'IV', 'STOREDVALUE', 'DELIVERYGRID'))"

                Case DataType.AttendanceData

                    ' Attendance rows are found by SalesMainId alone, with no POS-specific or
                    ' record-type filter.
                    sql = "Update tbSalesMain set SyncToken ='" & Guid.NewGuid().ToString() & "' " & _
                   "where (SalesMainId =" & HeaderRow("SalesMainID").ToString() & ") And (SyncToken is Null) "

            End Select
        Catch ex As Exception
            ' Any exception, such as a column missing from HeaderRow or a Nothing sPosType,
            ' produces an empty string rather than a partial statement.
            sql = ""
        End Try
        Return sql
    End Function

    ''' <summary>
    ''' this will fetch the Synctoken in tbsalesmain table
    ''' </summary>
    ''' <param name="sPosType"></param>
    ''' <param name="HeaderRow"></param>
    ''' <param name="DataType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function sqlGetSyncToken(sPosType As String, HeaderRow As DataRow, Optional ByVal DataType As DataType = DataType.SalesData) As String
        ' The filters must stay identical to those in sqlUpdateSyncToken, case for case. The
        ' select then reads the same rows that the update stamped, and a POS type changed in only
        ' one function would read different rows.
        Dim sql As String = String.Empty
        Try

            'Adding the datatype case
            Select Case DataType

                Case DataType.SalesData

                    ' Unlike the update, there is no "SyncToken is Null" test, so the select also
                    ' returns tokens that were assigned earlier.
                    sql = "SELECT SyncToken FROM tbSalesMain WHERE (TransactionId =" & HeaderRow("TransactionID").ToString() & ") "
                    Select Case sPosType.Trim.ToUpper
                        Case "QUICKEN"
                            sql &= " AND  (Date_Time=#" & Format((HeaderRow("Date_Time")), "dd-MMM-yyyy HH:mm:ss") & "#) "
                        Case "ALOHA"
                            ' As in the update, CDate makes a missing PollDate raise an exception,
                            ' so the function returns an empty string.
                            sql &= " AND (CONVERT(DATETIME, PollDate)='" & Format(CDate(HeaderRow("PollDate")), "dd-MMM-yyyy HH:mm:ss") & "') "
                            sql &= " AND (TransactionVersion = " & HeaderRow("TransactionVersion").ToString & ")"
                            ' Filtering based on business day from Polldate 
                            sql &= String.Format(" AND (BusinessDay = '{0}')", SqlText(String.Format("{0:yyyy-MM-dd}", HeaderRow("BusinessDay"))))
                        Case "MICROS", "PIXELPOINT", "PCAMERICA", "SIGNATURE", "COMPRIS", "INTOUCH", "PAREXALT4", "SILVERWARE", "OCTANE"
                            sql &= " AND (TransactionVersion = " & HeaderRow("TransactionVersion").ToString & ")"
                        ' The RegisterID value is inserted unquoted, the same way as in the
                        ' update.
                        Case "NEWPOS", "IPOS"
                            ' Special case for NewPOS and iPOS, they use same code
                            ' NewPOS/SOS Multiple rows preference between transaction in Sales Feed
                            sql &= String.Format(" AND (RegisterID = {0})", HeaderRow("RegisterID"))
                            sql &= String.Format(" AND (PollDate = '{0}')", SqlText(HeaderRow("PollDate")))
                            sql &= String.Format(" AND (TransactionVersion = {0})", HeaderRow("TransactionVersion"))

                        Case "MICROSOFTRMS"
                            ' MS RMS : No Offset in PollDate so excluded from processedb filter. For now only filtering on Transaction Version.
                            sql &= String.Format(" AND (PollDate = '{0}')", SqlText(HeaderRow("PollDate")))
                            sql &= String.Format(" AND (TransactionVersion = {0})", HeaderRow("TransactionVersion"))
                        Case "ICG"
                            ' The same IntegerValue conversion with 0 as default is applied here.
                            ' A value the update turned into 0 therefore also becomes 0 in the
                            ' select.
                            sql &= String.Format(" AND (TransactionVersion = {0}) ", MxDataUtility.IntegerValue(HeaderRow("TransactionVersion"), 0))
                            sql &= String.Format(" AND (PollDate = '{0}') ", SqlText(HeaderRow("PollDate").ToString))
                            sql &= String.Format(" AND (SubTypeDescription = '{0}') ", SqlText(HeaderRow("SubTypeDescription").ToString))
                        Case "RADIANT", "RPOS"
                            sql &= String.Format(" AND (PollDate = '{0}')", SqlText(HeaderRow("PollDate")))
                            sql &= String.Format(" AND (TransactionVersion = {0})", HeaderRow("TransactionVersion"))
                            ' Filtering based on business day from Polldate 
                            sql &= String.Format(" AND (BusinessDay = '{0}')", SqlText(String.Format("{0:yyyy-MM-dd}", HeaderRow("BusinessDay"))))
                        ' The match is again on TransactionID and record type only.
                        Case "PARJOURNAL", "PAN7700"
                            ' No additional filter
                        Case Else
                            sql &= String.Format(" AND (PollDate = '{0}')", SqlText(HeaderRow("PollDate")))
                            sql &= String.Format(" AND (TransactionVersion = {0})", HeaderRow("TransactionVersion"))
                    End Select
                    ' Keeping this list in step with the update's list ensures that the tokens
                    ' read back come only from the record types that were stamped.
                    sql &= " AND (RecordType IN ('H', 'I', 'F', 'C', 'X', 'S', 'V', 'M', 'IM', 'SI', 'TLD', 'FUEL', 'VALIDATION', 'P', 'IV', 'STOREDVALUE', 'DELIVERYGRID'))"

                Case DataType.AttendanceData

                    ' Only the row's own SalesMainId is used, matching the attendance update.
                    sql = "SELECT SyncToken FROM tbSalesMain WHERE (SalesMainId =" & HeaderRow("SalesMainID").ToString() & ") "

            End Select
        Catch ex As Exception
            ' As with the update, a failure yields an empty string, which callers must not
            ' execute.
            sql = ""
        End Try

        Return sql
    End Function

    ''' <summary>
    ''' Returns the text of a value for use inside a quoted SQL string literal.
    ''' </summary>
    Private Shared Function SqlText(value As Object) As String
        ' Doubling every single quote lets the text sit inside a quoted SQL literal. For example,
        ' O'Neil becomes O''Neil. Nothing and DBNull both convert to an empty string.
        Return Convert.ToString(value).Replace("'", "''")
    End Function

End Class
