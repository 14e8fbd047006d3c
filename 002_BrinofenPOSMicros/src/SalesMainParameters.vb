' Carries the fields of one sales record as settable properties. They are filled either one by one
' after the empty constructor or copied in bulk from a DataRow. The row constructor reads each
' column by name through MxDataUtility.TryGetValueFromRow with a default, so names such as
' SalesMainID, PluCodeID and ParentID must match the row's columns. Non-nullable numbers are given
' a default of zero. Strings, business day, item discount, parent id, item tax and flag are given
' Nothing.
Imports RENVATEC.Utilities

Public Class SalesMainParameters
    ''' <summary>
    ''' Nullable, so a record built with the empty constructor can have no id yet.
    ''' </summary>
    Public Property SalesMainId As Int64?
    Public Property RecordType As String
    Public Property RecordSubType As String
    Public Property TransactionId As Integer
    Public Property EntityId As Integer
    Public Property RegisterId As Integer
    Public Property PollDate As Date
    Public Property PollCount As Double
    Public Property PollAmount As Double
    Public Property ClerkId As Integer
    Public Property ClerkName As String
    Public Property PluCode As String
    Public Property PluCodeId As Integer
    Public Property ApplyTax As Integer
    Public Property PriceLevel As String
    Public Property SequenceNo As Integer
    Public Property MicrosId As Integer
    Public Property TransactionVersion As Integer
    Public Property BusinessDay As Date?
    Public Property ItemDiscount As Decimal?
    Public Property ParentId As Long?
    Public Property CustomerId As String
    Public Property ItemTax As Decimal?
    Public Property Flag As Long?

    ''' <summary>
    ''' Leaves every property at its type default for the caller to set.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(dataRow As DataRow)
        ' Read as a non-nullable Int64 with default 0, so after this constructor SalesMainId
        ' always holds a value and is never Nothing.
        SalesMainId = MxDataUtility.TryGetValueFromRow(Of Int64)(dataRow, "SalesMainID", 0)
        RecordType = MxDataUtility.TryGetValueFromRow(Of String)(dataRow, "RecordType", Nothing)
        RecordSubType = MxDataUtility.TryGetValueFromRow(Of String)(dataRow, "RecordSubType", Nothing)
        TransactionId = MxDataUtility.TryGetValueFromRow(Of Integer)(dataRow, "TransactionId", 0)
        EntityId = MxDataUtility.TryGetValueFromRow(Of Integer)(dataRow, "EntityId", 0)
        RegisterId = MxDataUtility.TryGetValueFromRow(Of Integer)(dataRow, "RegisterId", 0)
        ' Nothing as a default for Date is Date.MinValue, because Date is a value type.
        PollDate = MxDataUtility.TryGetValueFromRow(Of Date)(dataRow, "PollDate", Nothing)
        PollCount = MxDataUtility.TryGetValueFromRow(Of Double)(dataRow, "PollCount", 0)
        PollAmount = MxDataUtility.TryGetValueFromRow(Of Double)(dataRow, "PollAmount", 0)
        ClerkId = MxDataUtility.TryGetValueFromRow(Of Integer)(dataRow, "ClerkId", 0)
        ClerkName = MxDataUtility.TryGetValueFromRow(Of String)(dataRow, "ClerkName", Nothing)
        PluCode = MxDataUtility.TryGetValueFromRow(Of String)(dataRow, "PluCode", Nothing)
        PluCodeId = MxDataUtility.TryGetValueFromRow(Of Integer)(dataRow, "PluCodeID", 0)
        ApplyTax = MxDataUtility.TryGetValueFromRow(Of Integer)(dataRow, "ApplyTax", 0)
        PriceLevel = MxDataUtility.TryGetValueFromRow(Of String)(dataRow, "PriceLevel", Nothing)
        SequenceNo = MxDataUtility.TryGetValueFromRow(Of Integer)(dataRow, "SequenceNo", 0)
        MicrosId = MxDataUtility.TryGetValueFromRow(Of Integer)(dataRow, "MicrosId", 0)
        TransactionVersion = MxDataUtility.TryGetValueFromRow(Of Integer)(dataRow, "TransactionVersion", 0)
        ' These nullable reads keep an absent value as Nothing, distinct from zero or MinValue.
        BusinessDay = MxDataUtility.TryGetValueFromRow(Of Date?)(dataRow, "BusinessDay", Nothing)
        ItemDiscount = MxDataUtility.TryGetValueFromRow(Of Decimal?)(dataRow, "ItemDiscount", Nothing)
        ParentId = MxDataUtility.TryGetValueFromRow(Of Long?)(dataRow, "ParentID", Nothing)
        CustomerId = MxDataUtility.TryGetValueFromRow(Of String)(dataRow, "CustomerId", Nothing)
        ItemTax = MxDataUtility.TryGetValueFromRow(Of Decimal?)(dataRow, "ItemTax", Nothing)
        Flag = MxDataUtility.TryGetValueFromRow(Of Long?)(dataRow, "Flag", Nothing)
    End Sub
End Class
