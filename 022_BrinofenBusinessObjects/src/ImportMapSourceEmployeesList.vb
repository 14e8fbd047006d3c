' Holds ImportMapSourceEmployees mappings read from every remaining row of a data reader, and
' finds the UserID mapped to a source employee code by scanning the list. Copy builds a new list
' from newly constructed items, and CreateReader exposes the list through an
' MxBusinessObjectDataReader.
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports RENVATEC.Utilities
Imports System.Security.Permissions
Imports System.Security

<Serializable()>
Public Class ImportMapSourceEmployeesList
  Inherits System.Collections.Generic.List(Of ImportMapSourceEmployees)


#Region " Methods "

  ''' <summary>
  ''' Find the internal ID of the MxEPV Employee ID that we want
  ''' </summary>
  Public Function GetUserIDByEmployeeCode(ByVal employeeCode As String) As Int64?

    ' Linear scan in list order, so when codes are duplicated the first mapping wins. VB string =
    ' treats Nothing and "" as equal.
    For Each employeeMap As ImportMapSourceEmployees In Me
      If employeeMap.SourceEmployeeCode = employeeCode Then
        Return employeeMap.UserID
      End If
    Next

    ' When nothing matches, the result is a null Int64?, not 0 or MinValue.
    Return Nothing

  End Function

#End Region

#Region " Constructors "

  Public Sub New()
  End Sub

  Public Sub New(ByVal reader As IDataReader)

    Do While reader.Read
      Add(New ImportMapSourceEmployees(reader, False))
    Loop

    ' The reader is closed once, after the last row, rather than by each item.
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

  Public Function CreateReader() As MxBusinessObjectDataReader(Of ImportMapSourceEmployees)
    Return New MxBusinessObjectDataReader(Of ImportMapSourceEmployees)(Me, ImportMapSourceEmployees.ReaderPropertyInformation)
  End Function

  Public Function Copy() As ImportMapSourceEmployeesList

    Dim newCopy As New ImportMapSourceEmployeesList

    For Each item As ImportMapSourceEmployees In Me
      newCopy.Add(New ImportMapSourceEmployees(item))
    Next

    Return newCopy

  End Function

#End Region

End Class
