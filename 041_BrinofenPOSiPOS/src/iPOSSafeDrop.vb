Imports System.Text
Imports RENVATEC.Utilities
Imports Brinofen.POS.Common

''' <summary>
''' A cash safe drop read from SafeDrops and posted as a header row plus one "SafeDrop" cash row
''' under its raw key. Equality uses type, date and key, not the total.
''' </summary>
Public Class iPOSSafeDrop
    Implements IiPOSRec
    Implements IEquatable(Of IiPOSRec)
    Implements IComparable(Of DateTime)

#Region "Private Members"
    Private _safeDropKey As Long
    Private _safeDropDte As DateTime
    Private _total As Decimal
    Private _tillNumber As Integer

#End Region

#Region "Public Properties"
    Public ReadOnly Property [Date]() As DateTime Implements IiPOSRec.Date
        Get
            Return _safeDropDte
        End Get
    End Property

    Public ReadOnly Property Key() As Long Implements IiPOSRec.Key
        Get
            Return _safeDropKey
        End Get
    End Property

    Public ReadOnly Property Total() As Decimal Implements IiPOSRec.Total
        Get
            Return _total
        End Get
    End Property
#End Region

#Region "Public Constructor"
    ' Constructor specifying the DataRow to parse.
    Public Sub New(ByVal row As DataRow)
        _safeDropKey = MxDataUtility.LongValue(row!SafeDropKey, Nothing)
        _safeDropDte = MxDataUtility.DateTimeValue(row!SafeDropDte)
        _total = MxDataUtility.DecimalValue(row!SafeDropTotal, Nothing)
        _tillNumber = MxDataUtility.IntegerValue(row!TillNumber, Nothing)
    End Sub
#End Region

#Region "IComparable(Of DateTime) Implementation"
    ' Public function that can be used to compare an iPOSSafeDrop and the query time.
    Public Function CompareTo(ByVal queryTime As DateTime) As Integer Implements IComparable(Of DateTime).CompareTo, IiPOSRec.CompareTo
        If _safeDropDte < queryTime Then
            Return -1
        ElseIf _safeDropDte > queryTime Then
            Return 1
        End If

        Return 0
    End Function
#End Region

#Region "IEquatable<IiPOSRec> Implementation"
    ' Determines whether two iPOSSafeDrop objects have the same value.
    Public Overloads Function Equals(ByVal other As IiPOSRec) As Boolean Implements IEquatable(Of IiPOSRec).Equals, IiPOSRec.Equals
        ' The type check keeps a register close and a safe drop with the same key and date
        ' from matching each other when cachedRecs is searched.
        If Not TypeOf other Is iPOSSafeDrop Then
            Return False
        ElseIf other.Date <> [Date] Then
            Return False
        ElseIf other.Key <> Key Then
            Return False
        End If

        Return True
    End Function

    Public Overloads Function Equals(ByVal data As System.Data.DataSet) As Boolean
        ' No need to insert a duplicate record.
        Return True ' Pretend it's already equal.
    End Function

    ' Determines whether two objects have the same value.
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If Not TypeOf obj Is IiPOSRec Then
            Throw New System.InvalidCastException("The 'obj' argument is not a iPOSSafeDrop object.")
        End If
        Return Equals(DirectCast(obj, IiPOSRec))
    End Function
#End Region

    Public Function Add() As Boolean Implements IiPOSRec.Add
        Dim success As Boolean = True

        Try
            iPOS.OpenSqlTransaction()
            ' This changes the instance itself. After Add, Date and Equals use the shifted
            ' time, and each further call shifts it again. The duplicate check and both rows
            ' use the shifted time, so a drop at 09:30 posts at 21:30.
            _safeDropDte = _safeDropDte.AddHours(12) 'To make unique Date/time from register close

            ' Check for duplicates.
            If Not iPOS.CheckUnique("SafeDrop", _safeDropKey, _safeDropDte) Then
                success = False
                ' Return still runs the Finally block first. The transaction therefore closes
                ' with success False while the caller receives True.
                Return True
            Else
                iPOS.AddRowDB("H", String.Empty, _safeDropKey, _tillNumber, _safeDropDte, 0, String.Empty, 0, 0, 0, String.Empty, 0, 0, 0, 0, 0, 0, String.Empty, Nothing, Nothing)
                iPOS.AddRowDB("C", "SafeDrop", _safeDropKey, _tillNumber, _safeDropDte, 0, String.Empty, 0, _total, 1, String.Empty, 0, 0, 0, 0, 0, 0, String.Empty, Nothing, Nothing)
            End If

        Catch e As Exception
            ' Any failure is logged and returned as False, and Finally closes the transaction
            ' with False.
            modLiveLink.LogEvent(EventLogEntryType.Error, "iPOSOrder exception occurred adding safe drop (SafeDropKey={0}). {1}", _
                _safeDropKey, _
                e.ToString)
            success = False

        Finally
            iPOS.CloseSqlTransaction(success)
        End Try

        Return success
    End Function

    Public Shared Sub GetSafeDrops(ByVal queryDate As DateTime, ByVal reconciliations As List(Of IiPOSRec), ByVal cachedRecs As List(Of IiPOSRec))
        Dim sql As New StringBuilder(1024)
        Dim data As DataSet = Nothing
        Dim errorMessage As String = String.Empty

        ' SQL query text.
        sql.AppendLine("SELECT ")
        sql.AppendLine("	SafeDrops.SafeDropKey ")
        sql.AppendLine(",	SafeDrops.SafeDropDte ")
        sql.AppendLine(",	SafeDrops.SafeDropTotal ")
        sql.AppendLine(",	SafeDrops.TillNumber ")
        sql.AppendLine("FROM ")
        sql.AppendLine("	SafeDrops ")
        sql.AppendLine("WHERE ")
        If LiveLinkConfiguration.iPOSSQLDataAccessEnabled Then
            ' Only rows whose SafeDropDte equals queryDate to the second are read. SQL Server
            ' takes the date as a quoted string and Access takes it between # signs. MMM
            ' uses the invariant culture's month names.
            sql.AppendFormat("	SafeDrops.SafeDropDte = '{0}' {1}", queryDate.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
        Else
            sql.AppendFormat("	SafeDrops.SafeDropDte = #{0}# {1}", queryDate.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
        End If
        sql.AppendLine("ORDER BY ")
        sql.AppendLine("	SafeDrops.SafeDropDte ")
        sql.AppendLine(",	SafeDrops.SafeDropKey ")

        ' Query the Vitals database.
        If Not iPOS.ListAll(sql.ToString, "SafeDrop", data, errorMessage) Then
            ' There was an error getting the open record.
            Throw New MxException(String.Format("Error getting safe drops. SQL error: {0}", _
                errorMessage))
        End If

        Dim row As DataRow
        For Each row In data.Tables(0).Rows
            ' A row that fails to parse is logged and skipped, and the loop goes on with the
            ' rest.
            Try
                ' Create the object using the record.
                Dim reconciliation As IiPOSRec = New iPOSSafeDrop(row)

                ' Ignore entry if total is 0
                If reconciliation.Total = 0 Then
                    Continue For
                End If

                ' Add to list of unposted reconciliation if not already cached.
                If Not cachedRecs.Contains(reconciliation) Then
                    ' Contains ends in Equals, so a cached drop with the same key and date is
                    ' not listed again even if its total changed.
                    reconciliations.Add(reconciliation)
                End If

            Catch e As Exception
                modLiveLink.LogEvent(EventLogEntryType.Error, "iPOS: Exception occurred processing a safe drop.{0}{0}Exception: {1}", _
                    vbCrLf, _
                    e.ToString)
            End Try
        Next
    End Sub
End Class
