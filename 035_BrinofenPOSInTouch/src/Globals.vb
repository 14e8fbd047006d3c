Imports System.Globalization

''' <summary>
''' Culture the InTouch export files are parsed with: their numbers use "." as the decimal separator
''' whatever the machine's regional settings.
''' </summary>
Friend Module Globals
    Friend ReadOnly NumberCulture As CultureInfo = CultureInfo.InvariantCulture
End Module
