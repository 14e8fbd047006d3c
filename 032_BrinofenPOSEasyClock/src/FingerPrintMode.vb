''' <summary>
''' Two enums whose members pick a fingerprint mode and an action kind.
''' </summary>
Public Enum FingerPrintMode
    Capture
    Verify
    Search
End Enum

Public Enum FingerprintAction
    SendBitmap

    SendMessage
End Enum
