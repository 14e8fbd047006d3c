''' -----------------------------------------------------------------------------
''' <summary>
'''     Defines the varios Brinofen client applications.
''' </summary>
''' -----------------------------------------------------------------------------
Public Enum MxClientApplication

#Region "Enumerations"

    ''' <summary>
    ''' Values number from 0 in declaration order; the #Region lines do not affect the
    ''' numbering.
    ''' </summary>
    OfflineCashManager
    Dmpc

#Region "LiveLink"

    LiveLink

#End Region

#End Region

End Enum
