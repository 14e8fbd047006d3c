' List of EmployeeJobInfo objects built one per reader row; it can be widened to EntityBase or
' turned back into a data reader over the same items.
Namespace Labour
    <Serializable()> _
    Public Class EmployeeJobInfoList
        Inherits System.Collections.Generic.List(Of EmployeeJobInfo)

#Region " Constructors "

        Public Sub New()
        End Sub

        Public Sub New(ByVal reader As IDataReader)
            Me.New(reader, True)
        End Sub

        ''' <summary>
        ''' Items are built without closing the reader so the loop can continue, and the reader is
        ''' closed once at the end unless closeAfterRead is False.
        ''' </summary>
        Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
            Do While reader.Read
                Add(New EmployeeJobInfo(reader, False))
            Loop
            If Not reader.IsClosed Then
                If closeAfterRead Then
                    reader.Close()
                End If
            End If
        End Sub

#End Region 'Constructors

#Region " Public Methods "

        ''' <summary>
        ''' The new list holds the same EmployeeJobInfo instances, so edits to an item show through
        ''' both lists, but adding or removing items in one does not affect the other.
        ''' </summary>
        Public Function ToBaseList() As Generic.List(Of Common.Domain.EntityBase)
            Return New Generic.List(Of Common.Domain.EntityBase)(Me.ToArray())
        End Function

        Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of EmployeeJobInfo)
            Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of EmployeeJobInfo)(Me, EmployeeJobInfo.ReaderPropertyInformation)
        End Function

#End Region 'Public Methods

    End Class
End Namespace
