' Collects CustomIDMappedImportMapSourceItemSubGroup objects. It is filled from every remaining
' data reader row, exposed again as a data reader through CreateReader, widened to an
' MxBusinessObject list, or duplicated element by element.
Imports RENVATEC.Utilities

<Serializable()> _
Public Class CustomIDMappedImportMapSourceItemSubGroupList
    Inherits System.Collections.Generic.List(Of CustomIDMappedImportMapSourceItemSubGroup)

#Region "CONSTRUCTORS"
	Public Sub New()
    End Sub

    ''' <summary>
    ''' Each element is built with closeAfterRead False so the loop can keep calling Read. No rows
    ''' gives an empty list. The reader is closed afterwards only if it is still open and
    ''' closeAfterRead is True.
    ''' </summary>
    Public Sub New(ByVal reader As System.Data.IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        While reader.Read
            MyBase.Add(New CustomIDMappedImportMapSourceItemSubGroup(reader, False))
        End While
        If Not reader.IsClosed AndAlso closeAfterRead Then
            reader.Close()
        End If
    End Sub
#End Region

#Region "M:ToBusinessObjectList"
    ''' <summary>
    ''' Shares this list's instances rather than copying them.
    ''' </summary>
    Public Function ToBusinessObjectList() As System.Collections.Generic.List(Of MxBusinessObject)
        Return New System.Collections.Generic.List(Of MxBusinessObject)(ToArray)
    End Function
#End Region

#Region "M:CreateReader"
    Public Function CreateReader() As MxBusinessObjectDataReader(Of CustomIDMappedImportMapSourceItemSubGroup)
        Return New MxBusinessObjectDataReader(Of CustomIDMappedImportMapSourceItemSubGroup)(Me, CustomIDMappedImportMapSourceItemSubGroup.ReaderPropertyInformation)
    End Function
#End Region

#Region "Copy"
    ''' <summary>
    ''' Creates a fresh object for every element, so edits to the copy's IDs do not affect this
    ''' list.
    ''' </summary>
    Public Function Copy() As CustomIDMappedImportMapSourceItemSubGroupList
        Dim result As New CustomIDMappedImportMapSourceItemSubGroupList
        For Each obj As CustomIDMappedImportMapSourceItemSubGroup In Me
            result.Add(New CustomIDMappedImportMapSourceItemSubGroup(obj))
        Next
        Return result
    End Function
#End Region

End Class
