' Says whether a rule threshold is an absolute amount or a percentage.
Imports RENVATEC.Utilities

Namespace BaseSystem.Rules
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Defines the unit for a threshold
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Enum ThresholdUnit

        ''' <summary>
        ''' Displayed as "Value"; being 0, it is the default unit.
        ''' </summary>
        <EnumDescription("Value")> Absolute = 0
        <EnumDescription("Percent")> Percent = 1

    End Enum
End Namespace
