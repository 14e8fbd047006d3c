' Holds CashCount objects in a serializable list that can be loaded from data-reader rows or
' DataTable rows. The list can be returned as an EntityBase list or as a data reader described by
' CashCount.ReaderPropertyInformation.
Imports System
Imports System.Data
Imports System.Collections.Generic
Imports RENVATEC.Utilities

<Serializable()> _
Public Class CashCountList
    Inherits List(Of CashCount)

#Region "Public Functions"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        ' Delegates with closeAfterRead True, so the reader is closed after the last row unless it
        ' is already closed.
        Me.New(reader, True)
    End Sub

    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
        ' Reading stops when Read returns False, so no rows yields an empty list.
        Do While reader.Read
            MyBase.Add(New CashCount(reader, False))
        Loop
        If Not reader.IsClosed Then
            If closeAfterRead Then
                reader.Close()
            End If
        End If

    End Sub

    Public Sub New(ByVal table As DataTable)
        For Each row As DataRow In table.Rows
            MyBase.Add(New CashCount(row))
        Next
    End Sub

    Public Function ToBaseList() As List(Of Brinofen.Common.Domain.EntityBase)
        ' The result is a separate list, so changing its membership does not affect this one.
        Return New List(Of Brinofen.Common.Domain.EntityBase)(Me.ToArray)
    End Function

    Public Function CreateReader() As MxBusinessObjectDataReader(Of CashCount)
        Return New MxBusinessObjectDataReader(Of CashCount)(Me, CashCount.ReaderPropertyInformation())
    End Function


#End Region

End Class
