' Builds one BankingEftposRecon per Read from a reader and closes the reader afterwards if it is
' still open. ToBusinessObjectList copies the items into an MxBusinessObject list.
Imports System.Collections.Generic

<Serializable()> _
Public Class BankingEftposReconList
    Inherits List(Of BankingEftposRecon)

    Public Sub New()
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        While reader.Read
            Me.Add(New BankingEftposRecon(reader, False))
        End While
        If Not reader.IsClosed Then
            reader.Close()
        End If
    End Sub

    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(Me.ToArray)
    End Function
  
End Class
