' Collects ZoneTypeInfo objects from every remaining row of a data reader and can hand them back
' as an EntityBase list or as a data reader over the list.
Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities

<Serializable()> _
Public Class ZoneTypeList
    Inherits List(Of ZoneTypeInfo)

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal reader As IDataReader)
        Me.New(reader, True)
    End Sub
    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
        While reader.Read
            MyBase.Add(New ZoneTypeInfo(reader, False))
        End While
        ' The reader is closed only when requested and not already closed.
        If Not reader.IsClosed Then
            If closeAfterRead Then reader.Close()
        End If
    End Sub
#End Region 'Constructors

#Region "Accessors"
    Public Function ToBaseList() As List(Of EntityBase)
        Return New List(Of EntityBase)(Me.ToArray)
    End Function
    Public Function CreateReader() As MxBusinessObjectDataReader(Of ZoneTypeInfo)
        ' Wraps this list itself rather than a copy, with the properties given by
        ' ReaderPropertyInformation.
        Return New MxBusinessObjectDataReader(Of ZoneTypeInfo)(CType(Me, IList(Of ZoneTypeInfo)), ZoneTypeInfo.ReaderPropertyInformation)
    End Function
#End Region 'Accessors

End Class
