Imports System.Text
Imports RENVATEC.Utilities
Imports Brinofen.POS.Common

''' <summary>
''' A register close-out read from FloatRec and posted as a header row plus one "RegisterClose"
''' cash row under an offset key. Equality uses type, date and key, not the total.
''' </summary>
Public Class iPOSRegisterRec
    Implements IiPOSRec
    Implements IEquatable(Of IiPOSRec)
    Implements IComparable(Of DateTime)

#Region "Private Members"

    Private _floatRecKey As Long
    Private _floatRecDte As DateTime
    Private _total As Decimal
    Private _tillNumber As Integer
    ''' <summary>
    ''' Posted keys are offset by this amount, so FloatRecKey 42 posts as 3000042.
    ''' </summary>
    Private Const _floatRecKeyAdjustment As Long = 3000000

#End Region

#Region "Public Constructor"

    ' Constructor specifying the DataRow to parse.
    Public Sub New(ByVal row As DataRow)
        _floatRecKey = MxDataUtility.LongValue(row!FloatRecKey, Nothing)
        _floatRecDte = MxDataUtility.DateTimeValue(row!FloatRecDte)
        _total = MxDataUtility.DecimalValue(row!FloatRecTotal, Nothing)
        _tillNumber = MxDataUtility.IntegerValue(row!TillNumber, Nothing)
    End Sub

#End Region

#Region "Public Properties"

    Public ReadOnly Property [Date]() As DateTime Implements IiPOSRec.Date
        Get
            Return _floatRecDte
        End Get
    End Property

    Public ReadOnly Property Key() As Long Implements IiPOSRec.Key
        Get
            Return _floatRecKey
        End Get
    End Property

    Public ReadOnly Property Total() As Decimal Implements IiPOSRec.Total
        Get
            Return _total
        End Get
    End Property

    Private ReadOnly Property UniqueKey() As Long
        Get
            Return _floatRecKeyAdjustment + _floatRecKey
        End Get
    End Property

#End Region

#Region "iComparable(Of DateTime) and IiPOSRec.CompareTo Implementation"

    ' Public function that can be used to compare an iPOSRegisterRec and the query time.
    Public Function CompareTo(ByVal queryTime As DateTime) As Integer Implements IComparable(Of DateTime).CompareTo, IiPOSRec.CompareTo
        If _floatRecDte < queryTime Then
            Return -1
        ElseIf _floatRecDte > queryTime Then
            Return 1
        End If

        Return 0
    End Function

#End Region

#Region "IEquatable<IiPOSRec> and IiPOSRec."
    ' Determines whether two iPOSRegisterRec objects have the same value.
    Public Overloads Function Equals(ByVal other As IiPOSRec) As Boolean Implements IEquatable(Of IiPOSRec).Equals, IiPOSRec.Equals
        ' The type check keeps a safe drop and a register close with the same key and date
        ' from matching each other when cachedRecs is searched.
        If Not TypeOf other Is iPOSRegisterRec Then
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
            Throw New System.InvalidCastException("The 'obj' argument is not a iPOSRegisterRec object.")
        End If
        Return Equals(DirectCast(obj, IiPOSRec))
    End Function
#End Region

#Region "Public Methods"
    Public Function Add() As Boolean Implements IiPOSRec.Add
        Dim success As Boolean = True

        Try
            ' A duplicate is looked for under both the raw and the offset key, so a close
            ' already posted under either one is not posted again.
            iPOS.OpenSqlTransaction()

            ' Check for duplicates.
            If Not iPOS.CheckUnique("RegisterClose", _floatRecKey, _floatRecDte) Then
                success = False
                ' Return still runs the Finally block first. The transaction therefore closes
                ' with success False while the caller receives True.
                Return True

            ElseIf Not iPOS.CheckUnique("RegisterClose", UniqueKey, _floatRecDte) Then
                success = False
                Return True
            Else
                iPOS.AddRowDB("H", String.Empty, UniqueKey, _tillNumber, _floatRecDte, 0, String.Empty, 0, 0, 0, String.Empty, 0, 0, 0, 0, 0, 0, String.Empty, Nothing, Nothing)
                iPOS.AddRowDB("C", "RegisterClose", UniqueKey, _tillNumber, _floatRecDte, 0, String.Empty, 0, _total, 1, String.Empty, 0, 0, 0, 0, 0, 0, String.Empty, Nothing, Nothing)
            End If

        Catch e As Exception
            ' Any failure is logged and returned as False, and Finally closes the transaction
            ' with False.
            modLiveLink.LogEvent(EventLogEntryType.Error, "iPOSOrder exception occurred adding register reconciliation (FloatRecKey={0}). {1}", _
                _floatRecKey, _
                e.ToString)
            success = False

        Finally
            iPOS.CloseSqlTransaction(success)
        End Try

        Return success
    End Function

    Public Shared Sub GetRegisterRecs(ByVal queryDate As DateTime, ByVal reconciliations As List(Of IiPOSRec), ByVal cachedRecs As List(Of IiPOSRec))
        Dim sql As New StringBuilder(1024)
        Dim data As DataSet = Nothing
        Dim errorMessage As String = String.Empty

        ' SQL query text.
        sql.AppendLine("SELECT ")
        sql.AppendLine("	FloatRec.FloatRecKey ")
        sql.AppendLine(",	FloatRec.FloatRecDte ")
        sql.AppendLine(",	FloatRec.FloatRecTotal ")
        sql.AppendLine(",	FloatRec.TillNumber ")
        sql.AppendLine("FROM ")
        sql.AppendLine("	FloatRec ")
        sql.AppendLine("WHERE ")
        If LiveLinkConfiguration.iPOSSQLDataAccessEnabled Then
            ' Only rows whose FloatRecDte equals queryDate to the second are read. SQL Server
            ' takes the date as a quoted string and Access takes it between # signs. MMM
            ' uses the invariant culture's month names.
            sql.AppendFormat("	FloatRec.FloatRecDte = '{0}' {1}", queryDate.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
        Else
            sql.AppendFormat("	FloatRec.FloatRecDte = #{0}# {1}", queryDate.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
        End If
        sql.AppendLine("ORDER BY ")
        sql.AppendLine("	FloatRec.FloatRecDte ")
        sql.AppendLine(",	FloatRec.FloatRecKey ")

        ' Query the Vitals database.
        If Not iPOS.ListAll(sql.ToString, "FloatRec", data, errorMessage) Then
            ' There was an error getting the close out.
            Throw New MxException(String.Format("Error getting day reconciliations (FloatRec). SQL error: {0}", _
                errorMessage))
        End If

        Dim row As DataRow
        For Each row In data.Tables(0).Rows
            ' A row that fails to parse is logged and skipped, and the loop goes on with the
            ' rest.
            Try
                ' Create the object using the record.
                Dim reconciliation As IiPOSRec = New iPOSRegisterRec(row)

                ' Ignore entry if total is 0
                If reconciliation.Total = 0 Then
                    Continue For
                End If

                ' Add to list of unposted reconciliation if not already cached.
                If Not cachedRecs.Contains(reconciliation) Then
                    ' Contains ends in Equals, so a cached close with the same key and date is
                    ' not listed again even if its total changed.
                    reconciliations.Add(reconciliation)
                End If

            Catch e As Exception
                modLiveLink.LogEvent(EventLogEntryType.Error, "iPOS: Exception occurred processing a register reconciliation.{0}{0}Exception: {1}", _
                    vbCrLf, _
                    e.ToString)
            End Try
        Next

    End Sub

#End Region
End Class
