' Serves projection item sales from in-memory DMPC XML through IProjectionItemData; the sales
' query is the only member supported, and the others throw NotImplementedException. A sales
' request picks the Interval nodes on the start date's day whose Value lies after the start time
' and up to the end time, keeps those with a positive Sold, and returns them in a DataSet ordered
' by PollDate. Rows are numbered 1, 2, 3 and so on in that order, and rows up to lastSalesID are
' dropped, so repeated calls with the last id seen return only later rows.
Imports System.Data
Imports System.Xml
Imports System.Xml.XPath


Public Class XmlItemData
    Inherits XmlDataBase
    Implements IProjectionItemData

    Private Shared _id As Long = 0

    Public Sub New(ByVal data As DmpcXmlData, ByVal currentDay As DateTime)
        MyBase.New(data, currentDay)
    End Sub

    Public Function qryRENVATECProjectionItem_GetSalesAndMappings(ByVal lastSalesID As Long, ByVal startDate As DateTime, ByVal endDate As DateTime) As DataSet Implements IProjectionItemData.qryRENVATECProjectionItem_GetSalesAndMappings
        Return GetSales(lastSalesID, startDate, endDate)
    End Function

    Public Function qryRENVATECProjectionItem_GetAll_Reader() As IDataReader Implements IProjectionItemData.qryRENVATECProjectionItem_GetAll_Reader
        Throw New NotImplementedException()
    End Function

    Public Function qryRENVATECProjectionItem_GetAllWithCounters_Reader() As IDataReader Implements IProjectionItemData.qryRENVATECProjectionItem_GetAllWithCounters_Reader
        Throw New NotImplementedException()
    End Function

    Public Function qryRENVATECProjectionItem_GetByID_Reader(ByVal itemID As Integer) As IDataReader Implements IProjectionItemData.qryRENVATECProjectionItem_GetByID_Reader
        Throw New NotImplementedException()
    End Function

    Public Function qryRENVATECProjectionItem_GetCookTime_Reader(ByVal itemID As Integer, ByVal quantity As Double) As IDataReader Implements IProjectionItemData.qryRENVATECProjectionItem_GetCookTime_Reader
        Throw New NotImplementedException()
    End Function

    Public Function qryRENVATECProjectionItem_GetPLUCodeMappings(ByVal itemID As Integer, ByVal entityID As Long) As DataSet Implements IProjectionItemData.qryRENVATECProjectionItem_GetPLUCodeMappings
        Throw New NotImplementedException()
    End Function

    Public Function qryRENVATECProjectionItem_InsertWaste(ByVal itemID As Integer, ByVal pollDate As Date, ByVal quantity As Double) As Integer Implements IProjectionItemData.qryRENVATECProjectionItem_InsertWaste
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Column layout shared by the scratch and result tables; the PollDate sort on the default view
    ''' is what FillTableFromIterator numbers rows by.
    ''' </summary>
    Private Function CreateSalesTable() As DataTable
        Dim dt As New DataTable()
        dt.Columns.Add("SalesMainId", GetType(Long))
        dt.Columns.Add("PollDate", GetType(DateTime))
        dt.Columns.Add("ItemId", GetType(Double))
        dt.Columns.Add("PollCount", GetType(Double))
        dt.Columns.Add("Quantity", GetType(Double))
        dt.Columns.Add("Interval", GetType(String))
        dt.DefaultView.Sort = "PollDate"
        Return dt
    End Function

    Private _navigator As XPathNavigator
    Private ReadOnly Property Navigator() As XPathNavigator
        Get
            If _navigator Is Nothing Then
                _navigator = Data.XmlData.CreateNavigator()
            End If
            Return _navigator
        End Get
    End Property

    ''' <summary>
    ''' Created once and reused; only its DefaultNamespace is used, passed to the ancestor and
    ''' attribute lookups.
    ''' </summary>
    Private _ns As XmlNamespaceManager
    Private ReadOnly Property NameSpaceManager() As XmlNamespaceManager
        Get
            If _ns Is Nothing Then
                _ns = New XmlNamespaceManager(Navigator.NameTable)
            End If
            Return _ns
        End Get
    End Property

    ''' <summary>
    ''' Only startDate's day selects the DmpcData node, while endDate supplies just its time. For
    ''' example, a start of 10:30 and an end of 11:00 select intervals with Value &gt; 1030 and
    ''' &lt;= 1100, which XPath compares as numbers.
    ''' </summary>
    Private Function GetSales(ByVal lastSalesId As Long, ByVal startDate As DateTime, ByVal endDate As DateTime) As DataSet
        Dim edDate As String = String.Format("{0}T00:00:00", startDate.ToString("yyyy-MM-dd"))
        Dim stTime As String = startDate.ToString("HH:mm").Replace(":", "")
        Dim edTime As String = endDate.ToString("HH:mm").Replace(":", "")
        Dim query As String = "xml/DmpcData[@Date='{0}']//Interval[@Value > {1} and @Value <= {2}]"
        Dim it As XPathNodeIterator = Navigator.Select(String.Format(query, edDate, stTime, edTime))
        Dim ds As New DataSet
        Dim tbl As DataTable = FillTableFromIterator(lastSalesId, it, edDate)
        ds.Tables.Add(tbl)
        Return ds
    End Function

    ''' <summary>
    ''' Two passes: first collect every interval with Sold &gt; 0 into tmp, then walk tmp's
    ''' PollDate-sorted view, assign ids and copy the rows kept into dt.
    ''' </summary>
    Private Function FillTableFromIterator(ByVal lastSalesId As Long, ByVal iterator As XPathNodeIterator, ByVal datestring As String) As DataTable
        Dim tmp As DataTable = CreateSalesTable()
        Dim dt As DataTable = CreateSalesTable()
        While iterator.MoveNext
            If iterator.Current.SelectSingleNode("Sold").ValueAsDouble > 0 Then
                Dim dr As DataRow = tmp.NewRow
                ' Takes the nearest Item ancestor, the node itself included, to read the ItemId
                ' for this interval.
                Dim parent As XPathNodeIterator = iterator.Current.SelectAncestors("Item", NameSpaceManager.DefaultNamespace, True)
                parent.MoveNext()
                dr!ItemID = CInt(parent.Current.GetAttribute("ItemId", NameSpaceManager.DefaultNamespace))
                dr!PollCount = 1
                dr!Quantity = iterator.Current.SelectSingleNode("Sold").ValueAsDouble
                dr!Interval = iterator.Current.GetAttribute("Key", NameSpaceManager.DefaultNamespace)
                ' PollDate is the day string with "00:00" replaced by the interval Key; for
                ' example, Key "10:45" turns "yyyy-MM-ddT00:00:00" into "yyyy-MM-ddT10:45:00", so
                ' Key must be HH:mm text.
                dr!PollDate = CDate(datestring.Replace("00:00", dr!Interval.ToString()))
                tmp.Rows.Add(dr)
            End If
        End While

        ' Ids are positions in PollDate order and count skipped rows too, so they stay the same
        ' between calls only while new sales sort after existing ones.
        Dim tmp_id As Long = 0
        For Each drv As DataRowView In tmp.DefaultView
            tmp_id += 1
            If tmp_id <= lastSalesId Then
                Continue For
            End If
            drv.Row!SalesMainID = tmp_id
            dt.ImportRow(drv.Row)
        Next

        Return dt
    End Function

End Class
