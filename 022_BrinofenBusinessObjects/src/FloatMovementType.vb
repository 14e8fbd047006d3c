''' <summary>
''' Float movement kinds numbered 1 to 11; the first three parallel BankingType's values.
''' </summary>
Public Enum FloatMovementType
    FloatCountMorning = 1
    FloatCountChangeOver = 2
    FloatCountNight = 3
    Banking = 4
    ChangeReceived = 5
    CashOverShort = 6
    RegisterTopup = 7
    ManualAdjustment = 8
    OfflineAdjustment = 9
    RegisterSkim = 10
    CharityDonation = 11
End Enum
