' Reads non-zero cash day closes from the iPOS CashRec table for one exact timestamp and writes
' each new one out through the shared iPOS helpers. GetDayRecs builds the date-filtered query and
' wraps each row in an iPOSDayRec. It skips any record already in the cached list, which relies on
' the type, Date and Key equality below. Add then opens a transaction, checks both the raw and the
' offset key for duplicates, writes an "H" and a "C" row under the offset key, and closes the
' transaction with the outcome.
Imports System.Text
Imports System.Data.SqlClient
Imports RENVATEC.Utilities
Imports Brinofen.POS.Common

''' <summary>
''' Encapsulates an iPOS day reconciliation record
''' </summary>
''' <remarks></remarks>
Public Class iPOSDayRec
    Implements IEquatable(Of IiPOSRec)
    Implements IComparable(Of DateTime)
    Implements IiPOSRec

    ' Key adjustments prevent possible duplicates in the membership service table when adding
    ' day, driver, and RENVATEC-generated reconciliations.
    Private Const _cashRecKeyAdjustment As Long = 1000000

    ''' <summary>
    ''' These are filled once from a CashRec row and never change afterwards.
    ''' </summary>
    Private _cashRecKey As Long
    Private _cashRecDte As DateTime
    Private _totalSales As Decimal

    ''' <summary>
    ''' A missing CashRecKey or CashRecSales value falls back to 0. A sales value of 0 makes
    ''' GetDayRecs drop the record.
    ''' </summary>
    Public Sub New(ByVal row As DataRow)
        _cashRecKey = MxDataUtility.LongValue(row("CashRecKey"), 0)
        _cashRecDte = MxDataUtility.DateTimeValue(row("CashRecDte"))
        _totalSales = MxDataUtility.DecimalValue(row("CashRecSales"), 0)
    End Sub

    Public ReadOnly Property [Date]() As DateTime Implements IiPOSRec.Date
        Get
            Return _cashRecDte
        End Get
    End Property

    Public ReadOnly Property Key() As Long Implements IiPOSRec.Key
        Get
            Return _cashRecKey
        End Get
    End Property

    Public ReadOnly Property Total() As Decimal Implements IiPOSRec.Total
        Get
            Return _totalSales
        End Get
    End Property

    ''' <summary>
    ''' A unique Key to avoid Duplicate Key errors when inserting into iPOS web service
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private ReadOnly Property UniqueKey() As Long
        Get
            ' For example, CashRecKey 42 gives 1000042, which keeps it apart from driver keys that
            ' are offset by 2000000.
            Return _cashRecKeyAdjustment + _cashRecKey
        End Get
    End Property

    ''' <summary>
    ''' Orders the record only by its CashRecDte against the query time: earlier gives -1, later
    ''' gives 1, equal gives 0.
    ''' </summary>
    Public Overloads Function CompareTo(ByVal queryTime As DateTime) As Integer Implements System.IComparable(Of DateTime).CompareTo, IiPOSRec.CompareTo
        If _cashRecDte < queryTime Then
            Return -1
        ElseIf _cashRecDte > queryTime Then
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Two records match only if the other one is also an iPOSDayRec with the same Date and the
    ''' same Key. Total is ignored.
    ''' </summary>
    Public Overloads Function Equals(ByVal other As IiPOSRec) As Boolean Implements IEquatable(Of IiPOSRec).Equals, IiPOSRec.Equals
        If Not TypeOf other Is iPOSDayRec Then
            Return False
        End If

        If other.Date <> [Date] Then
            Return False
        End If

        If other.Key <> Key Then
            Return False
        End If

        Return True
    End Function

    Public Overloads Function Equals(ByVal data As DataSet) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Anything that is not an IiPOSRec throws instead of returning False. Every other object goes
    ''' to the typed Equals, so List.Contains gets the same type, Date and Key test.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If Not TypeOf obj Is IiPOSRec Then
            Throw New InvalidCastException("The 'obj' argument is not a iPOSDayRec object.")
        End If
        Return Me.Equals(DirectCast(obj, IiPOSRec))
    End Function

    ''' <summary>
    ''' ret decides how the Finally block closes the transaction, and it is also the value returned
    ''' when no early exit happens.
    ''' </summary>
    Public Function Add() As Boolean Implements IiPOSRec.Add
        Dim ret As Boolean = True

        Try
            iPOS.OpenSqlTransaction()

            ' The raw CashRecKey is checked as well as the offset key, so a close stored under
            ' either key counts as a duplicate.
            If Not iPOS.CheckUnique("DayClose", _cashRecKey, _cashRecDte) Then
                ret = False
                ' This Return True still runs Finally with ret False. The transaction is closed
                ' with False, but the caller receives True.
                Return True
            End If

            If Not iPOS.CheckUnique("DayClose", UniqueKey, _cashRecDte) Then
                ret = False
                Return True
            End If

            ' The "H" row holds only the offset key and the date.
            iPOS.AddRowDB("H", String.Empty, UniqueKey, Nothing, _cashRecDte, Nothing, String.Empty, Nothing, Nothing, Nothing, String.Empty, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, String.Empty, Nothing, Nothing)
            ' The "C" row carries the sales total and 1D under the same offset key as its "H" row.
            iPOS.AddRowDB("C", "DayClose", UniqueKey, Nothing, _cashRecDte, Nothing, String.Empty, Nothing, _totalSales, 1D, String.Empty, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, String.Empty, Nothing, Nothing)
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "iPOSOrder exception occurred adding day reconciliation (CashRecKey={0}). {1}", _cashRecKey, ex.ToString)
            ret = False
        Finally
            ' Runs on every path, including an exception or an early duplicate return, so the
            ' transaction opened above is always closed.
            iPOS.CloseSqlTransaction(ret)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Gets all iPOS reconciliations (cash day closes) at the query date.
    ''' </summary>
    ''' <param name="queryDate"></param>
    ''' <param name="reconciliations"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetDayRecs(ByVal queryDate As DateTime, ByVal reconciliations As List(Of IiPOSRec), ByVal cachedRecs As List(Of IiPOSRec))
        ' Results are appended to reconciliations, which the caller owns. cachedRecs is only read.
        Dim sql As New StringBuilder(1024)
        Dim data As DataSet = Nothing
        Dim sqlError As String = String.Empty

        sql.AppendLine("SELECT ")
        sql.AppendLine(vbTab & "CashRec.CashRecKey ")
        sql.AppendLine("," & vbTab & "CashRec.CashRecDte ")
        sql.AppendLine("," & vbTab & "CashRec.CashRecSales ")
        sql.AppendLine("FROM ")
        sql.AppendLine(vbTab & "CashRec ")
        sql.AppendLine("WHERE ")
        ' The timestamp must equal CashRecDte exactly. It is formatted as dd-MMM-yyyy HH:mm:ss in
        ' the invariant culture, so month names do not depend on the machine locale.
        If LiveLinkConfiguration.iPOSSQLDataAccessEnabled Then
            'Use single quotes for SQL queries
            sql.AppendFormat(vbTab & "CashRec.CashRecDte = '{0}' {1}", queryDate.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
        Else
            'Use pound signs for Access queries
            sql.AppendFormat(vbTab & "CashRec.CashRecDte = #{0}# {1}", queryDate.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
        End If

        sql.AppendLine("ORDER BY ")
        sql.AppendLine(vbTab & "CashRec.CashRecDte ")
        sql.AppendLine("," & vbTab & "CashRec.CashRecKey ")

        ' A failed query throws MxException carrying the SQL error text, so no records are added.
        If Not iPOS.ListAll(sql.ToString, "CashRec", data, sqlError) Then
            Throw New MxException(String.Format("Error getting day reconciliations (CashRec). SQL error: {0}", sqlError))
        End If

        For Each row As DataRow In data.Tables(0).Rows
            Try
                Dim rec As IiPOSRec = New iPOSDayRec(row)
                ' Closes with a zero total are never queued.
                If rec.Total = 0 Then
                    Continue For
                End If
                ' Contains relies on the Equals rules above, so a record with the same Date and
                ' Key as a cached one is skipped.
                If Not cachedRecs.Contains(rec) Then
                    reconciliations.Add(rec)
                End If
            Catch ex As Exception
                ' A bad row is logged and the loop moves on to the next row, so one failure does
                ' not stop the rest.
                LogEvent(EventLogEntryType.Error, "iPOS: Exception occurred processing a day reconciliation.{0}{0}Exception: {1}", vbCrLf, ex.ToString)
            End Try
        Next
    End Sub

End Class
