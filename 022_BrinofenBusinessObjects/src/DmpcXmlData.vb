' Holds a document of per-date, per-item interval figures (Projected, Sold, Adjusted) and answers
' range sums over it with XPath. Construction loads the document, then builds a whole-day total
' for each date and item. GetSumBetweenIntervalsForADate reads that cache only for the full 0 to
' 2355 range and queries the XML otherwise. AdjustIntervals and ResetAllAdjustments change
' Adjusted in the XML and patch the matching cache entries, so the cache needs an entry for every
' date and item they touch.
Imports System.Xml
Imports System.IO
Imports RENVATEC
Imports RENVATEC.Utilities
Imports System.Text

Public Class DmpcXmlData
    Private _testData As XmlDocument
    Private _cachedData As _
        SortedDictionary(Of String, DmpcXmlData.CacheData) = _
    New SortedDictionary(Of String, DmpcXmlData.CacheData)


#Region " Constructors "

    Public Sub New(ByVal document As XmlDocument)
        _testData = document
        CreateCachedData()
    End Sub

    Public Sub New(ByVal dataFilePath As String)
        _testData = New XmlDocument()
        ' Only these three extensions load content; compressed files are decompressed to UTF-8
        ' text first, and any other extension leaves the document empty before the cache is built.
        Select Case Path.GetExtension(dataFilePath)
            Case ".gz"
                Dim src As Byte() = File.ReadAllBytes(dataFilePath)
                Dim decompressed As String = DecompressString(src, Encoding.UTF8, CompressionFormat.GZip)
                _testData.LoadXml(decompressed)
            Case ".zip"
                Dim src As Byte() = File.ReadAllBytes(dataFilePath)
                Dim decompressed As String = DecompressString(src, Encoding.UTF8, CompressionFormat.Zip)
                _testData.LoadXml(decompressed)
            Case ".xml"
                _testData.Load(dataFilePath)
        End Select
        CreateCachedData()
    End Sub

#End Region

    ''' <summary>
    ''' Passes useCache False because the cache is what is being built; 0 and 2355 are the bounds
    ''' the cache treats as a whole day. Item ids come from the first data node only, so a date
    ''' lacking an item gets totals from an empty match, and a repeated date or item id repeats a
    ''' key and makes Add throw ArgumentException.
    ''' </summary>
    Private Sub CreateCachedData()
        _cachedData.Clear()
        For Each dmpcDate As Date In GetDistinctDates()
            For Each itemid As Integer In GetDistinctItemIds()
                Dim siTmp As SoldProjectedInfo = _
                    GetSumBetweenIntervalsForADate(dmpcDate, _
                                                   itemid, _
                                                   0, _
                                                   2355, _
                                                   False)
                Dim cd As New CacheData
                cd.ItemId = siTmp.ItemId
                cd.Adjusted = siTmp.Adjusted
                cd.Projected = siTmp.Projected
                cd.Sold = siTmp.Sold
                cd.CacheDate = dmpcDate
                _cachedData.Add(cd.Key, cd)
            Next
        Next
    End Sub

    Public Sub ResetAllAdjustments(ByVal dataDate As Date)
        Dim xpr As String
        Dim xpi As XPath.XPathNodeIterator
        ' The Date attribute must equal this exact yyyy-MM-ddT00:00:00 text; the // step reaches
        ' the intervals of every Item under that date.
        xpr = String.Format("xml/DmpcData[@Date='{0}']//Interval", _
                            dataDate.ToString("yyyy-MM-dd") & "T00:00:00")
        xpi = _testData.CreateNavigator.Select(xpr)

        While xpi.MoveNext
            ' Copying Projected's text into Adjusted undoes any earlier scaling by
            ' AdjustIntervals.
            xpi.Current.SelectSingleNode("Adjusted").SetValue(xpi.Current.SelectSingleNode("Projected").Value)
        End While

        ' Keeps the whole-day cache in step with the XML; a dataDate not in the file has no key,
        ' and the lookup throws KeyNotFoundException.
        For Each itemid As Integer In GetDistinctItemIds()
            _cachedData(DmpcXmlData.CacheData.MakeKey(itemid, dataDate)).Adjusted = _
                _cachedData(DmpcXmlData.CacheData.MakeKey(itemid, dataDate)).Projected
        Next


    End Sub

    ''' <summary>
    ''' Multiplies Adjusted in each interval of the inclusive range by adjustment. Example: Adjusted
    ''' values 10 and 20 with adjustment 1.5 become 15 and 30, giving a returned Adjusted of 45 and
    ''' a cache increase of 15. With simulate True the XML is left alone but the returned total
    ''' still shows the scaled values.
    ''' </summary>
    Public Function AdjustIntervals(ByVal dataDate As Date, _
                            ByVal itemId As Integer, _
                            ByVal startInterval As Integer, _
                            ByVal endInterval As Integer, _
                            ByVal adjustment As Double, _
                            ByVal simulate As Boolean) As SoldProjectedInfo
        Dim sXpr As String
        Dim xpi As XPath.XPathNodeIterator
        ' Bounds are padded to four digits, e.g. 930 becomes "0930", which XPath still reads as
        ' the number 930 when comparing to @Value.
        sXpr = String.Format(QueryFormat, _
                             dataDate.ToString("yyyy-MM-dd") & "T00:00:00", _
                                 itemId.ToString, _
                                 startInterval.ToString("0000"), _
                                 endInterval.ToString("0000"))
        xpi = _testData.CreateNavigator.Select(sXpr)
        Dim si As New SoldProjectedInfo()
        si.ItemId = itemId

        Dim adjDelta As Double = 0.0
        While xpi.MoveNext
            Dim currAdjusted As Double = xpi.Current.SelectSingleNode("Adjusted").ValueAsDouble
            Dim newAdjusted As Double = currAdjusted * adjustment
            si.Adjusted += newAdjusted

            If Not simulate Then
                xpi.Current.SelectSingleNode("Adjusted").SetValue(XmlConvert.ToString(newAdjusted))
                ' Only the change is tracked, so the day's cached total can be patched without
                ' re-summing every interval.
                adjDelta += newAdjusted - currAdjusted
            End If

            si.Projected += xpi.Current.SelectSingleNode("Projected").ValueAsDouble
            si.Sold += xpi.Current.SelectSingleNode("Sold").ValueAsDouble
        End While
        ' Runs even when simulating, adding 0; a date or item absent from the cache throws
        ' KeyNotFoundException here.
        _cachedData(DmpcXmlData.CacheData.MakeKey(itemId, dataDate)).Adjusted += adjDelta

        Return si

    End Function

    Public Function GetSumBetweenIntervalsForADate(ByVal dataDate As Date, _
                        ByVal itemId As Integer, _
                        ByVal startInterval As Integer, _
                        ByVal endInterval As Integer) As SoldProjectedInfo

        Return GetSumBetweenIntervalsForADate(dataDate, _
                                              itemId, _
                                              startInterval, _
                                              endInterval, _
                                              True)

    End Function

    Protected Const QueryFormat As String = "xml/DmpcData[@Date='{0}']/Item[@ItemId='{1}']/Interval[@Value >= {2} and @Value <= {3}]"
    ''' <summary>
    ''' The cache is used only for exactly 0 to 2355 with useCache True; any other case sums the XML
    ''' through ProcessQuery. A cache hit returns the cached object itself, so later adjustments
    ''' show through it.
    ''' </summary>
    Public Function GetSumBetweenIntervalsForADate(ByVal dataDate As Date, _
                                      ByVal itemId As Integer, _
                                      ByVal startInterval As Integer, _
                                      ByVal endInterval As Integer, _
                                      ByVal useCache As Boolean) As SoldProjectedInfo
        Dim si As SoldProjectedInfo
        If useCache AndAlso startInterval = 0 AndAlso endInterval = 2355 Then
            si = _cachedData(DmpcXmlData.CacheData.MakeKey(itemId, dataDate))
        Else
            Dim sXpr As String
            sXpr = String.Format(QueryFormat, _
                                 dataDate.ToString("yyyy-MM-dd") & "T00:00:00", _
                                     itemId.ToString, _
                                     startInterval.ToString("0000"), _
                                     endInterval.ToString("0000"))
            si = ProcessQuery(itemId.ToString, sXpr)
        End If

        Return si
    End Function

    ''' <summary>
    ''' Collects the Key attribute of each matched Interval, read with no namespace, in document
    ''' order.
    ''' </summary>
    Private Function GetIntervalsFromQuery(ByVal query As String) As String()
        Dim result As New List(Of String)
        Dim nav As XPath.XPathNavigator = XmlData.CreateNavigator
        Dim nsmgr As New XmlNamespaceManager(nav.NameTable)
        Dim xpi As XPath.XPathNodeIterator = nav.Select(query)

        While xpi.MoveNext()
            result.Add(xpi.Current.GetAttribute("Key", nsmgr.DefaultNamespace))
        End While

        Return result.ToArray
    End Function

    Public Function GetIntervalsForFirstDay() As String()
        Dim sXpr As String = _
            "xml/DmpcData[1]/Item[1]/Interval"
        Return GetIntervalsFromQuery(sXpr)
    End Function
    Public Function GetIntervalsForADay(ByVal dataDate As Date) As String()
        Dim sXpr As String = _
            String.Format("xml/DmpcData[@Date='{0}']/Item[1]/Interval", _
                dataDate.ToString("yyyy-MM-dd") & "T00:00:00")
        Return GetIntervalsFromQuery(sXpr)
    End Function

    ''' <summary>
    ''' Returns one entry per DmpcData at any depth under xml, in document order; repeated dates are
    ''' kept, not merged, and each Date attribute is converted to Date implicitly.
    ''' </summary>
    Public Function GetDistinctDates() As Date()
        Dim result As New List(Of Date)
        Dim nav As XPath.XPathNavigator = XmlData.CreateNavigator
        Dim nsmgr As New XmlNamespaceManager(nav.NameTable)
        Dim xpi As XPath.XPathNodeIterator = nav.Select("xml//DmpcData")

        While xpi.MoveNext()
            result.Add(xpi.Current.GetAttribute("Date", nsmgr.DefaultNamespace))
        End While

        Return result.ToArray
    End Function

    Public Function GetDistinctItemIds() As Integer()
        Dim result As New List(Of Integer)
        ' Lists the Item children of the document's first child's first child only, with no
        ' merging of repeated ids.
        Dim nav As XPath.XPathNavigator = XmlData.FirstChild.FirstChild.CreateNavigator
        Dim nsmgr As New XmlNamespaceManager(nav.NameTable)
        Dim xpi As XPath.XPathNodeIterator = nav.Select("Item")

        While xpi.MoveNext()
            result.Add(xpi.Current.GetAttribute("ItemId", nsmgr.DefaultNamespace))
        End While

        Return result.ToArray
    End Function
    
    ''' <summary>
    ''' Sums all three figures over every matched node; each node needs Projected, Sold and Adjusted
    ''' children, or SelectSingleNode returns Nothing and the read throws NullReferenceException.
    ''' </summary>
    Public Function ProcessQuery(ByVal itemid As String, _
                                  ByVal query As String) As SoldProjectedInfo
        Dim nav As XPath.XPathNavigator = _testData.CreateNavigator
        Dim si As SoldProjectedInfo = New SoldProjectedInfo
        si.ItemId = itemid
        Dim xpi As XPath.XPathNodeIterator = nav.Select(query)
        While xpi.MoveNext
            si.Projected += xpi.Current.SelectSingleNode("Projected").ValueAsDouble
            si.Sold += xpi.Current.SelectSingleNode("Sold").ValueAsDouble
            si.Adjusted += xpi.Current.SelectSingleNode("Adjusted").ValueAsDouble
        End While
        Return si
    End Function


#Region " Properties "

    Public ReadOnly Property XmlData() As XmlDocument
        Get
            Return _testData
        End Get
    End Property

#End Region

    ''' <summary>
    ''' A cache entry is a SoldProjectedInfo tagged with its date so it can form its own dictionary
    ''' key.
    ''' </summary>
    Private Class CacheData : Inherits SoldProjectedInfo
        Public Property CacheDate() As Date
        Public ReadOnly Property Key() As String
            Get
                Return MakeKey(Me.ItemId, Me.CacheDate)
            End Get
        End Property
        ''' <summary>
        ''' The key is the current culture's short date text followed directly by the id digits;
        ''' building and lookup both go through this method, so they agree only under the same
        ''' culture.
        ''' </summary>
        Public Shared Function MakeKey(ByVal itemId As Integer, ByVal dt As Date) As String
            Return dt.ToShortDateString & _
                itemId.ToString
        End Function
    End Class

End Class
