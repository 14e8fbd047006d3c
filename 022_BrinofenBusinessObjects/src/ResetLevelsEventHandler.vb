''' -----------------------------------------------------------------------------
''' <summary>
''' Provides a delegate for a user to reset levels
''' </summary>
''' -----------------------------------------------------------------------------
Public Delegate Sub ResetLevelsEventHandler(ByVal sender As Object, ByVal e As ResetLevelsEventArgs)
