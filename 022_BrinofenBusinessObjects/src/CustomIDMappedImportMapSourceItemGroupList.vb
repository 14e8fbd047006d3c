' Collects CustomIDMappedImportMapSourceItemGroup objects and moves them between data readers and
' lists. The reader constructor turns each remaining row into one object. CreateReader goes the
' other way using the element class's ReaderPropertyInformation. Copy duplicates each element
' through its copy constructor.
Imports RENVATEC.Utilities

<Serializable()> _
Public Class CustomIDMappedImportMapSourceItemGroupList
    Inherits System.Collections.Generic.List(Of CustomIDMappedImportMapSourceItemGroup)

#Region "CONSTRUCTORS"
	Public Sub New()
    End Sub

    ''' <summary>
    ''' Passes False to each element so the reader stays open for the next Read. An empty result
    ''' yields an empty list. The reader is closed at the end only if it is still open and
    ''' closeAfterRead is True.
    ''' </summary>
    Public Sub New(ByVal reader As System.Data.IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        While reader.Read
            MyBase.Add(New CustomIDMappedImportMapSourceItemGroup(reader, False))
        End While
        If Not reader.IsClosed AndAlso closeAfterRead Then
            reader.Close()
        End If
    End Sub
#End Region

#Region "M:ToBusinessObjectList"
    ''' <summary>
    ''' The new list holds these same instances, not copies.
    ''' </summary>
    Public Function ToBusinessObjectList() As System.Collections.Generic.List(Of MxBusinessObject)
        Return New System.Collections.Generic.List(Of MxBusinessObject)(ToArray)
    End Function
#End Region

#Region "M:CreateReader"
    Public Function CreateReader() As MxBusinessObjectDataReader(Of CustomIDMappedImportMapSourceItemGroup)
        Return New MxBusinessObjectDataReader(Of CustomIDMappedImportMapSourceItemGroup)(Me, CustomIDMappedImportMapSourceItemGroup.ReaderPropertyInformation)
    End Function
#End Region

#Region "Copy"
    ''' <summary>
    ''' Builds a new object per element, so changing IDs in the copy leaves this list's objects
    ''' untouched.
    ''' </summary>
    Public Function Copy() As CustomIDMappedImportMapSourceItemGroupList
        Dim result As New CustomIDMappedImportMapSourceItemGroupList
        For Each obj As CustomIDMappedImportMapSourceItemGroup In Me
            result.Add(New CustomIDMappedImportMapSourceItemGroup(obj))
        Next
        Return result
    End Function
#End Region

End Class
