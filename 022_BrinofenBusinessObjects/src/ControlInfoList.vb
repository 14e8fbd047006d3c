' Holds ControlInfo objects built from every remaining data-reader row. It exposes them as a
' business-object list, or as a data reader whose columns come from
' ControlInfo.PropertyInformation.
Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities
Imports System.Collections.Generic

<Serializable()> _
Public Class ControlInfoList
    Inherits List(Of ControlInfo)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        Dim item As ControlInfo
        While reader.Read
            ' Passing False stops each ControlInfo from closing the reader mid-loop. This
            ' constructor closes the reader itself after the last row, with no option to keep it
            ' open.
            item = New ControlInfo(reader, False)
            MyBase.Add(item)
        End While
        If reader.IsClosed = False Then reader.Close()
    End Sub

    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(Me.ToArray)
    End Function

    Public Function CreateReader() As MxBusinessObjectDataReader(Of ControlInfo)
        Return New MxBusinessObjectDataReader(Of ControlInfo)(Me, ControlInfo.PropertyInformation())
    End Function
End Class
