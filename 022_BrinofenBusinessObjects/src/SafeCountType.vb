''' -----------------------------------------------------------------------------
''' <summary>
''' Enumerates the safe count type used.
''' </summary>
''' -----------------------------------------------------------------------------
Public Enum SafeCountType

    ''' <summary>Third AM Counting (3rd)</summary>
    Morning = 1

    ''' <summary>First Safe-to-Till Counting (2S)</summary>
    ChangeOver = 2

    ''' <summary>Second PM Count (2nd)</summary>
    Night = 3

    ''' <summary>First AM Count (1st)</summary>
    SecondChangeOver = 4

    ''' <summary>Change Swap Count</summary>
    ChangeSwap = 5

    ''' <summary>Change Received Count</summary>
    ChangeReceive = 6

    ''' <summary>Change Rebank Count</summary>
    ChangeRebank = 7

    ''' <summary>Charity Donation Count</summary>
    CharityDonation = 8

End Enum
