' Holds one BankingDepositSettings per row read from a data reader. It can hand the items back as
' a plain EntityBase list or as a reader over the same objects.
Imports System.Collections.Generic
Imports RENVATEC.Utilities
Imports Brinofen.Common.Domain

<Serializable()> _
Public Class BankingDepositSettingsList
Inherits List(Of BankingDepositSettings)

#Region " Constructors "

Public Sub New()
End Sub

Public Sub New(ByVal reader As IDataReader)
    Me.New(reader, True)
End Sub

Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
    While reader.Read
        ' Each row object gets False so the reader stays open for the next Read, and only the list
        ' decides whether to close it.
        Me.Add(New BankingDepositSettings(reader, False))
    End While
    If Not reader.IsClosed Then
        If closeAfterRead Then
            reader.Close()
        End If
    End If
End Sub

Public Function ToBaseList() As List(Of EntityBase)
    Return New List(Of EntityBase)(Me.ToArray)
End Function

Public Function CreateReader() As MxBusinessObjectDataReader(Of BankingDepositSettings)
    Return New MxBusinessObjectDataReader(Of BankingDepositSettings)(Me, BankingDepositSettings.ReaderPropertyInformation())
End Function

#End Region

End Class
