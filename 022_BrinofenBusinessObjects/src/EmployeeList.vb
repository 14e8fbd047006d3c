' Collects Employee entities read from a data reader and turns the list back into a reader, a
' base-class list or a copy.
Imports System.Data
Imports RENVATEC.Utilities
Imports Brinofen.Common.Domain

<Serializable()>
Public Class EmployeeList
    Inherits List(Of Employee)
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Reads every remaining row, building each Employee with closeAfterRead False, then closes the
    ''' reader only if asked and still open.
    ''' </summary>
    Public Sub New(reader As IDataReader, Optional closeAfterRead As Boolean = True)
        While reader.Read
            Me.Add(New Employee(reader, False))
        End While
        If Not reader.IsClosed Then
            If closeAfterRead Then
                reader.Close()
            End If
        End If
    End Sub
    Public Function ToBaseList() As List(Of EntityBase)
        Return New List(Of EntityBase)(ToArray)
    End Function
    Public Function CreateReader() As MxBusinessObjectDataReader(Of Employee)
        Return New MxBusinessObjectDataReader(Of Employee)(Me, Employee.ReaderPropertyInformation)
    End Function
    ''' <summary>
    ''' Builds a new list in the same order, making each item with Employee's constructor that takes
    ''' an Employee.
    ''' </summary>
    Public Function Copy() As EmployeeList
        Dim result As New EmployeeList
        For Each item As Employee In Me
            result.Add(New Employee(item))
        Next
        Return result
    End Function
End Class
