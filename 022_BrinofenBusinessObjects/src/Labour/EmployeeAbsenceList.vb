' List of EmployeeAbsence objects filled one per row from a data reader; it can be widened to
' MxBusinessObject, exposed again as a data reader, or copied item by item.
Namespace Labour
    <Serializable()>
    Public Class EmployeeAbsenceList
        Inherits Generic.List(Of EmployeeAbsence)

#Region " Constructors "

        Public Sub New()
        End Sub

        Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
            ' Each item is built with closeAfterRead False so the reader stays open for the next
            ' Read, and closing is decided once below. A reader with no rows gives an empty list.
            Do While reader.Read
                Add(New EmployeeAbsence(reader, False))
            Loop
            If Not reader.IsClosed Then
                If closeAfterRead Then
                    reader.Close()
                End If
            End If
        End Sub

#End Region 'Constructors

#Region " Public Methods "

        Public Function ToBusinessObjectList() As Generic.List(Of MxBusinessObject)
            Return New Generic.List(Of MxBusinessObject)(Me.ToArray)
        End Function

        Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of EmployeeAbsence)
            Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of EmployeeAbsence)(Me, EmployeeAbsence.ReaderPropertyInformation)
        End Function

        ''' <summary>
        ''' Builds a new EmployeeAbsence from each item, so the returned list holds different
        ''' instances in the same order.
        ''' </summary>
        Public Function Copy() As EmployeeAbsenceList
            Dim copyList As New EmployeeAbsenceList
            For Each absence As EmployeeAbsence In Me
                copyList.Add(New EmployeeAbsence(absence))
            Next
            Return copyList
        End Function


#End Region 'Public Methods

    End Class
End Namespace
