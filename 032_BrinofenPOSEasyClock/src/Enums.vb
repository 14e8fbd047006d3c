''' <summary>
''' Outcomes of a fingerprint identification, as IdentificationWrapper reports them in
''' BiometricItem.Result (0 no match, 1 a match).
''' </summary>
Public Class Enums

    Public Enum Identification_Result
        NO_MATCH = 0
        MATCH_FOUND = 1
        TOO_SIMILAR = 2
        OTHER_ERROR = 3
    End Enum

End Class
