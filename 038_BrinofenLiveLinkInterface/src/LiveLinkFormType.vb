Imports RENVATEC.Utilities

''' <summary>The forms launched from the livelink client</summary>
Public Enum LiveLinkFormType As Integer
    ''' <summary>
    ''' Values are explicit, so reordering the members does not change them. EnumClassName
    ''' supplies the display text.
    ''' </summary>
    <EnumClassName("Easy Clock")> EasyClock = 0
    <EnumClassName("DORLEZA Controller")> DORLEZAController = 1
    <EnumClassName("ZK Users")> ZKFingerprintUsers = 2
    <EnumClassName("Compris ActiveX")> ComprisActiveX = 3
End Enum
