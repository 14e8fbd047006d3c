Imports System.Collections.Generic

''' <summary>
''' Represents a collection of <see cref="ImportMapSourceInstance"></see> business objects.
''' </summary>
<Serializable()> Public Class ImportMapSourceInstanceList
    Inherits List(Of ImportMapSourceInstance)

#Region " Constructor overloads "

    Public Sub New()
        'Default constructor
    End Sub

    ''' <summary>
    ''' Always closes the reader after the loop. Each item gets False so the reader stays open
    ''' between rows, and an empty reader yields an empty list.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)

        'Reads a full list of business objects from a data reader.
        Do While reader.Read()
            Me.Add(New BusinessObjects.ImportMapSourceInstance(reader, False))
        Loop

        'Close the data reader if neccessary
        If reader.IsClosed = False Then
            reader.Close()
        End If
    End Sub

#End Region

#Region " Method definitions "

    ''' <summary>
    ''' Creates a new list of <see cref="MxBusinessObject"></see> business objects based upon this.
    ''' </summary>
    ''' <returns>A list of <see cref="MxBusinessObject"></see> business objects based upon this.</returns>
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        ' A new list over the same instances.
        Return New List(Of MxBusinessObject)(Me.ToArray)
    End Function

    ''' <summary>
    ''' Creates a <see cref="RENVATEC.Utilities.MxBusinessObjectDataReader(Of ImportMapSourceInstance)"></see> based upon this.
    ''' </summary>
    ''' <returns>A <see cref="RENVATEC.Utilities.MxBusinessObjectDataReader(Of ImportMapSourceInstance)"></see> based upon this.</returns>
    Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of BusinessObjects.ImportMapSourceInstance)
        Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of BusinessObjects.ImportMapSourceInstance)(Me, BusinessObjects.ImportMapSourceInstance.ReaderPropertyInformation)
    End Function

    Public Function Copy() As ImportMapSourceInstanceList
        Dim result As New ImportMapSourceInstanceList
        For Each imsi As ImportMapSourceInstance In Me
            ' A new ImportMapSourceInstance is built from each element, so the result holds
            ' different objects, and adding or removing items in either list does not affect the
            ' other.
            result.Add(New ImportMapSourceInstance(imsi))
        Next
        Return result
    End Function
#End Region

End Class
