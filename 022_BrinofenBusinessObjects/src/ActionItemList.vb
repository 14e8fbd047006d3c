' Holds ActionItem entities as a typed list that can be filled row by row from a data reader,
' widened to an EntityBase list, exposed as a reader described by
' ActionItem.ReaderPropertyInformation, or copied.
Imports RENVATEC.Utilities

<Serializable()> _
Public Class ActionItemList


    Inherits System.Collections.Generic.List(Of Brinofen.BusinessObjects.ActionItem)


#Region " Constructors "

    Public Sub New()
        MyBase.new()
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        ' The one-argument form always closes the reader once all rows are read.
        Me.New(reader, True)
    End Sub

    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
        MyBase.New()

        While (reader.Read)
            MyBase.Add(New ActionItem(reader, False))
        End While

        If Not reader.IsClosed AndAlso closeAfterRead = True Then
            reader.Close()
        End If

    End Sub

#End Region

#Region " Methods "

    Public Function ToBaseList() As Generic.List(Of Brinofen.Common.Domain.EntityBase)
        Return New Generic.List(Of Brinofen.Common.Domain.EntityBase)(Me.ToArray)
    End Function

    Public Function CreateReader() As MxBusinessObjectDataReader(Of ActionItem)
        Return New MxBusinessObjectDataReader(Of ActionItem)(Me, ActionItem.ReaderPropertyInformation)
    End Function

    Public Function Copy() As ActionItemList
        Dim copyList As New ActionItemList

        For Each entity In Me
            ' Each entry goes through the ActionItem constructor that takes an ActionItem, so the
            ' copy holds new instances rather than the same references.
            copyList.Add(New ActionItem(entity))
        Next

        Return copyList
    End Function

#End Region

End Class
