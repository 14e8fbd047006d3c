' Builds a serializable list of FloatMovement from a data reader, one element per row, through
' FloatMovement's row constructor. It returns the elements as a list of EntityBase or wraps the
' list in an MxBusinessObjectDataReader driven by FloatMovement.ReaderPropertyInformation.
Imports System.Collections.Generic
Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities

''' <summary>
''' Represents a strongly typed List Of <see cref="FloatMovement" />.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
   Public Class FloatMovementList
    Inherits System.Collections.Generic.List(Of FloatMovement)


#Region "Framework"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal collection As IEnumerable(Of FloatMovement))
        MyBase.New(collection)
    End Sub

#End Region

#Region "Custom"

    Public Sub New(ByVal reader As System.Data.IDataReader)
        Me.New(reader, True)
    End Sub

    Public Sub New(ByVal reader As System.Data.IDataReader, ByVal closeAfterRead As Boolean)
        While reader.Read()
            ' FloatMovement(reader, False) copies only the current row and leaves the reader open,
            ' so the loop can keep calling Read. An empty result adds nothing.
            Me.Add(New FloatMovement(reader, False))
        End While

        If Not reader.IsClosed Then
            If closeAfterRead Then
                ' The reader is closed only when it is still open and closeAfterRead is True;
                ' otherwise closing is left to the caller.
                reader.Close()
            End If
        End If
    End Sub


#End Region

    Public Function ToBaseList() As List(Of EntityBase)
        ' ToArray copies the element references, so the new list can grow or shrink on its own
        ' while sharing the same FloatMovement objects.
        Return New List(Of EntityBase)(ToArray())
    End Function

    Public Function CreateReader() As MxBusinessObjectDataReader(Of FloatMovement)
        Return New MxBusinessObjectDataReader(Of FloatMovement)(Me, FloatMovement.ReaderPropertyInformation)
    End Function

End Class
