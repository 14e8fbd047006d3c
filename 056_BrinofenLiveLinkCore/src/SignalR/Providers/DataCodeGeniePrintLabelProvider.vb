Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports Brinofen.LiveLink.Core.SignalR.Models
Imports Brinofen.POS.Common
Imports Newtonsoft.Json

Namespace SignalR.Providers
    ''' <summary>
    ''' Prints through the DataCodeGenie (DCG) label service: a JSON print request posted to DCGUrl
    ''' with the printer profile, the device (DCGUDID), the quantity and the label parameters.
    ''' DCGParameterMapping maps each label parameter to a request property ("param=Property;...").
    ''' Authorised with DCGToken, or with DCGUsername/DCGPassword when no token is set.
    ''' </summary>
    Public Class DataCodeGeniePrintLabelProvider
        Implements IPrintLabelProvider

        ''' <summary>
        ''' One mapper serves every print of this provider. Both ItemDescription sources below, the
        ''' parameter mapping and any other use, look descriptions up through it.
        ''' </summary>
        Private ReadOnly _descriptionMapper As New PrintLabelCustomItemDescriptionByCodeMapper()

        Public Sub New()
            ' Mappings are parsed once per provider instance, not per print. The result of
            ' TryParseMappings is not checked here.
            _descriptionMapper.TryParseMappings()
        End Sub

        Public Function PrintLabel(request As PrintLabelRequest, result As PrintLabelRequestResult) As Boolean Implements IPrintLabelProvider.PrintLabel
            Dim parameters As New Dictionary(Of String, String)
            ' A mapping such as "weight=NetWeight;name=ItemDescription" gives two parameters. A
            ' null setting becomes an empty string, whose one empty entry fails the two-part
            ' check. Entries with no "=" or more than one "=" are skipped. A repeated parameter
            ' name keeps its last value.
            For Each entry As String In If(LiveLinkConfiguration.DCGParameterMapping, String.Empty).Split(";"c)
                Dim pair() As String = entry.Split("="c)
                If pair.Length <> 2 Then Continue For
                ' ItemDescription comes from the mapper. Any other name is read by reflection and
                ' must match a public property of PrintLabelRequest exactly, or GetProperty gives
                ' Nothing and GetValue throws out of PrintLabel. A Nothing property value becomes
                ' an empty string.
                parameters(pair(0)) = If(pair(1) = "ItemDescription", _descriptionMapper.LookupItemDescriptionForContext(request),
                                         Convert.ToString(GetType(PrintLabelRequest).GetProperty(pair(1)).GetValue(request)))
            Next
            ' The anonymous type's property names become the JSON keys as written, and the
            ' parameters dictionary becomes a nested JSON object.
            Dim body As String = JsonConvert.SerializeObject(New With {
                .printerProfile = LiveLinkConfiguration.DCGPrinterProfile, .udid = LiveLinkConfiguration.DCGUDID,
                .quantity = request.PrintQuantity, .requestId = request.UniqueRequestId, .parameters = parameters})

            Using client As New HttpClient()
                ' A token, if set, wins over the user name and password. Basic credentials are
                ' "user:password" in UTF-8, then Base64.
                If Not String.IsNullOrEmpty(LiveLinkConfiguration.DCGToken) Then
                    client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue("Bearer", LiveLinkConfiguration.DCGToken)
                Else
                    client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue("Basic", Convert.ToBase64String(Encoding.UTF8.GetBytes(LiveLinkConfiguration.DCGUsername & ":" & LiveLinkConfiguration.DCGPassword)))
                End If
                ' .Result blocks until the service answers. A network failure surfaces as an
                ' AggregateException thrown from PrintLabel.
                Dim response As HttpResponseMessage = client.PostAsync(LiveLinkConfiguration.DCGUrl, New StringContent(body, Encoding.UTF8, "application/json")).Result
                ' DeviceId is set before the status check, so a failed print still names the
                ' device.
                result.DeviceId = LiveLinkConfiguration.DCGUDID
                If Not response.IsSuccessStatusCode Then
                    ' Holds the numeric status and the response body, e.g. "500 " followed by
                    ' whatever the service returned.
                    result.ErrorMessage = $"{CInt(response.StatusCode)} {response.Content.ReadAsStringAsync().Result}"
                End If
                Return response.IsSuccessStatusCode
            End Using
        End Function
    End Class
End Namespace
