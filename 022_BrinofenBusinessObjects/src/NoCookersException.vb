''' <summary>
''' Distinct exception type with no members beyond the base Exception.
''' </summary>
Public Class NoCookersException
    Inherits Exception
End Class
