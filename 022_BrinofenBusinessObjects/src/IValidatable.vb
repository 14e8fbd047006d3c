''' <summary>
''' Object that reports its validity and errors and accepts an external IValidator.
''' </summary>
Public Interface IValidatable

    ReadOnly Property IsValid() As Boolean
    ReadOnly Property ValidationErrors() As MxEventList
    Property ExternalValidator() As IValidator
End Interface
