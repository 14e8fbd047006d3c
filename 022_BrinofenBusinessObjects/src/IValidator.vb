''' <summary>
''' Validates an IValidatable target, guided by a settable collection of validation directives.
''' </summary>
Public Interface IValidator
    Function Validate(ByVal target As IValidatable) As Boolean
    Property ValidationDirective() As ValidationDirectiveCollection
End Interface
