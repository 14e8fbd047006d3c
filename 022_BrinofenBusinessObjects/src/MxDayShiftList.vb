' Collects MxDayShift objects loaded from a data reader, a DataTable or an XML node list. It
' offers a filter by day, a copy typed as EntityBase, and a data reader over itself.
Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities
Imports System.Collections.Generic
Imports System.Diagnostics.CodeAnalysis

<Serializable()> _
Public Class MxDayShiftList
    Inherits List(Of MxDayShift)

    ''' <summary>
    ''' Returns a new list sharing the same objects whose MXDayID equals dayId; with no match it is
    ''' empty.
    ''' </summary>
    Public Function FindByDayId(dayId As Long) As MxDayShiftList
        Dim l As New MxDayShiftList
        For Each s As MxDayShift In Me
            If (s.MXDayID = dayId) Then
                l.Add(s)
            End If
        Next
        Return l
    End Function

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Each MxDayShift reads the current row with closeAfterRead False so the loop can continue.
    ''' Afterwards the reader is closed only if it is still open and closeAfterRead is True.
    ''' </summary>
    Public Sub New(reader As IDataReader, Optional closeAfterRead As Boolean = True)
        While reader.Read()
            Me.Add(New MxDayShift(reader, False))
        End While

        If Not reader.IsClosed Then
            If closeAfterRead Then
                reader.Close()
            End If
        End If
    End Sub

    Public Sub New(table As DataTable)
        For Each row As DataRow In table.Rows
            Me.Add(New MxDayShift(row))
        Next
    End Sub

    Public Sub New(nodes As Xml.XmlNodeList)
        For Each node As Xml.XmlNode In nodes
            Me.Add(New MxDayShift(node))
        Next
    End Sub

    Public Function ToBaseList() As List(Of EntityBase)
        Return New List(Of EntityBase)(ToArray())
    End Function

    Public Function CreateReader() As MxBusinessObjectDataReader(Of MxDayShift)
        Return New MxBusinessObjectDataReader(Of MxDayShift)(Me, MxDayShift.ReaderPropertyInformation)
    End Function
End Class
