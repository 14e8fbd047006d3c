' Reads every row of an IDataReader into RegisterConfirmation objects, passing False as each
' constructor's second argument, then closes the reader if it is still open. The list can also be
' copied into base-class form or passed to a reader along with
' RegisterConfirmation.PropertyInformation.
Imports System.Data
Imports Brinofen.BusinessObjects.Common
Imports System.Collections.Generic

Namespace CashManagement
<Serializable()> _
Public Class RegisterConfirmationList
    Inherits List(Of RegisterConfirmation)

#Region " Constructors "
    Public Sub New()
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        Do While reader.Read
            Me.Add(New RegisterConfirmation(reader, False))
        Loop
        If Not reader.IsClosed Then reader.Close()
    End Sub

    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(Me.ToArray)
    End Function

    Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of RegisterConfirmation)
        Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of RegisterConfirmation)(Me, RegisterConfirmation.PropertyInformation())
    End Function

#End Region

End Class
End Namespace
