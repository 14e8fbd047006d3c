' Lists the import sources, each paired with a text label through the EnumClassName attribute.
' ILiveLinkCore keys ImportConfigurationList by these values, and ImportEnabled, ForceImport and
' ToggleImportEnabled each take one to pick a configuration.
Imports RENVATEC.Utilities

''' <summary>Import types </summary>
Public Enum LiveLinkImportType As Integer
    ''' <summary>
    ''' Only Aloha has an explicit value, and each later member is one more than the line before, so
    ''' position fixes the number: Intouch is 6 and Breeze 42. Inserting or reordering a member
    ''' shifts every value after it.
    ''' </summary>
    <EnumClassName("Aloha")> Aloha = 0
    <EnumClassName("Compris")> Compris
    <EnumClassName("Compris IXVEVIK Totals")> ComprisIXVEVIK
    <EnumClassName("Compris IXVEVIK Updates")> ComprisIXVEVIKUpdates
    <EnumClassName("Compris Poll Files")> ComprisPollFiles
    <EnumClassName("ICG")> ICG
    <EnumClassName("Intouch")> Intouch
    <EnumClassName("iPOS")> iPOS
    <EnumClassName("iPOS Staff Updates")> iPOSStaff
    <EnumClassName("iPOS Product Updates")> iPOSProduct
    <EnumClassName("Micros")> Micros
    <EnumClassName("Microsoft RMS")> MicrosoftRMS
    <EnumClassName("New POS")> NewPOS
    <EnumClassName("Octane")> Octane
    <EnumClassName("Offline Cashup Send")> OfflineCashupSend
    <EnumClassName("Offline Cashup Settings")> OfflineCashupSettings
    <EnumClassName("Offline Cashup Info")> OfflineCashupInfo
    <EnumClassName("PAR Exalt 4")> PARExalt4
    <EnumClassName("Panasonic")> Panasonic
    <EnumClassName("POSI")> POSI
    <EnumClassName("Radiant")> Radiant
    <EnumClassName("Uniwell")> Uniwell
    <EnumClassName("Service Report")> ServiceReport
    ''' <summary>
    ''' ZKFingerprint is 23 here, while LiveLinkFormType gives ZKFingerprintUsers 2; the two enums
    ''' are numbered on their own.
    ''' </summary>
    <EnumClassName("ZK Fingerprint")> ZKFingerprint
    <EnumClassName("ZK Firmware")> ZKFirmware
    <EnumClassName("DORLEZA")> DORLEZA
    <EnumClassName("POSIXML")> POSixml
    <EnumClassName("Evralin")> Evralin
    <EnumClassName("RPOS")> RPOS
    <EnumClassName("IntouchMenuPackage")> IntouchMenuPackage
    <EnumClassName("Obrerix")> Obrerix
    <EnumClassName("NewPOSTLD")> NewPOSTLD
    <EnumClassName("TimePunchImport")> TimePunchImport
    <EnumClassName("NewPOSSummary")> NewPOSSummary
    <EnumClassName("SUS")> SUS
    <EnumClassName("HomeService")> HomeService
    <EnumClassName("IXVIRO")> IXVIRO
    <EnumClassName("AlertSystemsTrafficData")> AlertSystemsTrafficData
    <EnumClassName("Arts")> Arts
    <EnumClassName("GAAP")> Gaap
    <EnumClassName("NewPOSSOS")> NewPOSSOS
    <EnumClassName("NAXML")> NAXML
    <EnumClassName("Breeze")> Breeze
    ''' <summary>
    ''' Retalix is 43 and ACTAtek 44. A member appended after ACTAtek gets 45 and leaves existing values unchanged.
    ''' </summary>
    <EnumClassName("Retalix")> Retalix
    <EnumClassName("ACTAtek")> ACTAtek
End Enum
