' Reads iPOS driver floats and drops for a one-day window and writes each new one out through the
' shared iPOS helpers. GetDriverRecs joins DriverRec to Staff for the staff name and wraps each
' non-zero row in an iPOSDriverRec. It skips records already cached, using type, Date and Key
' equality. The constructor turns the sign of the total into a Float or Drop type with a positive
' amount. The public Add rejects driver keys of 1 or less and passes the rest to the private Add.
' That method checks both the raw and the offset key inside a transaction, then writes an "H" and
' a "C" row.
Imports RENVATEC.Utilities
Imports Brinofen.POS.Common

''' <summary>
''' Encapsulates an iPOS driver reconciliation record
''' </summary>
''' <remarks></remarks>
Public Class iPOSDriverRec
    Implements IEquatable(Of IiPOSRec)
    Implements IComparable(Of DateTime)
    Implements IiPOSRec

    ' Key adjustments prevent possible duplicates in the membership service table when adding
    ' day, driver, and RENVATEC-generated reconciliations.
    Private Const _driverRecKeyAdjustment As Long = 2000000

    ''' <summary>
    ''' These are filled once from a joined DriverRec and Staff row and never change afterwards.
    ''' </summary>
    Private _driverRecKey As Long
    Private _driverRecDte As DateTime
    Private _comment As String
    Private _total As Decimal
    Private _driverKey As Integer
    Private _staffName As String
    ''' <summary>
    ''' This is set only by the constructor from the sign of the total. It picks the record type
    ''' string used in Add.
    ''' </summary>
    Private _type As DriverRecType

    Private Enum DriverRecType
        Float
        Drop
    End Enum

    ''' <summary>
    ''' Missing numeric columns fall back to 0 and missing strings fall back to String.Empty. A
    ''' DriverKey of 0 is later rejected by Add.
    ''' </summary>
    Public Sub New(ByVal row As DataRow)
        _driverRecKey = MxDataUtility.LongValue(row("DriverRecKey"), 0)
        _driverRecDte = MxDataUtility.DateTimeValue(row("DriverRecDte"))
        _comment = MxDataUtility.StringValue(row("DriverRecComment"), String.Empty)
        _total = MxDataUtility.DecimalValue(row("DriverRecTotal"), 0)
        _driverKey = MxDataUtility.IntegerValue(row("DriverKey"), 0)
        _staffName = MxDataUtility.StringValue(row("StaffName"), String.Empty)

        ' A negative total is a drop and is stored as a positive amount. For example, -25.50
        ' becomes Drop with 25.50, while 10 stays Float with 10. Zero counts as Float, but
        ' GetDriverRecs never queues it.
        If _total < 0 Then
            _type = DriverRecType.Drop
            _total *= (-1)
        Else
            _type = DriverRecType.Float
        End If
    End Sub

    Public ReadOnly Property [Date]() As DateTime Implements IiPOSRec.Date
        Get
            Return _driverRecDte
        End Get
    End Property

    Public ReadOnly Property Key() As Long Implements IiPOSRec.Key
        Get
            Return _driverRecKey
        End Get
    End Property

    Public ReadOnly Property Total() As Decimal Implements IiPOSRec.Total
        Get
            Return _total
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
            ' For example, DriverRecKey 42 gives 2000042, which keeps it apart from day-close keys
            ' that are offset by 1000000.
            Return _driverRecKeyAdjustment + _driverRecKey
        End Get
    End Property

    ''' <summary>
    ''' Orders the record only by DriverRecDte against the query time: earlier gives -1, later gives
    ''' 1, equal gives 0.
    ''' </summary>
    Public Overloads Function CompareTo(ByVal queryTime As DateTime) As Integer Implements System.IComparable(Of DateTime).CompareTo, IiPOSRec.CompareTo
        If _driverRecDte < queryTime Then
            Return -1
        ElseIf _driverRecDte > queryTime Then
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' A match needs an iPOSDriverRec with the same Date and Key, so a day close with equal values
    ''' never matches. The total and the float/drop type are ignored.
    ''' </summary>
    Public Overloads Function Equals(ByVal other As IiPOSRec) As Boolean Implements IEquatable(Of IiPOSRec).Equals, IiPOSRec.Equals
        If Not TypeOf other Is iPOSDriverRec Then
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
            Throw New InvalidCastException("The 'obj' argument is not a iPOSDriverRec object.")
        End If
        Return Me.Equals(DirectCast(obj, IiPOSRec))
    End Function

    Public Function Add() As Boolean Implements IiPOSRec.Add
        ' A iPOS driver can not be a mapped driver name attendant. Do not process this drop.
        If _driverKey <= 1 Then
            ' Returning True after the warning means a rejected drop is not reported as a failure,
            ' and nothing is written.
            LogEvent(EventLogEntryType.Warning, "iPOS: Driver drop entered on iPOS for DriverKey ({0}). DriverKey of ({0}) is not allowed. Not processing this drop", _driverKey)
            Return True
        End If

        ' The record type string follows the sign found in the constructor: "DriverDrop" for
        ' negative totals and "DriverFloat" otherwise. _driverKey is passed as the driver ID.
        Return Me.Add(_driverKey, If(_type = DriverRecType.Drop, "DriverDrop", "DriverFloat"))
    End Function

    ''' <summary>
    ''' driverID comes from the public Add, so it always equals _driverKey here.
    ''' </summary>
    Private Function Add(ByVal driverID As Integer, ByVal recordType As String) As Boolean
        Dim ret As Boolean = True

        Try
            iPOS.OpenSqlTransaction()

            ' Both the raw DriverRecKey and the offset key are checked against the record type,
            ' driver and date, so an entry stored under either key counts as a duplicate.
            If Not iPOS.CheckUnique(recordType, _driverRecKey, driverID, _driverRecDte) Then
                ret = False
                ' Finally still runs with ret False, so the transaction is closed with False while
                ' the caller receives True.
                Return True
            End If

            If Not iPOS.CheckUnique(recordType, UniqueKey, driverID, _driverRecDte) Then
                ret = False
                Return True
            End If

            ' The "H" row holds the offset key, the date, the driver key, the staff name and the
            ' driver ID, with no amount.
            iPOS.AddRowDB("H", String.Empty, UniqueKey, Nothing, _driverRecDte, _driverKey, _staffName, driverID, Nothing, Nothing, String.Empty, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, String.Empty, Nothing, Nothing)
            ' The "C" row carries the record type, the positive total, 1D and the iPOS comment
            ' under the same offset key.
            iPOS.AddRowDB("C", recordType, UniqueKey, Nothing, _driverRecDte, _driverKey, _staffName, driverID, _total, 1D, _comment, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, String.Empty, Nothing, Nothing)
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "iPOSOrder exception occurred adding driver reconciliation (DriverKey={0}). {1}", _driverKey, ex.ToString)
            ret = False
        Finally
            ' Runs on every path, including an exception or an early duplicate return, so the
            ' transaction opened above is always closed.
            iPOS.CloseSqlTransaction(ret)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Gets all iPOS driver reconciliations (floats and drops) within one day of the query date.
    ''' </summary>
    ''' <param name="queryDate"></param>
    ''' <param name="reconciliations"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetDriverRecs(ByVal queryDate As DateTime, ByVal reconciliations As List(Of IiPOSRec), ByVal cachedRecs As List(Of IiPOSRec))
        ' Results are appended to reconciliations, which the caller owns. cachedRecs is only read.
        Dim sql As New Text.StringBuilder(1024)
        Dim data As DataSet = Nothing
        Dim sqlError As String = String.Empty

        sql.AppendLine("SELECT ")
        sql.AppendLine(vbTab & "DriverRec.DriverRecKey ")
        sql.AppendLine("," & vbTab & "DriverRec.DriverRecDte ")
        sql.AppendLine("," & vbTab & "DriverRec.DriverRecTotal ")
        sql.AppendLine("," & vbTab & "DriverRec.DriverRecComment ")
        sql.AppendLine(",   DriverRec.DriverKey ")                     ' NOTE: this is the "Driver Key" value in iPOS (which itself is never quite clear as to who exactly a driver is, but
        sql.AppendLine(",   Staff.StaffName ")                         '       this maps clearly to a unique staff member name/key so we'll use it here as iPOS intended).
        sql.AppendLine("FROM ")
        sql.AppendLine(vbTab & "DriverRec ")
        ' The LEFT JOIN keeps driver records that have no matching Staff row. Their StaffName is
        ' null and becomes String.Empty in the constructor.
        sql.AppendLine("LEFT JOIN Staff ON DriverRec.DriverKey = Staff.StaffKey")
        sql.AppendLine("WHERE ")
        ' The window is half-open, from queryDate up to but not including queryDate plus one day.
        ' Both bounds use the invariant dd-MMM-yyyy HH:mm:ss format.
        If LiveLinkConfiguration.iPOSSQLDataAccessEnabled Then
            'Use single quotes for SQL queries
            sql.AppendFormat(vbTab & "DriverRec.DriverRecDte >= '{0}' {1}", queryDate.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
            sql.AppendFormat("AND DriverRec.DriverRecDte < '{0}' {1}", queryDate.AddDays(1).ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
        Else
            'Use pound signs for Access queries
            sql.AppendFormat(vbTab & "DriverRec.DriverRecDte >= #{0}# {1}", queryDate.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
            sql.AppendFormat("AND DriverRec.DriverRecDte < #{0}# {1}", queryDate.AddDays(1).ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
        End If
        sql.AppendLine("ORDER BY ")
        sql.AppendLine(vbTab & "DriverRec.DriverRecDte ")
        sql.AppendLine("," & vbTab & "DriverRec.DriverRecKey ")

        ' A failed query throws MxException carrying the SQL error text, so no records are added.
        If Not iPOS.ListAll(sql.ToString, "DriverRec", data, sqlError) Then
            Throw New MxException(String.Format("Error getting day reconciliations (DriverRec). SQL error: {0}", sqlError))
        End If

        For Each row As DataRow In data.Tables(0).Rows
            Try
                Dim rec As IiPOSRec = New iPOSDriverRec(row)
                ' Only a zero total is skipped here. A drop has already been made positive, so it
                ' passes this test.
                If rec.Total = 0 Then
                    Continue For
                End If
                ' Contains relies on the Equals rules above, so a record with the same Date and
                ' Key as a cached one is skipped.
                If Not cachedRecs.Contains(rec) Then
                    reconciliations.Add(rec)
                End If
            Catch ex As Exception
                ' A bad row is logged and the loop continues with the next row.
                LogEvent(EventLogEntryType.Error, "iPOS: Exception occurred processing a driver reconciliation.{0}{0}Exception: {1}", vbCrLf, ex.ToString)
            End Try
        Next
    End Sub

End Class
