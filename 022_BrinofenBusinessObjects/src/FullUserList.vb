''' <summary>
''' A serializable list of FullUser objects that can be filled from a data reader, searched by
''' employee id and converted to an EntityBase list. It can also be exposed again as a data reader.
''' FindFirstByEmployeeId scans in order and returns the first match, or Nothing if none matches.
''' </summary>
<Serializable()> _
Public Class FullUserList
  Inherits List(Of FullUser)

  Public Function FindFirstByEmployeeId(ByVal employeeId As Int64) As FullUser
    For Each user As FullUser In Me
      If user.EmployeeID = employeeId Then
        Return user
      End If
    Next
    Return Nothing
  End Function
#Region "Constructors"

  Public Sub New()
    MyBase.New()
  End Sub

  Public Sub New(ByVal reader As IDataReader)
    Me.New(reader, True)
  End Sub

  Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
    While reader.Read
      ' Passing False keeps the shared reader open for the next Read. Whether it is closed
      ' afterwards depends on closeAfterRead.
      Me.Add(New FullUser(reader, False))
    End While
    If Not reader.IsClosed() Then
      If closeAfterRead Then
        reader.Close()
      End If
    End If
  End Sub

  Public Function ToBaseList() As List(Of Brinofen.Common.Domain.EntityBase)
    Return New List(Of Brinofen.Common.Domain.EntityBase)(Me.ToArray)

  End Function

#End Region

  Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of FullUser)
    Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of FullUser)(Me, FullUser.ReaderPropertyInformation())
  End Function

End Class
