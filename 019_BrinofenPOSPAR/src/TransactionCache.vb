' Remembers which transactions and records have already been seen, so that repeats can be
' detected. Each Add builds a formatted string key and stores it in one shared Hashtable. The
' matching Check rebuilds the same key and returns True when a non-empty value is stored under it.
' Clear empties every entry at once.
Imports System

Public Class TransactionCache

#Region " Instance Variables"

    Private Const initialCacheSize As Integer = 100000
    ''' <summary>
    ''' The capacity is only a starting size; the table still grows past 100000 entries.
    ''' </summary>
    Private Cache As New Hashtable(initialCacheSize)

#End Region


#Region " Transaction-based methods."


    Public Sub Add(ByVal posTransactionID As Integer, ByVal pollDate As DateTime, ByVal registerID As Integer)
        ' Assigning through the indexer overwrites any existing entry, so adding the same
        ' transaction twice does not throw.
        Cache.Item(CreateCacheKey(posTransactionID, pollDate, registerID)) = DateTime.Now.ToString ' The value is not important, we just want the key added to the cache.
    End Sub

    Public Function Check(ByVal posTransactionID As Integer, ByVal pollDate As DateTime, ByVal registerID As Integer) As Boolean
        If String.IsNullOrEmpty(CType(Me.Cache.Item(CreateCacheKey(posTransactionID, pollDate, registerID)), String)) Then Return False
        Return True
    End Function

    Public Sub Clear()
        Me.Cache.Clear()
    End Sub

    Private Function CreateCacheKey(ByVal posTransactionID As Integer, ByVal pollDate As DateTime, ByVal registerID As Integer) As String
        ' The poll time is kept only to the second, so times that differ only in milliseconds give
        ' the same key. For example, ID 42 on register 3 yields "ID42REG3DATE" followed by
        ' fourteen digits.
        Return String.Format("ID{0}REG{1}DATE{2:yyyyMMddHHmmss}", posTransactionID, registerID, pollDate)
    End Function

#End Region

#Region " Record-based methods."

    Public Sub Add(ByVal recordSubType As String, ByVal pollDate As DateTime)
        ' Hashtable.Add throws ArgumentException when the key already exists, so callers should
        ' call Check first.
        Me.Cache.Add(CreateCacheKey(recordSubType, pollDate), DateTime.Now.ToString)
    End Sub

    Public Sub Add(ByVal recordSubType As String, ByVal pollDate As DateTime, ByVal ID As Integer)
        Me.Cache.Add(CreateCacheKey(recordSubType, pollDate, ID), DateTime.Now.ToString)
    End Sub

    Public Function Check(ByVal recordSubType As String, ByVal pollDate As DateTime) As Boolean
        If String.IsNullOrEmpty(CType(Me.Cache.Item(CreateCacheKey(recordSubType, pollDate)), String)) Then Return False
        Return True
    End Function

    Public Function Check(ByVal recordSubType As String, ByVal pollDate As DateTime, ByVal ID As Integer) As Boolean
        If String.IsNullOrEmpty(CType(Me.Cache.Item(CreateCacheKey(recordSubType, pollDate, ID)), String)) Then Return False
        Return True
    End Function

    Private Function CreateCacheKey(ByVal recordSubType As String, ByVal pollDate As DateTime) As String
        ' The fixed "ID0" prefix makes this key equal to the three-argument form with ID 0, so
        ' both overloads see the same entry.
        Return String.Format("ID0TYPE{0}DATE{1:yyyyMMddHHmmss}", recordSubType, pollDate)
    End Function

    Private Function CreateCacheKey(ByVal recordSubType As String, ByVal pollDate As DateTime, ByVal ID As Integer) As String
        Return String.Format("ID{0}TYPE{1}DATE{2:yyyyMMddHHmmss}", ID, recordSubType, pollDate)
    End Function

#End Region

End Class
