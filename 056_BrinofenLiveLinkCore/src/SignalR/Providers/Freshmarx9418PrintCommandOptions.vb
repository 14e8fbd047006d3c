' Plain settings holder with two string properties and a delegate that turns a PrintLabelRequest
' into a string.
Namespace SignalR.Providers
    Public Class Freshmarx9418PrintCommandOptions
        Property FormatNameAlias As String
        Property PrinterHeader As String
        ''' <summary>
        ''' Defaults to Nothing, so invoking it before assignment throws a NullReferenceException.
        ''' </summary>
        Property CreateVariableDataX As Func(Of  Brinofen.LiveLink.Core.SignalR.Models.PrintLabelRequest, string)
    End Class
End Namespace
