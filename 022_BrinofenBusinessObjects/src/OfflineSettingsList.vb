' Builds a list of OfflineSettings from every remaining reader row, keeping the reader open
' between rows and closing it at the end; ToBusinessObjectList copies the references into a
' base-typed list.
Imports System.Data

<Serializable()>
Public Class OfflineSettingsList
    Inherits System.Collections.Generic.List(Of OfflineSettings)

    Public Sub New()
        'Make new instance here or when updating from a legacy datareader
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        Do While (reader.Read)
            Me.Add(New OfflineSettings(reader, False))
        Loop

        If reader.IsClosed = False Then
            reader.Close()
        End If
    End Sub

    Public Function ToBusinessObjectList() As Generic.List(Of MxBusinessObject)
        Return New Generic.List(Of MxBusinessObject)(Me.ToArray)
    End Function
End Class
