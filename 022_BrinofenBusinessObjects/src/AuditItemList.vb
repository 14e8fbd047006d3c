' Holds AuditItem entities as a typed list that can be filled from a data reader, returned as an
' MxBusinessObject list, or exposed as a reader described by AuditItem.PropertyInformation.
Imports RENVATEC.Utilities

<Serializable()> _
Public Class AuditItemList
   Inherits System.Collections.Generic.List(Of AuditItem)


#Region " Constructors "

    Public Sub New()
        MyBase.new()
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        MyBase.new()

        While (reader.Read)
            MyBase.Add(New AuditItem(reader, False))
        End While

        ' The reader is closed after the last row in every case, with no option to keep it open.
        If Not reader.IsClosed Then
            reader.Close()
        End If

    End Sub

#End Region

#Region " Methods "

    Public Function ToBusinessObjectList() As Generic.List(Of MxBusinessObject)
        Return New Generic.List(Of MxBusinessObject)(Me.ToArray)
    End Function

    Public Function CreateReader() As MxBusinessObjectDataReader(Of AuditItem)
        Return New MxBusinessObjectDataReader(Of AuditItem)(Me, AuditItem.PropertyInformation)
    End Function


#End Region


End Class
