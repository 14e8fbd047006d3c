Imports Brinofen.Services.BaseSystem.Polling
Imports Xunit

''' <summary>
''' Each test calls Polling's static methods directly, with no database or other setup.
''' </summary>
Public Class PollingTests

    <Fact>
    Public Sub LeaseAnswer_MatchesTheChallengeOnlyWithTheSameCodes()
        ' As LiveLinkCore.GetLease: the server answers the challenge with its service type digit
        ' and the challenge response; the core accepts it when type and key match its own.
        Dim challenge As String = Polling.ChallengeResponse(Guid.NewGuid().ToString(), "client", "secret") & "20240101120000" & "000"
        ' The answer is the service type's number as text followed by the challenge response,
        ' which is the layout ParseKey splits when its second argument is True.
        Dim answer As String = CInt(SessionServiceType.LiveLink).ToString() & Polling.ChallengeResponse(challenge, "client", "secret")

        Dim key As String = Nothing
        Dim service As SessionServiceType = SessionServiceType.StoreManager
        ' service starts at StoreManager, so the next assert proves that a 0 result overwrote it.
        Assert.Equal(0, Polling.ParseKey(answer, True, key, service))
        Assert.Equal(SessionServiceType.LiveLink, service)
        Assert.Equal(Polling.ChallengeResponse(challenge, "client", "secret"), key)
        Assert.NotEqual(Polling.ChallengeResponse(challenge, "client", "other"), key)
        ' SHA1 returns 40 uppercase hexadecimal characters.
        Assert.Equal("A9993E364706816ABA3E25717850C26C9CD0D89D", Polling.SHA1("abc"))
    End Sub

    <Fact>
    Public Sub ParseKey_RejectsMalformedKeysAndLeavesTheOutputs()
        Dim hash As String = Polling.SHA1("x")
        Dim key As String = "unchanged"
        Dim service As SessionServiceType = SessionServiceType.StoreManager
        ' With True, a bare 40-character hash or Nothing gives 1, a leading 9 gives 2 and a
        ' trailing G gives 3, and none of these changes key.
        Assert.Equal(1, Polling.ParseKey(hash, True, key, service))
        Assert.Equal(1, Polling.ParseKey(Nothing, True, key, service))
        Assert.Equal(2, Polling.ParseKey("9" & hash, True, key, service))
        Assert.Equal(3, Polling.ParseKey("0" & hash.Substring(1) & "G", True, key, service))
        Assert.Equal("unchanged", key)
        ' With False no type character is read, and the lowercase hash comes back as key in
        ' uppercase.
        Assert.Equal(0, Polling.ParseKey(hash.ToLowerInvariant(), False, key, service))
        Assert.Equal(hash, key)
    End Sub

End Class
