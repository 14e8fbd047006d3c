Imports Brinofen.POS.Common
Imports Xunit

''' <summary>
''' Tests in one xUnit collection run one after another, so changing the config file here cannot
''' overlap another test that changes it.
''' </summary>
<Collection("RunningConfig")>
Public Class LiveLinkConfigurationTests

    <Fact>
    Public Sub Settings_ComeFromTheConfigFile_AndMissingKeysGiveTheirDefaults()
        ' Settings come as key/value pairs, and the proxy user key is given with an empty value.
        Using New RunningConfig("WebService_URL", "http://127.0.0.1:8080/eRetailer.asmx", "StoreID", "42", "Share_DB_Connection", "True", "WebService_Proxy_User", "")
            Assert.Equal("http://127.0.0.1:8080/eRetailer.asmx", LiveLinkConfiguration.WebService_URL)
            Assert.Equal(42, LiveLinkConfiguration.StoreID)
            Assert.True(LiveLinkConfiguration.Share_DB_Connection)

            ' The proxy key is absent, so its value falls back to "NONE". UseCompression is absent
            ' as well and falls back to True.
            Assert.False(LiveLinkConfiguration.WebService_Proxy_KeyExists)
            Assert.Equal("NONE", LiveLinkConfiguration.WebService_Proxy)
            Assert.True(LiveLinkConfiguration.UseCompression)

            ' An empty value is present: only _KeyExists tells it from a missing key.
            Assert.True(LiveLinkConfiguration.WebService_Proxy_User_KeyExists)
            ' The password key is missing, yet it reads the same as the empty user value. Only the
            ' _KeyExists flags tell the two cases apart.
            Assert.False(LiveLinkConfiguration.WebService_Proxy_Password_KeyExists)
            Assert.Equal(LiveLinkConfiguration.WebService_Proxy_Password, LiveLinkConfiguration.WebService_Proxy_User)
        End Using
    End Sub

End Class
