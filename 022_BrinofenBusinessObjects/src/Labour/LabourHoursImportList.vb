Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities

Namespace Labour
''' <summary>
''' LabourHoursImportList class definition.  It derives from a generic list of <see cref="LabourHoursImport"/>.
''' </summary>
<Serializable()> _
Public Class LabourHoursImportList
    Inherits List(Of LabourHoursImport)

    ''' <summary>
    ''' Default constructor.
    ''' </summary>
    Public Sub New()
    End Sub


    ''' <summary>
    ''' Construct with a data reader. 
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        ' Every row is read through the same open reader, so each item gets False and leaves it
        ' open. An empty reader yields an empty list.
        Do While reader.Read
            Me.Add(New LabourHoursImport(reader, False))
        Loop

        ' The IsClosed check skips Close on a reader that is already closed.
        If reader.IsClosed = False Then
            If closeAfterRead = True Then
                reader.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Convert the list to a list of base entities.
    ''' </summary>
    Public Function ToBaseList() As List(Of EntityBase)
        ' Copies references only, so both lists share the same items.
        Return New List(Of EntityBase)(Me.ToArray)
    End Function

    ''' <summary>
    ''' Create a reader from this list that can be data-bound
    ''' </summary>
    Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of LabourHoursImport)
        Dim reader As New RENVATEC.Utilities.MxBusinessObjectDataReader(Of LabourHoursImport)(Me, LabourHoursImport.ReaderPropertyInformation)

        Return reader
    End Function

    ''' <summary>
    ''' Each item goes through the copy constructor, so the copies are separate objects whose
    ''' setters raised change notifications.
    ''' </summary>
    Public Function Copy() As LabourHoursImportList
        Dim result As New LabourHoursImportList
        For Each item As LabourHoursImport In Me
            result.Add(New LabourHoursImport(item))
        Next
        Return result
    End Function

End Class
End Namespace
