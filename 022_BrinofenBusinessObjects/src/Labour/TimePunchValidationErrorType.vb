' Reasons why a time punch request is rejected, covering timing, roster checks, labour rule
' breaches, returning early from a break and invalid users, each with a display message.
Imports RENVATEC.Utilities

Namespace Labour
    Public Enum TimePunchValidationErrorType
        ''' <summary>
        ''' Value 0 and the default, meaning no error, with empty text.
        ''' </summary>
        <EnumDescription("")> None
        <EnumDescription("User is too early for request")> TooEarly
        <EnumDescription("User is too late for request")> TooLate
        <EnumDescription("User is not rostered to work")> NotRostered
        <EnumDescription("One or more labour rules have been broken.")> LabourRuleViolation
        <EnumDescription("Employee has tried to clock in too early from break.")> EarlyFromBreakViolation
        <EnumDescription("User has invalid id")> InvalidUser
    End Enum
End Namespace
