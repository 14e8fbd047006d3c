' Holds BusinessUser objects in a serializable list. The list can be filled from an existing
' collection, from data-reader rows or from DataTable rows. It can be returned as an EntityBase
' list, or as a data reader described by BusinessUser.ReaderPropertyInformation.
Imports System
Imports System.Data
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports RENVATEC.Utilities

<Serializable()> _
Public Class BusinessUserList
    Inherits List(Of BusinessUser)

#Region "Public Functions"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal collection As IEnumerable(Of BusinessUser))
        MyBase.New(collection)
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        ' Defaults to closing the reader once all rows have been read.
        Me.New(reader, True)
    End Sub

    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
        Do While reader.Read
            MyBase.Add(New BusinessUser(reader, False))
        Loop
        ' IsClosed is checked first, so a reader that is already closed is left alone.
        If Not reader.IsClosed Then
            If closeAfterRead Then
                reader.Close()
            End If
        End If
    End Sub

    Public Sub New(ByVal table As DataTable)
        ' One BusinessUser is built for each DataRow, in table order, and an empty table gives an
        ' empty list.
        For Each row As DataRow In table.Rows
            MyBase.Add(New BusinessUser(row))
        Next
    End Sub

    Public Function ToBaseList() As List(Of Brinofen.Common.Domain.EntityBase)
        Return New List(Of Brinofen.Common.Domain.EntityBase)(Me.ToArray)
    End Function

    Public Function CreateReader() As MxBusinessObjectDataReader(Of BusinessUser)
        Return New MxBusinessObjectDataReader(Of BusinessUser)(Me, BusinessUser.ReaderPropertyInformation())
    End Function

#End Region

End Class
