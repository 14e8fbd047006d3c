' Loads one physical inventory take and its counted entries, grouped by item category, and writes
' them to the RMS tables. Building an instance runs a query straight away: the constructor reads
' the take's own columns, then GetInventoryEntries fetches the counted entries and files each
' under its category ID. Insert walks those groups and derives a separate transaction ID per
' category with CreateTransactionID. For each category it writes one header followed by one
' StockEntry product row per counted entry. RMSPhysicalInventoryEntry is the read-only holder for
' a single entry row.
Imports System.Text
Imports RENVATEC.Utilities

''' <summary>
''' Represents a Physical Inventory Take. Upon pushing this data into the Microsoft RMS database, we will generate a header record per category,
''' followed by a "Type - Stock Entry" record for each entry of that category within the take.
''' </summary>
Public Class RMSPhysicalInventory
    Implements IRMSData

    Private _added As Boolean = False
    ''' <summary>
    ''' Read with a fallback of 0. It filters the entry query and forms the tail of every
    ''' per-category transaction ID.
    ''' </summary>
    Private _physicalInventoryID As Long
    ''' <summary>
    ''' Written out only as yyyy-MM-dd HH:mm:ss text in the last argument of each category header.
    ''' </summary>
    Private _openTime As DateTime
    ''' <summary>
    ''' Serves as the time on every header and product row and as the time the existence check
    ''' matches on; Time reports it as well.
    ''' </summary>
    Private _closeTime As DateTime
    Private _description As String
    Private _code As String
    ''' <summary>
    ''' Maps each category ID to that category's entries. It stays empty when no entry of the take
    ''' joins to both an item and a category.
    ''' </summary>
    Private _entries As Dictionary(Of Long, List(Of RMSPhysicalInventoryEntry))

    Public Property Added() As Boolean Implements IRMSData.Added
        Get
            Return _added
        End Get
        Set(value As Boolean)
            _added = value
        End Set
    End Property

    Public ReadOnly Property ID() As Long Implements IRMSData.ID
        Get
            Return _physicalInventoryID
        End Get
    End Property

    Public ReadOnly Property Time() As DateTime Implements IRMSData.Time
        Get
            Return _closeTime
        End Get
    End Property

    Public ReadOnly Property Type() As RMS.RMSType Implements IRMSData.Type
        Get
            Return RMS.RMSType.PhysicalInventory
        End Get
    End Property

    Public Sub New(data As DataRow)
        _physicalInventoryID = MxDataUtility.LongValue(data("PhysicalInventoryID"), 0)
        _openTime = MxDataUtility.DateTimeValue(data("OpenTime"))
        _closeTime = MxDataUtility.DateTimeValue(data("CloseTime"))
        _code = MxDataUtility.StringValue(data("Code"), String.Empty)
        _description = MxDataUtility.StringValue(data("Description"), String.Empty)

        ' Loading happens here rather than in Insert, so a failed query throws MxException out of
        ' the constructor and no instance is made.
        GetInventoryEntries()
    End Sub

    Private Sub GetInventoryEntries()
        Dim error_string As String = System.String.Empty
        Dim dataSet As DataSet = Nothing
        Dim sqlCmd As New StringBuilder(1024)

        '  Load all the entries for this particular transaction. 
        _entries = New Dictionary(Of Long, List(Of RMSPhysicalInventoryEntry))

        sqlCmd.AppendLine("SELECT ")
        sqlCmd.AppendLine("	[PhysicalInventoryEntry].ID as PhysicalInventoryEntryID, ")
        sqlCmd.AppendLine("	[PhysicalInventoryEntry].CountTime, ")
        sqlCmd.AppendLine("	[PhysicalInventoryEntry].QuantityCounted, ")
        sqlCmd.AppendLine("	[Item].ID as ItemID, ")
        sqlCmd.AppendLine("	[Item].Description, ")
        sqlCmd.AppendLine("    [Item].ItemLookupCode, ")
        sqlCmd.AppendLine("	[Category].ID as CategoryID, ")
        sqlCmd.AppendLine("	[Category].Name as CategoryName ")
        sqlCmd.AppendLine("FROM ")
        sqlCmd.AppendLine("	[PhysicalInventoryEntry] ")
        ' Both joins are inner joins. An entry whose item is missing, or whose item's category is
        ' missing, is therefore left out of the take.
        sqlCmd.AppendLine("JOIN [Item] ")
        sqlCmd.AppendLine("ON [Item].ID=[PhysicalInventoryEntry].ItemID ")
        sqlCmd.AppendLine("JOIN [Category] ")
        sqlCmd.AppendLine("ON [Category].ID=[Item].CategoryID ")
        sqlCmd.AppendFormat("WHERE [PhysicalInventoryEntry].PhysicalInventoryID={0} {1}", _physicalInventoryID, vbNewLine)

        ' The result table is requested under the name physicalInventoryEntry, and the loop below
        ' reads it back by that same name.
        If Not RMS.SqlCommand_List(sqlCmd.ToString, "physicalInventoryEntry", error_string, dataSet) Then
            Throw New MxException(System.String.Format("Microsoft RMS: Error occurred getting detail from PhysicalInventoryEntry " & _
                                                       "(PhysicalInventoryID: {0}). SQL Error: {1}", _physicalInventoryID, error_string))
        End If

        For Each dataRow As DataRow In dataSet.Tables("physicalInventoryEntry").Rows
            'Group the records by their category.
            Dim categoryID As Long = MxDataUtility.LongValue(dataRow("CategoryID"), 0)

            ' The first entry of a category creates that category's list and later entries append
            ' to it. Each category therefore keeps its entries in the order the rows arrived.
            If Not _entries.ContainsKey(categoryID) Then
                _entries.Add(categoryID, New List(Of RMSPhysicalInventoryEntry))
            End If

            _entries(categoryID).Add(New RMSPhysicalInventoryEntry(dataRow))
        Next
    End Sub

    Public Function Insert() As Boolean Implements IRMSData.Insert
        '  If there are no entries, insert nothing.
        For Each categoryID As Long In _entries.Keys
            ' A distinct ID per category keeps each category's rows under a separate header
            ' for the same take, so a category already stored is passed over on its own.
            Dim uniqueTransactionID As Long = CreateTransactionID(categoryID)

            ' The check runs per category, so a category already found under this ID and close
            ' time is skipped while the remaining categories are still written.
            If RMS.CheckExists(RMS.RecordType.Header, uniqueTransactionID, _closeTime) Then Continue For

            'Header
            RMS.AddRowDB(RMS.RecordType.Header,
                         System.String.Empty,
                         uniqueTransactionID,
                         0,
                         _closeTime,
                         0,
                         String.Empty,
                         0,
                         0,
                         _description,
                         0,
                         0,
                         Nothing,
                         0,
                         String.Empty,
                         _openTime.ToString("yyyy-MM-dd HH:mm:ss"))


            ' Each product row carries the header's transaction ID, a zero amount, the counted
            ' quantity, the item's lookup code and ID, and the entry ID narrowed by CInt. CInt
            ' throws OverflowException for an entry ID above Integer.MaxValue.
            For Each entry As RMSPhysicalInventoryEntry In _entries(categoryID)
                RMS.AddRowDB(RMS.RecordType.Product,
                             RMS.RecordSubType.StockEntry,
                             uniqueTransactionID,
                             0,
                             _closeTime,
                             0,
                             String.Empty,
                             0.0,
                             entry.QuantityCounted,
                             entry.ItemLookUpCode,
                             entry.ItemID,
                             CInt(entry.PhysicalInventoryEntryID),
                             Nothing,
                             Nothing,
                             String.Empty,
                             entry.CountTime.ToString("yyyy-MM-dd HH:mm:ss"))
            Next
        Next

        ' True is returned whether every category was written, some were skipped, or the take had
        ' no entries.
        Return True
    End Function

    ''' <summary>
    ''' Builds the ID as text and then parses it. Category 12 with take 345 gives "-120000345",
    ''' which parses to -120000345, and category 0 with take 345 gives "-00000345", which parses to
    ''' -345. Long.Parse throws OverflowException when the joined digits exceed the Long range.
    ''' </summary>
    Private Function CreateTransactionID(categoryID As Long) As Long
        Return Long.Parse(String.Format("-{0}0000{1}", categoryID, _physicalInventoryID))
    End Function
End Class

''' <summary>
''' Holds one row of the entry query. The column names it reads are the aliases that query assigns,
''' such as PhysicalInventoryEntryID, ItemID, CategoryID and CategoryName.
''' </summary>
Public Class RMSPhysicalInventoryEntry
    Private _physicalInventoryEntryID As Long
    Private _countTime As DateTime
    Private _quantityCounted As Decimal
    Private _itemID As Long
    Private _description As String
    Private _itemLookupCode As String
    Private _categoryID As Long
    Private _categoryName As String

    Public ReadOnly Property PhysicalInventoryEntryID As Long
        Get
            Return _physicalInventoryEntryID
        End Get
    End Property

    Public ReadOnly Property CountTime As DateTime
        Get
            Return _countTime
        End Get
    End Property

    Public ReadOnly Property ItemID As Long
        Get
            Return _itemID
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return _description
        End Get
    End Property

    Public ReadOnly Property ItemLookUpCode As String
        Get
            Return _itemLookupCode
        End Get
    End Property

    Public ReadOnly Property QuantityCounted As Decimal
        Get
            Return _quantityCounted
        End Get
    End Property

    Public ReadOnly Property CategoryID As Long
        Get
            Return _categoryID
        End Get
    End Property

    Public ReadOnly Property CategoryName As String
        Get
            Return _categoryName
        End Get
    End Property

    ''' <summary>
    ''' Every column except CountTime is read with an explicit fallback of 0 or an empty string.
    ''' </summary>
    Public Sub New(data As DataRow)
        _physicalInventoryEntryID = MxDataUtility.LongValue(data("PhysicalInventoryEntryID"), 0)
        _countTime = MxDataUtility.DateTimeValue(data("CountTime"))
        ' Held as a Decimal, so a fractional count reaches the product row's quantity unchanged.
        _quantityCounted = MxDataUtility.DecimalValue(data("QuantityCounted"), 0)
        _itemID = MxDataUtility.LongValue(data("ItemID"), 0)
        _description = MxDataUtility.StringValue(data("Description"), String.Empty)
        _itemLookupCode = MxDataUtility.StringValue(data("ItemLookupCode"), String.Empty)
        _categoryID = MxDataUtility.LongValue(data("CategoryID"), 0)
        _categoryName = MxDataUtility.StringValue(data("CategoryName"), String.Empty)
    End Sub
End Class
