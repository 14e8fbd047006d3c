' Fills a serializable list of FloatCountSettings from a data reader, one element per row. It
' returns the same elements as a list of EntityBase, or wraps the list in an
' MxBusinessObjectDataReader that uses FloatCountSettings.ReaderPropertyInformation.
Imports RENVATEC.Utilities

<Serializable()> _
   Public Class FloatCountSettingsList
    Inherits System.Collections.Generic.List(Of Brinofen.BusinessObjects.FloatCountSettings)

#Region "Framework"

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region "Custom"

    Public Sub New(ByVal reader As System.Data.IDataReader)
        ' Passes True for closeAfterRead, so a caller using this overload hands over the reader,
        ' and it is closed once all rows are read.
        Me.New(reader, True)
    End Sub

    Public Sub New(ByVal reader As System.Data.IDataReader, ByVal closeAfterRead As Boolean)
        ' Each Read moves to the next row, and an empty result set leaves the list empty. False is
        ' passed as the element constructor's second argument so the reader stays open for the
        ' next Read.
        While reader.Read()
            Me.Add(New Brinofen.BusinessObjects.FloatCountSettings(reader, False))
        End While

        If Not reader.IsClosed Then
            If closeAfterRead Then
                reader.Close()
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Creates a new List of EntityBase objects based off of the current List of float count settings objects
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToBaseList() As List(Of Common.Domain.EntityBase)
        ' ToArray copies the element references, so the returned list can be changed without
        ' touching this one, but both hold the same objects.
        Return New System.Collections.Generic.List(Of Common.Domain.EntityBase)(Me.ToArray())
    End Function

    Public Function CreateReader() As MxBusinessObjectDataReader(Of Brinofen.BusinessObjects.FloatCountSettings)
        Return New MxBusinessObjectDataReader(Of Brinofen.BusinessObjects.FloatCountSettings)(Me, Brinofen.BusinessObjects.FloatCountSettings.ReaderPropertyInformation)
    End Function

End Class
