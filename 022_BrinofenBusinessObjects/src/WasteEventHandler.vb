''' -----------------------------------------------------------------------------
''' <summary>
''' Provides a delegate for a user to take waste quantity and total value
''' </summary>
''' -----------------------------------------------------------------------------
Public Delegate Sub WasteEventHandler(ByVal sender As Object, ByVal e As WasteEventArgs)
