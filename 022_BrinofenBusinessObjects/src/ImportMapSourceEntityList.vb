' Holds ImportMapSourceEntity mappings read from every remaining row of a data reader, and finds
' the EntityID mapped to a source store number by scanning the list. Copy builds a new list from
' newly constructed items, and CreateReader wraps the list in an MxBusinessObjectDataReader.
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports RENVATEC.Utilities
Imports System.Security.Permissions
Imports System.Security

<Serializable()>
Public Class ImportMapSourceEntityList
  Inherits System.Collections.Generic.List(Of ImportMapSourceEntity)


#Region " Methods "

  ''' <summary>
  ''' Find the internal ID of the Brinofen Entity ID that we want
  ''' </summary>
  Public Function GetEntityIDByStoreNumber(ByVal storeNumber As String) As Int64?

    ' Scans in list order and returns on the first match, so a duplicated store number resolves to
    ' its earliest mapping.
    For Each entityMap As ImportMapSourceEntity In Me
      If entityMap.SourceStoreNumber = storeNumber Then
        Return entityMap.EntityID
      End If
    Next

    ' When no store number matches, the caller gets a null Int64?.
    Return Nothing

  End Function

#End Region

#Region " Constructors "

  Public Sub New()
  End Sub

  Public Sub New(ByVal reader As IDataReader)

    Do While reader.Read
      Add(New ImportMapSourceEntity(reader, False))
    Loop

    ' The reader is closed only after all rows are read, and only if it is still open.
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

  Public Function CreateReader() As MxBusinessObjectDataReader(Of ImportMapSourceEntity)
    Return New MxBusinessObjectDataReader(Of ImportMapSourceEntity)(Me, ImportMapSourceEntity.ReaderPropertyInformation)
  End Function

  Public Function Copy() As ImportMapSourceEntityList

    Dim newCopy As New ImportMapSourceEntityList

    For Each item As ImportMapSourceEntity In Me
      newCopy.Add(New ImportMapSourceEntity(item))
    Next

    Return newCopy

  End Function

#End Region

End Class
