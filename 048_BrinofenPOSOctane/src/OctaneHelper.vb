' Parses the fields shared by every Octane export record from one split row, derives a numeric
' transaction id from them, and writes rows into tbSalesMain. Subclasses call the base constructor
' with the same row, parse their own fields at higher positions, and implement AddToDB by writing
' one header with AddHeader and then detail rows with AddLine. All of these rows share the same
' TransactionID and poll date, so CheckUnique can find an earlier import of the record by looking
' for its header. Every database call runs on the connection and transaction the caller passes in,
' and none of them closes, commits or rolls back either one.
Imports Brinofen.POS.Common

#Disable Warning IDE1006 ' Naming Styles
Public MustInherit Class OctaneExport
#Enable Warning IDE1006 ' Naming Styles
    Implements IOctaneExport

#Region " Private Members "

    Private _siteNumber As Integer
    Private _businessDay As Integer
    Private _recordType As Octane.ExportRecordType
    Private _shiftNo As Integer
    Private _sequenceNo As Integer
    Private _businessDate As String
    Private _startTime As Date
    Private _endTime As Date
    ''' <summary>
    ''' Zero means the id has not been built yet; TransactionID fills it the first time it is read.
    ''' </summary>
    Private _transactionId As Long

    ''' <summary>
    ''' These are positions in the split row, so the row needs at least eight items or the
    ''' constructor throws ArgumentOutOfRangeException.
    ''' </summary>
    Private Enum ExportFileIndex
        SiteNumber = 0
        BusinessDay = 1
        RecordType = 2
        ShiftNo = 3
        SequenceNo = 4
        BusinessDate = 5
        StartTime = 6
        EndTime = 7
    End Enum

#End Region

#Region " Public Properties "

    Public Property BusinessDate() As String Implements IOctaneExport.BusinessDate
        Get
            Return _businessDate
        End Get
        Set(ByVal Value As String)
            _businessDate = Value
        End Set
    End Property

    Public Property BusinessDay() As Integer Implements IOctaneExport.BusinessDay
        Get
            Return _businessDay
        End Get
        Set(ByVal Value As Integer)
            _businessDay = Value
        End Set
    End Property

    Public Property EndTime() As Date Implements IOctaneExport.EndTime
        Get
            Return _endTime
        End Get
        Set(ByVal Value As Date)
            _endTime = Value
        End Set
    End Property

    Public Property RecordType() As Octane.ExportRecordType Implements IOctaneExport.RecordType
        Get
            Return _recordType
        End Get
        Set(ByVal Value As Octane.ExportRecordType)
            _recordType = Value
        End Set
    End Property

    Public Property SequenceNo() As Integer Implements IOctaneExport.SequenceNo
        Get
            Return _sequenceNo
        End Get
        Set(ByVal Value As Integer)
            _sequenceNo = Value
        End Set
    End Property

    Public Property ShiftNo() As Integer Implements IOctaneExport.ShiftNo
        Get
            Return _shiftNo
        End Get
        Set(ByVal Value As Integer)
            _shiftNo = Value
        End Set
    End Property

    Public Property SiteNumber() As Integer Implements IOctaneExport.SiteNumber
        Get
            Return _siteNumber
        End Get
        Set(ByVal Value As Integer)
            _siteNumber = Value
        End Set
    End Property

    Public Property StartTime() As Date Implements IOctaneExport.StartTime
        Get
            Return _startTime
        End Get
        Set(ByVal Value As Date)
            _startTime = Value
        End Set
    End Property

    ''' <summary>
    ''' The id is the text of BusinessDay, then the numeric record type, then SequenceNo padded to
    ''' four digits, converted to Long when it is assigned. For example, BusinessDay 123, a record
    ''' type with value 2 and SequenceNo 7 give "12320007", which is 12320007. A SequenceNo over
    ''' four digits is not cut short. The value is cached, so changing BusinessDay, RecordType or
    ''' SequenceNo after the first read does not change it.
    ''' </summary>
    Public ReadOnly Property TransactionID() As Long Implements IOctaneExport.TransactionID
        Get
            If _transactionId <= 0 Then
                ' A transaction is identified by the BusinessDay, the RecordType and the SequenceNo
                _transactionId = $"{BusinessDay}{CInt(RecordType)}{SequenceNo.ToString().PadLeft(4, "0")}"
            End If

            Return _transactionId
        End Get
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Any missing or malformed shared field throws here, except EndTime.
    ''' </summary>
    Public Sub New(data As List(Of String))
        SiteNumber = Integer.Parse(data.Item(ExportFileIndex.SiteNumber), Globals.NumberCulture)
        ' The text goes through the enum's underlying integer type, so this field must hold the
        ' number, not the member name.
        RecordType = CType(data.Item(ExportFileIndex.RecordType), Octane.ExportRecordType)
        BusinessDay = Integer.Parse(data.Item(ExportFileIndex.BusinessDay), Globals.NumberCulture)
        BusinessDate = data.Item(ExportFileIndex.BusinessDate)
        ShiftNo = Integer.Parse(data.Item(ExportFileIndex.ShiftNo), Globals.NumberCulture)
        SequenceNo = Integer.Parse(data.Item(ExportFileIndex.SequenceNo), Globals.NumberCulture)
        ' StartTime must match yyyyMMddHHmmss exactly or ParseExact throws.
        StartTime = DateTime.ParseExact(data.Item(ExportFileIndex.StartTime), "yyyyMMddHHmmss", Nothing)
        ' TryParseExact writes back through the property, so blank or malformed text leaves
        ' EndTime at Date.MinValue instead of failing.
        DateTime.TryParseExact(data.Item(ExportFileIndex.EndTime), "yyyyMMddHHmmss", Nothing, Nothing, EndTime)
    End Sub

    ''' <summary>
    ''' Returns False when a header row already exists with the same TransactionID, poll date, PLU
    ''' code and PLU code id. Those are the values AddHeader writes, so a False result means this
    ''' record was imported before.
    ''' </summary>
    Public Overridable Function CheckUnique(entityId As Long, connection As SqlClient.SqlConnection, transaction As SqlClient.SqlTransaction) As Boolean Implements IOctaneExport.CheckUnique
        Dim retVal As Boolean = True
        Try
            Using sqlCommand As New SqlClient.SqlCommand("SELECT TOP 1 SalesMainID FROM tbSalesMain WHERE RecordType='H' AND TransactionID=@TransactionID AND PollDate=@PollDate AND PLUCode=@PLUCode AND PLUCodeId=@PLUCodeId ORDER BY TransactionVersion DESC", connection, transaction)

            sqlCommand.Parameters.AddWithValue("@EntityID", entityId)
            sqlCommand.Parameters.AddWithValue("@TransactionID", TransactionID)
            sqlCommand.Parameters.AddWithValue("@PollDate", StartTime)
            sqlCommand.Parameters.AddWithValue("@PLUCode", BusinessDay.ToString())
            sqlCommand.Parameters.AddWithValue("@PLUCodeId", CInt(RecordType))

            ' ExecuteScalar returns Nothing when no row matches, and CLng(Nothing) is 0, so an
            ' empty result leaves the record unique.
            If RENVATEC.Utilities.MxDataUtility.LongValue(CLng(sqlCommand.ExecuteScalar), 0) > 0 Then
                retVal = False
            End If
            End Using
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception: [OctaneExport->CheckUnique] - Error with TransactionId:[{0}] PollDate:[{1}] RecordType:[{2}] BusinessDay:[{3}].{4}{4}Exception:{4}{4}{5}", TransactionID, StartTime, RecordType, BusinessDay, vbCrLf, ex.ToString())
            ' A failed lookup reports the record as unique, as Octane.CheckNewTransaction does, so
            ' it is still added rather than skipped as a duplicate.
            retVal = True
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Implementations write this record's rows and return False on any failed insert. Rows already
    ''' written stay in the caller's transaction.
    ''' </summary>
    Public MustOverride Function AddToDB(entityId As Long, connection As SqlClient.SqlConnection, transaction As SqlClient.SqlTransaction) As Boolean Implements IOctaneExport.AddToDB

#End Region

#Region " Protected Methods "

    ''' <summary>
    ''' The header is row type "H" with sequence 0. It stores BusinessDay as the PLU code and the
    ''' numeric record type as the PLU code id, which are the keys CheckUnique searches on.
    ''' </summary>
    Protected Function AddHeader(entityId As Long, connection As SqlClient.SqlConnection, transaction As SqlClient.SqlTransaction) As Boolean
        Return AddRowDB("H", String.Empty, TransactionID, entityId, TransactionID, 0, 0, StartTime, 0.0, 0.0, BusinessDay.ToString(), CInt(RecordType), 0, String.Empty, 0, 0.0, 0, 0, 0, connection, transaction)
    End Function

    ''' <summary>
    ''' VB names ignore case, so inside this method the recordType parameter hides the RecordType
    ''' property. Detail rows reuse the header's TransactionID and StartTime but carry the record's
    ''' SequenceNo instead of 0.
    ''' </summary>
    Protected Function AddLine(entityId As Long, recordType As String, recordSubType As String, pollAmount As Decimal, pollCount As Decimal, pluCode As String, pluCodeId As Long, connection As SqlClient.SqlConnection, transaction As SqlClient.SqlTransaction) As Boolean
        Return AddRowDB(recordType, recordSubType, TransactionID, entityId, TransactionID, 0, 0, StartTime, pollAmount, pollCount, pluCode, pluCodeId, 0, String.Empty, 0, 0.0, SequenceNo, 0, 0, connection, transaction)
    End Function

    ' NB: TransactionId needs to be set outside this method (for Headers vs details)
    Private Function AddRowDB(recordType As String, recordSubType As String, transactionId As Long, entityId As Long, posTransactionId As Long, registerId As Integer, customerId As Integer, pollDate As Date, pollAmount As Decimal, pollCount As Decimal, pluCode As String, pluCodeId As Long,
                              clerkId As Integer, clerkName As String, applyTax As Integer, itemTax As Decimal, sequenceNo As Integer, transactionVersion As Integer, flag As Integer, connection As SqlClient.SqlConnection, transaction As SqlClient.SqlTransaction) As Boolean
        ' Errors are logged and returned as False, not thrown, so each caller must check the
        ' result to stop at the first failed row.
        Dim success As Boolean = True

        Try
            ' Synced is always written as 0, and DateAdded comes from the server's clock, not the
            ' record's times.
            Using sqlCommand As New SqlClient.SqlCommand("INSERT INTO [tbSalesMain] (RecordType, TransactionID, POSTransactionID, RecordSubType, EntityID, RegisterID, PollDate, PollCount, PollAmount, ClerkID, ClerkName, CustomerID, Synced, PluCodeID, PluCode, SequenceNo, Flag, ApplyTax, ItemTax, DateAdded, SubTypeDescription, TransactionVersion) VALUES (@RecordType, @TransactionID, @POSTransactionID, @RecordSubType, @EntityID, @RegisterID, @PollDate, @PollCount, @PollAmount, @ClerkID, @ClerkName, @CustomerID, 0, @PluCodeID, @PluCode, @SequenceNo, @Flag, @ApplyTax, @ItemTax, getdate(), @SubTypeDescription, @TransactionVersion)", connection, transaction)

                sqlCommand.Parameters.AddWithValue("@RecordType", RENVATEC.Utilities.MxDataUtility.StringValue(recordType, String.Empty))
                sqlCommand.Parameters.AddWithValue("@TransactionID", transactionId)
                sqlCommand.Parameters.AddWithValue("@POSTransactionID", posTransactionId)
                sqlCommand.Parameters.AddWithValue("@RecordSubType", RENVATEC.Utilities.MxDataUtility.StringValue(recordSubType, String.Empty))
                sqlCommand.Parameters.AddWithValue("@EntityID", entityId)
                sqlCommand.Parameters.AddWithValue("@RegisterID", registerId)
                ' The date is sent as text. The month abbreviation is taken from the invariant
                ' culture, so the database must be able to parse it.
                sqlCommand.Parameters.AddWithValue("@PollDate", pollDate.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture))
                sqlCommand.Parameters.AddWithValue("@PollCount", pollCount)
                sqlCommand.Parameters.AddWithValue("@PollAmount", pollAmount)
                sqlCommand.Parameters.AddWithValue("@ClerkID", clerkId)
                sqlCommand.Parameters.AddWithValue("@ClerkName", RENVATEC.Utilities.MxDataUtility.StringValue(clerkName, String.Empty))
                sqlCommand.Parameters.AddWithValue("@CustomerID", customerId)
                sqlCommand.Parameters.AddWithValue("@PluCodeID", pluCodeId)
                sqlCommand.Parameters.AddWithValue("@PluCode", RENVATEC.Utilities.MxDataUtility.StringValue(pluCode, String.Empty))
                sqlCommand.Parameters.AddWithValue("@SequenceNo", sequenceNo)
                sqlCommand.Parameters.AddWithValue("@Flag", flag)
                sqlCommand.Parameters.AddWithValue("@ApplyTax", applyTax)
                sqlCommand.Parameters.AddWithValue("@ItemTax", itemTax)
                ' SubTypeDescription gets the same text as RecordSubType.
                sqlCommand.Parameters.AddWithValue("@SubTypeDescription", RENVATEC.Utilities.MxDataUtility.StringValue(recordSubType, String.Empty))
                sqlCommand.Parameters.AddWithValue("@TransactionVersion", transactionVersion)

                ' The INSERT returns no result set, so the returned value is ignored; only an
                ' exception marks the row as failed.
                sqlCommand.ExecuteScalar()
            End Using
        Catch ex As Exception
            success = False

            LogEvent(EventLogEntryType.Error, "Exception: [OctaneExport->AddRowDB] - Failed for export transactionId={0} - {1}{1}{2}{1}", transactionId, vbCrLf, ex.ToString())
        End Try

        Return success
    End Function

#End Region

End Class
