Imports System.IO
Imports Brinofen.POS.Common
Imports Brinofen.POS.Compris
Imports Xunit

Namespace ComprisImport

    ''' <summary>
    ''' The start and end of day the Compris ActiveX window sends to the terminals (the
    ''' Interop.CTAPOSM stand-in), kept in step with the CurDay file.
    ''' </summary>
    Public Class ComprisActiveXTests

        ''' <summary>
        ''' Points the ActiveX settings at a throwaway pos.cfg and CurDay file and builds a
        ''' ComprisActiveX. It then checks that the terminal count matches the POSCOUNT line. It
        ''' also checks that opening and closing the day rewrite the first CurDay line from today's
        ''' MMddyy date plus Y to the same date plus N, and that a second open is refused as
        ''' DayAlreadyOpen.
        ''' </summary>
        <Fact>
        Public Sub ADayIsOpenedOnceAndClosedAgain()
            Dim folder As String = Path.Combine(Path.GetTempPath(), "compris_" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(folder)
            Try
                File.WriteAllText(Path.Combine(folder, "pos.cfg"), "STORE 42" & vbCrLf & "POSCOUNT 3" & vbCrLf)
                LiveLinkConfiguration.ComprisActiveConfigFile = Path.Combine(folder, "pos.cfg")
                LiveLinkConfiguration.ComprisActiveCurDayFile = Path.Combine(folder, "CurDay")
                Dim activeX As New ComprisActiveX(1, 2, "", "", "", "", 1)
                Dim results() As Object = Nothing

                Assert.Equal(3, activeX.Terminals)
                Assert.Equal(ComprisStatusSOD.Success, activeX.SendOpen(results))
                ' On 1 March 2020 the expected first line is 030120Y.
                Assert.Equal(Now.ToString("MMddyy") & "Y", File.ReadAllLines(LiveLinkConfiguration.ComprisActiveCurDayFile)(0))
                Assert.Equal(ComprisStatusSOD.DayAlreadyOpen, activeX.SendOpen(results))
                Assert.Equal(ComprisStatusEOD.Success, activeX.SendClose(results))
                Assert.Equal(Now.ToString("MMddyy") & "N", File.ReadAllLines(LiveLinkConfiguration.ComprisActiveCurDayFile)(0))
            Finally
                ' The recursive delete also removes the CurDay file the ActiveX wrote, and it runs
                ' even when an assertion fails.
                Directory.Delete(folder, True)
            End Try
        End Sub

    End Class

End Namespace
