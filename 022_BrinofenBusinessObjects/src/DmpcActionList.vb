#Region " Namespaces "

Imports System.Data
Imports System.Xml.Serialization
Imports RENVATEC.Utilities.MxConstants

#End Region

''' <summary>
''' List containing the DMPC actions
''' </summary>
<Serializable()>
Public Class DmpcActionList
    Inherits List(Of DmpcAction)
#Region " Constructors "

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Each DmpcAction is built with False so that it leaves the reader open. The list closes
    ''' the reader once, after the last row.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        Do While reader.Read
            Me.Add(New DmpcAction(reader, False))
        Loop
        If reader.IsClosed = False Then reader.Close()
    End Sub

    ''' <summary>
    ''' Converts list of DmpcAction to a list of business objects.
    ''' </summary>
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        ' Returns a new list. Adding or removing items there does not change this list, but
        ' the elements are the same objects.
        Return New List(Of MxBusinessObject)(ToArray)
    End Function

#End Region
End Class
