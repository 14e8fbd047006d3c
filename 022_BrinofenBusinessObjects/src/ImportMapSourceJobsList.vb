' Holds ImportMapSourceJobs mappings read from every remaining row of a data reader, and finds the
' JobID mapped to a source job code by scanning the list. Copy makes a new list of newly
' constructed items, and CreateReader wraps the list in an MxBusinessObjectDataReader.
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports RENVATEC.Utilities
Imports System.Security.Permissions
Imports System.Security

<Serializable()>
Public Class ImportMapSourceJobsList
  Inherits System.Collections.Generic.List(Of ImportMapSourceJobs)


#Region " Methods "

  ''' <summary>
  ''' Find the internal ID of the MxEPV JobID that we want
  ''' </summary>
  Public Function GetJobIDByJobCode(ByVal jobCode As String) As Int64?

    ' Scans in list order, so the first mapping with a matching code wins over any later
    ' duplicates.
    For Each employeeMap As ImportMapSourceJobs In Me
      If employeeMap.SourceJobCode = jobCode Then
        Return employeeMap.JobID
      End If
    Next

    ' An unmatched job code gives a null Int64?.
    Return Nothing

  End Function

#End Region

#Region " Constructors "

  Public Sub New()
  End Sub

  Public Sub New(ByVal reader As IDataReader)

    Do While reader.Read
      Add(New ImportMapSourceJobs(reader, False))
    Loop

    ' The reader is closed here once every row has been consumed.
    If Not reader.IsClosed Then
      reader.Close()
    End If

  End Sub

#End Region

#Region " ToBusinessObjectsList"

  Public Function ToBusinessObjectList() As List(Of MxBusinessObject)

    Return New List(Of MxBusinessObject)(ToArray)

  End Function

#End Region

#Region " Copy "

  Public Function CreateReader() As MxBusinessObjectDataReader(Of ImportMapSourceJobs)
    Return New MxBusinessObjectDataReader(Of ImportMapSourceJobs)(Me, ImportMapSourceJobs.ReaderPropertyInformation)
  End Function

  Public Function Copy() As ImportMapSourceJobsList

    Dim newCopy As New ImportMapSourceJobsList

    For Each item As ImportMapSourceJobs In Me
      newCopy.Add(New ImportMapSourceJobs(item))
    Next

    Return newCopy

  End Function

#End Region

End Class
