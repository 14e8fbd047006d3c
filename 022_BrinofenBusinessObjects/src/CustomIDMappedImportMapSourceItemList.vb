' Collects CustomIDMappedImportMapSourceItem objects. It fills itself from every remaining row of
' a data reader, hands its contents out as an MxBusinessObject list or as a data reader shaped by
' that class's ReaderPropertyInformation, and duplicates itself element by element.
Imports RENVATEC.Utilities

<Serializable()> _
Public Class CustomIDMappedImportMapSourceItemList
    Inherits System.Collections.Generic.List(Of CustomIDMappedImportMapSourceItem)

#Region "CONSTRUCTORS"
	Public Sub New()
    End Sub

    ''' <summary>
    ''' Loops until Read returns False, constructing one object per row with False as the second
    ''' argument. Afterwards the reader is closed only if it is still open and closeAfterRead is
    ''' True.
    ''' </summary>
    Public Sub New(ByVal reader As System.Data.IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        While reader.Read
            MyBase.Add(New CustomIDMappedImportMapSourceItem(reader, False))
        End While
        If Not reader.IsClosed AndAlso closeAfterRead Then
            reader.Close()
        End If
    End Sub
#End Region

#Region "M:ToBusinessObjectList"
    ''' <summary>
    ''' The returned list shares the same instances with this one.
    ''' </summary>
    Public Function ToBusinessObjectList() As System.Collections.Generic.List(Of MxBusinessObject)
        Return New System.Collections.Generic.List(Of MxBusinessObject)(ToArray)
    End Function
#End Region

#Region "M:CreateReader"
    Public Function CreateReader() As MxBusinessObjectDataReader(Of CustomIDMappedImportMapSourceItem)
        Return New MxBusinessObjectDataReader(Of CustomIDMappedImportMapSourceItem)(Me, CustomIDMappedImportMapSourceItem.ReaderPropertyInformation)
    End Function
#End Region

#Region "Copy"
    ''' <summary>
    ''' Each element is rebuilt through the element class's constructor that takes an instance,
    ''' giving a new list of new objects.
    ''' </summary>
    Public Function Copy() As CustomIDMappedImportMapSourceItemList
        Dim result As New CustomIDMappedImportMapSourceItemList
        For Each obj As CustomIDMappedImportMapSourceItem In Me
            result.Add(New CustomIDMappedImportMapSourceItem(obj))
        Next
        Return result
    End Function
#End Region

End Class
