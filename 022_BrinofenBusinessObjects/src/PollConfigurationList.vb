Imports Brinofen.Common.Domain

''' <summary>
''' Represents a collection of <see cref="PollConfiguration"></see> business objects.
''' </summary>
<Serializable> _
Public Class PollConfigurationList
    Inherits List(Of PollConfiguration)
#Region " Constructor overloads "

    Public Sub New()
        'Default constructor
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        Me.New(reader, True)
    End Sub

    ''' <summary>
    ''' Reads from the reader's current position to the end, so a reader with no rows gives an empty
    ''' list. The one-argument overload passes True, so the reader is closed unless the caller asks
    ''' otherwise.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)

        'Reads a full list of business objects from a data reader.
        Do While reader.Read()
            ' Each item is told not to close the reader. If it did, the first row would close it
            ' and the next Read would fail.
            Me.Add(New BusinessObjects.PollConfiguration(reader, False))
        Loop

        'Close the data reader if instructed to do so by method parameter.
        If reader.IsClosed = False Then
            ' Skipped when the reader is already closed, so Close is never called twice here.
            If closeAfterRead Then
                reader.Close()
            End If
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Creates a new list of <see cref="EntityBase"></see> business objects based upon this.
    ''' </summary>
    ''' <returns>A list of <see cref="EntityBase"></see> business objects based upon this.</returns>
    Public Function ToBaseList() As List(Of EntityBase)
        ' A new list holding the same item instances. Adding to or removing from it leaves this
        ' list unchanged.
        Return New List(Of EntityBase)(Me.ToArray)
    End Function
    ''' <summary>
    ''' Creates a <see cref="RENVATEC.Utilities.MxBusinessObjectDataReader(Of PollConfiguration)"></see> based upon this.
    ''' </summary>
    ''' <returns>A <see cref="RENVATEC.Utilities.MxBusinessObjectDataReader(Of PollConfiguration)"></see> based upon this.</returns>
    Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of PollConfiguration)
        Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of BusinessObjects.PollConfiguration)(Me, BusinessObjects.PollConfiguration.ReaderPropertyInformation)
    End Function
End Class
''' <summary>
''' Represents a collection of <see cref="SessionCommandResponse"></see> business objects.
''' </summary>
<Serializable> _
Public Class SessionCommandResponseList
    Inherits List(Of SessionCommandResponse)

#Region " Constructor overloads "

    Public Sub New()
        'Default constructor
    End Sub

    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)

        'Reads a full list of business objects from a data reader.
        Do While reader.Read()
            ' False keeps the reader open between rows. The default True closes it once the loop
            ' ends.
            Me.Add(New BusinessObjects.SessionCommandResponse(reader, False))
        Loop

        'Close the data reader if instructed to do so by method parameter.
        If reader.IsClosed = False Then
            If closeAfterRead Then
                reader.Close()
            End If
        End If
    End Sub

#End Region

    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(Me.ToArray)
    End Function

    ''' <summary>
    ''' Creates a <see cref="RENVATEC.Utilities.MxBusinessObjectDataReader(Of SessionCommandResponse)"></see> based upon this.
    ''' </summary>
    ''' <returns>A <see cref="RENVATEC.Utilities.MxBusinessObjectDataReader(Of SessionCommandResponse)"></see> based upon this.</returns>
    Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of SessionCommandResponse)
        Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of BusinessObjects.SessionCommandResponse)(Me, BusinessObjects.SessionCommandResponse.ReaderPropertyInformation)
    End Function
End Class
