' Receives commands through SignalRClient and answers only label print requests. PrintLabel
' deserializes the JSON payload and calls the configured provider. It returns a response carrying
' the command id and a serialized result with any error message. Errors are reported through
' _logStatus.
Imports Brinofen.LiveLink.Core.SignalR.Client
Imports Brinofen.LiveLink.Core.SignalR.Models
Imports Brinofen.LiveLink.Core.SignalR.Providers
Imports Brinofen.LiveLink.Interface
Imports Newtonsoft.Json

Public Class SignalRCommandHandler

  Inherits SignalRClient
  Private _printLabelProvider As IPrintLabelProvider
  Private ReadOnly _logStatus As LogController

  Public Sub New(baseUrl As String, printLabelProvider As IPrintLabelProvider, logStatus As LogController)
    MyBase.New(baseUrl)
    _printLabelProvider = printLabelProvider
    _logStatus = logStatus
  End Sub

  Private ReadOnly Property PrintLabelProvider As IPrintLabelProvider
    Get
      Return _printLabelProvider
    End Get
  End Property

  ''' <summary>
  ''' Returns Nothing for a null command or for any command other than PrintLabel.
  ''' </summary>
  Protected Overrides Function Handle(command As LiveLinkCommandRequest) As LiveLinkCommandResponse
    If command Is Nothing Then
      Return Nothing
    End If

    Select Case command.Command
      Case LiveLinkCommand.PrintLabel
        Return PrintLabel(command)
      Case Else
        Return Nothing
    End Select
  End Function

  Private Function PrintLabel(command As LiveLinkCommandRequest) As LiveLinkCommandResponse
    If command Is Nothing Then
      Return Nothing
    End If

    Dim response = New LiveLinkCommandResponse() With {
        .Command = LiveLinkCommand.PrintLabel,
        .CommandId = command.CommandId
    }

    Dim printLabelResult As PrintLabelRequestResult = New PrintLabelRequestResult
    Dim printRequest As PrintLabelRequest
    Try
      ' A payload of JSON null yields Nothing, and reading PartitionKey then throws, so it is
      ' reported as InvalidMessageFormat too.
      printRequest = JsonConvert.DeserializeObject(Of PrintLabelRequest)(command.Data)
      printLabelResult.PartitionKey = printRequest.PartitionKey
    Catch ex As Exception
      ' This early return skips the error logging further down.
      response.Status = LiveLinkCommandStatus.InvalidMessageFormat
      printLabelResult.ErrorMessage = ex.Message
      response.Data = JsonConvert.SerializeObject(printLabelResult)
      Return response
    End Try

    Try
      If PrintLabelProvider Is Nothing Then
        printLabelResult.ErrorMessage = "PrintLabelProvider has not been configured."
        response.Status = LiveLinkCommandStatus.NotSuccessful

      ElseIf PrintLabelProvider.PrintLabel(printRequest, printLabelResult) Then
        response.Status = LiveLinkCommandStatus.Success

      Else
        response.Status = LiveLinkCommandStatus.NotSuccessful
      End If
    Catch ex As Exception
      printLabelResult.ErrorMessage = ex.Message
      response.Status = LiveLinkCommandStatus.NotSuccessful
    End Try

    ' Only failures that set an ErrorMessage are logged, so a False return with no message
    ' produces no log entry.
    If Not String.IsNullOrEmpty(printLabelResult.ErrorMessage) Then
      _logStatus.Invoke("Error", "Print Label Failed: " & printLabelResult.ErrorMessage)
    End If

    response.Data = JsonConvert.SerializeObject(printLabelResult)
    Return response
  End Function
End Class
