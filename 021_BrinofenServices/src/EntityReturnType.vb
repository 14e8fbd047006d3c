''' <summary>Return method of entity.</summary>
Public Enum EntityReturnType
    ''' <summary>Returns start back online (TCP).</summary>
    <RENVATEC.Utilities.EnumDescription("Online")> Online = 0
    ''' <summary>Data is entered by head office.</summary>
    <RENVATEC.Utilities.EnumDescription("Entered By Head Office")> EnteredByHeadOffice
    ''' <summary>Paper work is only required.</summary>
    <RENVATEC.Utilities.EnumDescription("Paper Work Only")> PaperWorkOnly
    ''' <summary>Nothing is required.</summary>
    <RENVATEC.Utilities.EnumDescription("Not Required")> NotRequired
End Enum
