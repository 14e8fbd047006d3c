''' <summary>
''' Turns switches at given addresses on or off, reads their state, and exposes an Enabled flag.
''' </summary>
Public Interface ISwitchingDevice

#Region "Properties"

    Property Enabled() As Boolean

#End Region

#Region "Methods"

    Sub Switch(ByVal address As Integer, ByVal [on] As Boolean)
    Function SwitchState(ByVal address As Integer) As Boolean

#End Region
End Interface
