' Keeps SimpleEntity objects indexed by their Key (the EntityID), fills itself from a data reader
' or a DataTable, and can turn itself back into a data reader.
Imports System.Data
Imports RENVATEC.Utilities
Imports System.Collections.ObjectModel

''' -----------------------------------------------------------------------------
'''<summary>
''' Represents a collection of SimpleEntity objects.
''' </summary>
''' <remarks>Defined as a KeyedCollection keyed using long values.</remarks>
''' -----------------------------------------------------------------------------
<Serializable()> _
Partial Public Class SimpleEntityCollection
    Inherits KeyedCollection(Of Int64, SimpleEntity)

#Region " Constructors "
    Public Sub New()
    End Sub

    Protected Overrides Function GetKeyForItem(ByVal item As SimpleEntity) As Int64
        ' KeyedCollection calls this on every Add. Two items with the same EntityID make Add throw
        ' ArgumentException, and this includes entities that both defaulted to Int64.MinValue.
        Return item.Key
    End Function

    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        While (reader.Read())
            ' A duplicate EntityID among the rows throws here and stops the load part-way.
            Add(New SimpleEntity(reader, False))
        End While
        If Not (reader.IsClosed) Then
            If closeAfterRead Then reader.Close()
        End If
    End Sub

    Public Sub New(ByVal table As DataTable)
        For Each row As DataRow In table.Rows
            Add(New SimpleEntity(row))
        Next
    End Sub
#End Region

#Region " Public Methods "

    Public Function CreateReader() As MxBusinessObjectDataReader(Of SimpleEntity)
        Return New MxBusinessObjectDataReader(Of SimpleEntity)(Me, SimpleEntity.ReaderPropertyInformation)
    End Function
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Unlike Add, this skips any entry whose key is already present. The first entity with a given
    ''' EntityID is kept and later ones are dropped without error, including duplicates within
    ''' rangeToAdd itself.
    ''' </summary>
    Public Sub AddRange(ByVal rangeToAdd As IList(Of SimpleEntity))
        For Each entry As SimpleEntity In rangeToAdd
            If Not Me.Contains(entry.Key) Then
                Me.Add(entry)
            End If
        Next
    End Sub

#End Region

End Class
