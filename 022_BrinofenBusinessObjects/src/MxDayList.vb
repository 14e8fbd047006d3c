' Collects MxDay entities, building one MxDay per row of a data reader or DataTable or per node of
' an XmlNodeList. It then offers lookup by ID, an EntityBase-typed copy and a reader view over the
' list.
Imports System.Collections.Generic
Imports System.Data
Imports System.Xml
Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities

<Serializable()> _
Public Class MxDayList
    Inherits List(Of MxDay)

    ''' <summary>
    ''' Linear scan that returns the first MxDay whose MXDayID matches, or Nothing when none does.
    ''' </summary>
    Public Function FindById(ByVal id As Int64) As MxDay

        For Each itm As MxDay In Me
            If itm.MXDayID = id Then
                Return itm
            End If
        Next

        Return Nothing

    End Function

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(reader As IDataReader, Optional closeAfterRead As Boolean = True)
        MyBase.New()

        ' Consumes every remaining row; each MxDay gets False so the reader stays open for the
        ' next Read.
        While reader.Read
            Me.Add(New MxDay(reader, False))
        End While

        ' The reader is closed only when asked and when it is not already closed.
        If Not reader.IsClosed Then
            If closeAfterRead Then
                reader.Close()
            End If
        End If
    End Sub

    Public Sub New(table As DataTable)
        MyBase.New()

        For Each row As DataRow In table.Rows
            Me.Add(New MxDay(row))
        Next
    End Sub

    Public Sub New(nodes As XmlNodeList)
        MyBase.New()

        For Each node As XmlNode In nodes
            Me.Add(New MxDay(node))
        Next
    End Sub

    ''' <summary>
    ''' Builds a new list holding the same MxDay objects, so later adds or removals are not shared
    ''' between the two lists.
    ''' </summary>
    Public Function ToBaseList() As List(Of EntityBase)

        Return New List(Of EntityBase)(ToArray())

    End Function

    Public Function CreateReader() As MxBusinessObjectDataReader(Of MxDay)
        Return New MxBusinessObjectDataReader(Of MxDay)(Me, MxDay.ReaderPropertyInformation)
    End Function

End Class
