' Grades how severe a rule's outcome is, from no impact through warning to error, each with a
' display description.
Imports RENVATEC.Utilities

Namespace BaseSystem.Rules
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Defines the Impact for the Rule
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Enum RuleImpact

        ''' <summary>
        ''' Set to zero, so an unset RuleImpact defaults to None.
        ''' </summary>
        <EnumDescription("No Impact")> None = 0
        <EnumDescription("Warn")> Warn = 1
        <EnumDescription("Error")> [Error] = 2

    End Enum
End Namespace
