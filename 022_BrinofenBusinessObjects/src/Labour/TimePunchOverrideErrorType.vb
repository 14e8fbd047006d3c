' Reasons why a manager override of a time punch can fail, each with a display message.
Imports RENVATEC.Utilities

Namespace Labour
    Public Enum TimePunchOverrideErrorType
        ''' <summary>
        ''' None is 0, the default, and has an empty description.
        ''' </summary>
        <EnumDescription("")> None
        <EnumDescription("Invalid manager password")> InvalidPassword
        <EnumDescription("User is not a manager")> NotManager
        <EnumDescription("Manager not authorised")> NotAuthorised
        <EnumDescription("Manager override attempt failed")> GenericFailure
    End Enum
End Namespace
