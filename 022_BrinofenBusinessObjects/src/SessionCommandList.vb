' Collects session commands from every remaining row of a data reader, and can expose the list
' again as a data reader built on SessionCommand's reader property set.
Imports System.Data
Imports RENVATEC.Utilities
Imports System.Collections.ObjectModel

''' -----------------------------------------------------------------------------
'''<summary>
''' Represents a collection of SessionCommand objects.
''' </summary>
''' -----------------------------------------------------------------------------
<Serializable()> _
Partial Public Class SessionCommandList
    Inherits List(Of SessionCommand)

#Region " Constructors "
    Public Sub New()
    End Sub

    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        While (reader.Read())
            ' Passing False keeps each item from closing the reader in the middle of the loop.
            Add(New SessionCommand(reader, False))
        End While
        If Not (reader.IsClosed) Then
            ' When closeAfterRead is False, the caller keeps the reader open and remains
            ' responsible for it.
            If closeAfterRead Then reader.Close()
        End If
    End Sub
#End Region

#Region " Public Methods "
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        ' The new list holds the same SessionCommand references, not copies.
        Return New List(Of MxBusinessObject)(Me.ToArray)
    End Function

    Public Function CreateReader() As MxBusinessObjectDataReader(Of SessionCommand)
        Return New MxBusinessObjectDataReader(Of SessionCommand)(Me, SessionCommand.ReaderPropertyInformation)
    End Function
#End Region

End Class
