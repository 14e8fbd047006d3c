Imports Brinofen.Services
Imports Xunit

Public Class DayShiftMarkerTests

    ''' <summary>
    ''' Only parses the XML, so each case calls ProcessDayShiftMarkerRequest itself inside the test.
    ''' </summary>
    Private Shared Function Request(ByVal xml As String) As MarkerRequestDocument
        Dim document As New MarkerRequestDocument()
        document.LoadXml(xml)
        Return document
    End Function

    <Theory>
    <InlineData("<request operation='Delete'/>", "Invalid operation")>
    <InlineData("<request operation='GetData'><selection EntityId='4'/></request>", "Error in selection arguments")>
    <InlineData("<request operation='UpdateData'><selection EntityId='x' BusinessDate='2024-01-02'/></request>", "Error in selection arguments")>
    <InlineData("<request operation='UpdateData'><selection EntityId='4' BusinessDate='2024-01-02'/><markers/></request>", "Missing markers or shifts")>
    Public Sub MarkerRequest_WithBadArgumentsGetsAnErrorResponse(ByVal xml As String, ByVal message As String)
        ' Bad input gives a response with Success False and a fixed message instead of an
        ' exception: an unknown operation, a selection without BusinessDate or with a non-numeric
        ' EntityId, and an update with an empty markers element and no shifts.
        Dim response As MarkerResponseDocument = DayShiftMarkerService.ProcessDayShiftMarkerRequest(Request(xml))
        Assert.False(response.Success)
        Assert.Equal(message, response.Message)
    End Sub

End Class
