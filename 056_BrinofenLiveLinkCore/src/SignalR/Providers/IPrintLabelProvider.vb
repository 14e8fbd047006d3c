' Contract for printing a label, taking request and result objects, returning Boolean.
Imports Brinofen.LiveLink.Core.SignalR.Models

Namespace SignalR.Providers
    Public Interface IPrintLabelProvider
        Function PrintLabel(request As PrintLabelRequest, result As PrintLabelRequestResult) As Boolean
    End Interface
End Namespace
