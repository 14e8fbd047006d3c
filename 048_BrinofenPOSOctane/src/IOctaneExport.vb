''' <summary>
''' Describes one parsed export record by its site, business day, record type, shift, sequence and
''' time fields, and lets a caller check the database for an earlier copy and add it, both on the
''' caller's connection and transaction.
''' </summary>
Public Interface IOctaneExport

    Property SiteNumber() As Integer
    Property BusinessDay() As Integer
    Property RecordType() As Octane.ExportRecordType
    Property ShiftNo() As Integer
    Property SequenceNo() As Integer
    Property BusinessDate() As String
    Property StartTime() As Date
    Property EndTime() As Date
    ReadOnly Property TransactionID() As Long

    Function CheckUnique(entityId As Long, connection As SqlClient.SqlConnection, transaction As SqlClient.SqlTransaction) As Boolean
    Function AddToDB(entityId As Long, connection As SqlClient.SqlConnection, transaction As SqlClient.SqlTransaction) As Boolean

End Interface
