' Collects CustomIDMappedImportMapSourceSalesItem objects. It fills itself from all remaining rows
' of a data reader, exposes them again as a data reader through the element class's
' ReaderPropertyInformation, widens them to an MxBusinessObject list, or copies them element by
' element.
Imports RENVATEC.Utilities

<Serializable()> _
Public Class CustomIDMappedImportMapSourceSalesItemList
    Inherits System.Collections.Generic.List(Of CustomIDMappedImportMapSourceSalesItem)

#Region "CONSTRUCTORS"
	Public Sub New()
    End Sub

    ''' <summary>
    ''' Constructs each element with closeAfterRead False so the loop can keep calling Read. With no
    ''' rows the list stays empty. The reader is closed at the end only if it is still open and
    ''' closeAfterRead is True.
    ''' </summary>
    Public Sub New(ByVal reader As System.Data.IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        While reader.Read
            MyBase.Add(New CustomIDMappedImportMapSourceSalesItem(reader, False))
        End While
        If Not reader.IsClosed AndAlso closeAfterRead Then
            reader.Close()
        End If
    End Sub
#End Region

#Region "M:ToBusinessObjectList"
    ''' <summary>
    ''' The result holds this list's own instances, not copies.
    ''' </summary>
    Public Function ToBusinessObjectList() As System.Collections.Generic.List(Of MxBusinessObject)
        Return New System.Collections.Generic.List(Of MxBusinessObject)(ToArray)
    End Function
#End Region

#Region "M:CreateReader"
    Public Function CreateReader() As MxBusinessObjectDataReader(Of CustomIDMappedImportMapSourceSalesItem)
        Return New MxBusinessObjectDataReader(Of CustomIDMappedImportMapSourceSalesItem)(Me, CustomIDMappedImportMapSourceSalesItem.ReaderPropertyInformation)
    End Function
#End Region

#Region "Copy"
    ''' <summary>
    ''' Rebuilds each element through its copy constructor, so the returned list and its objects are
    ''' independent of this one.
    ''' </summary>
    Public Function Copy() As CustomIDMappedImportMapSourceSalesItemList
        Dim result As New CustomIDMappedImportMapSourceSalesItemList
        For Each obj As CustomIDMappedImportMapSourceSalesItem In Me
            result.Add(New CustomIDMappedImportMapSourceSalesItem(obj))
        Next
        Return result
    End Function
#End Region

End Class
