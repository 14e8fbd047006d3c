Imports Brinofen.POS.Common
Imports Brinofen.POS.Micros.Micros3700
Imports Xunit

''' <summary>
''' Rules of the MICROS 3700 import that stand apart from its Sybase reads.
''' </summary>
Public Class MicrosRulesTests

    <Fact>
    Public Sub ADrawerSkimId_IsEventTwelveRegisterAndTime()
        ' The module builds the fuller ControlEvent, where DrawerSkim is 12.
        Assert.Equal(123140509, Micros.GenerateTransactionId(Micros.ControlEvent.DrawerSkim, 3, #3/4/2024 2:05:09 PM#))
        ' Digits past Integer range give -1.
        Assert.Equal(-1, Micros.GenerateTransactionId(Micros.ControlEvent.DrawerSkim, 999, #3/4/2024 2:05:09 PM#))
    End Sub

    <Fact>
    Public Sub LoyaltyStatus_IsTheExactMemberNameAfterThePrefix()
        LiveLinkConfiguration.MicrosLoyaltyStatusPrefix = "LS:"

        Assert.Equal(Micros.LoyaltyStatus.ELIGIBLE, Micros.GetLoyaltyStatus("LS: ELIGIBLE"))
        Assert.Equal(Micros.LoyaltyStatus.UNKNOWN, Micros.GetLoyaltyStatus("LS: eligible"))
        Assert.Equal(Micros.LoyaltyStatus.UNKNOWN, Micros.GetLoyaltyStatus(" LS: ELIGIBLE"))
        Assert.Equal(" and (C.rvc_seq in (select rvc_seq from micros.rvc_def where obj_num in (1,2))) ", Micros.GetRevenueCentreFilter("1, 2", "C "))
        Assert.Equal(String.Empty, Micros.GetRevenueCentreFilter("0", "C"))
    End Sub

End Class
