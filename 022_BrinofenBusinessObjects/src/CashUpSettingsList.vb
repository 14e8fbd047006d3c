' Holds CashUpSettings objects in a serializable list loaded from data-reader rows. It converts to
' an EntityBase list or to a data reader described by CashUpSettings.ReaderPropertyInformation,
' and unlike CashCountList it has no DataTable constructor.
Imports System
Imports System.Data
Imports System.Collections.Generic
Imports RENVATEC.Utilities

<Serializable()> _
Public Class CashUpSettingsList
    Inherits List(Of CashUpSettings)

#Region "Public Functions"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        Me.New(reader, True)
    End Sub

    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
        Do While reader.Read
            MyBase.Add(New CashUpSettings(reader, False))
        Loop
        ' A reader that is already closed is not closed again. With closeAfterRead False the
        ' caller keeps the reader open and must close it.
        If Not reader.IsClosed Then
            If closeAfterRead Then
                reader.Close()
            End If
        End If
    End Sub

    Public Function ToBaseList() As List(Of Brinofen.Common.Domain.EntityBase)
        Return New List(Of Brinofen.Common.Domain.EntityBase)(Me.ToArray)
    End Function

    Public Function CreateReader() As MxBusinessObjectDataReader(Of CashUpSettings)
        Return New MxBusinessObjectDataReader(Of CashUpSettings)(Me, CashUpSettings.ReaderPropertyInformation())
    End Function

#End Region

End Class
