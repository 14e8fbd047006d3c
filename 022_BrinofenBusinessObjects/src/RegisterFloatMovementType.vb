''' -----------------------------------------------------------------------------
''' <summary>
''' The constants used to define movements in the RegisterFloat table.
''' </summary>
''' <remarks>
''' Note: They must be ordered and numbered in sequential, chronological order
''' </remarks>
''' -----------------------------------------------------------------------------
Public Enum RegisterFloatMovementType As Short

    ''' <summary>Starting Float Count</summary>
    StartingFloatCount = 1
    ''' <summary>Closing Float Count</summary>
    ClosingFloatCount = 2
    ''' <summary>Cash Over Short</summary>
    CashOverShort = 3
    ''' <summary>Register Topup</summary>
    RegisterTopup = 4
    ''' <summary>Manual Adjustment</summary>
    ManualAdjustment = 5
    ''' <summary>Offline Adjustment</summary>
    OfflineAdjustment = 6
    ''' <summary>Register Skim</summary>
    RegisterSkim = 7

End Enum
