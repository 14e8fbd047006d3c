' Names the business area a rule belongs to (labour, inventory, loyalty or cash), each with a
' display description.
Imports RENVATEC.Utilities

Namespace BaseSystem.Rules
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Defines the Module for a Rule
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Enum RuleModule

        ''' <summary>
        ''' Numbering starts at 1, so a default value of 0 matches no module.
        ''' </summary>
        <EnumDescription("Labour")> Labour = 1
        <EnumDescription("Inventory")> Inventory = 2
        <EnumDescription("Loyalty")> Loyalty = 3
        <EnumDescription("Cash")> Cash = 4

    End Enum
End Namespace
