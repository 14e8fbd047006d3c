Imports RENVATEC.Utilities

Namespace Labour
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Schedule Timeframe Option (labour assignment)
    ''' </summary>
    ''' <remarks>
    ''' Note:  to preserve integer values, do not change the order
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    <System.Serializable()> Public Enum ScheduleTimeframeOption
        ''' <summary>
        ''' UsePayCycle is 0 and the default for an unset field; UseSpecified is 1. New options go
        ''' at the end.
        ''' </summary>
        <EnumDescription("Use pay cycle")> UsePayCycle
        <EnumDescription("Use specified")> UseSpecified
    End Enum
End Namespace
