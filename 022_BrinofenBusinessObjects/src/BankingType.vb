''' <summary>
''' Three banking types with explicit values 1 to 3, mirrored by FloatMovementType.
''' </summary>
Public Enum BankingType
    Morning = 1
    ChangeOver = 2
    Night = 3
End Enum
