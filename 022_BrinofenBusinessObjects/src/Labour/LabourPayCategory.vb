' Classifies pay as regular, overtime, leave, night, Sunday or double pay.
Imports RENVATEC.Utilities

Namespace Labour
    Public Enum LabourPayCategory
        ''' <summary>
        ''' Starts at 1, so a default value of 0 is no category.
        ''' </summary>
        <EnumDescription("Regular")> Regular = 1

        <EnumDescription("Overtime")> Overtime = 2
        <EnumDescription("Leave")> Leave = 3
        <EnumDescription("Night")> Night = 4
        <EnumDescription("Sunday")> Sunday = 5
        <EnumDescription("Double Pay")> DoublePay = 6
    End Enum
End Namespace
