' Chooses whether a trading day is linked by threshold or by start time.
Imports RENVATEC.Utilities

Namespace Labour
    Public Enum TradingDayLinkMethod
        <EnumDescription("Use threshold")> UseThreshold = 0
        <EnumDescription("Use start time")> UseStartTime = 1
    End Enum
End Namespace
