Imports System.IO
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.eRetailer
Imports Xunit

''' <summary>
''' The eRetailer proxy as the core uses it (LiveLinkWebService), against the central-server
''' stand-in.
''' </summary>
Public Class ProxyTests

    <Fact>
    Public Sub Operations_ExchangeTheServicesMessages_InOneNamespace()
        ' The temp file's path is handed to the server process, which records what it receives
        ' there, so the test can read it afterwards; the Finally deletes it even when the server
        ' or the calls fail.
        Dim log As String = Path.GetTempFileName()
        Try
            ' The log path is quoted because it goes on the server's command line after the port,
            ' where a space in the temp path would split it.
            Using server As New StandIn("eRetailer", """" & log & """")
                Dim service As New LiveLinkWebService With {.Url = String.Format("http://127.0.0.1:{0}/eRetailer.asmx", server.Port)}

                Dim lease As LiveLinkResponse = service.RequestLease("machine", "challenge", "1.0")
                Dim validation As LiveLinkResponse = service.ValidateTimeBandit("machine", lease.ResponseString, 5, "ALOHA", 7, SimpleTimePunchType.BreakIn, Now, 0, 0, Today)

                Assert.Equal(LiveLinkResponseCode.Success, lease.ResponseCode)
                Assert.Equal(60, lease.ResponseNumber)
                Assert.Equal(LiveLinkResponseCode.Success, validation.ResponseCode)
                Assert.NotEmpty(validation.ResponseCompressedData)
                ' The punch type reaches the server as its enum name, BreakIn, not as a number.
                Assert.Contains("<type>BreakIn</type>", File.ReadAllText(log))
            End Using
        Finally
            File.Delete(log)
        End Try
    End Sub

End Class
