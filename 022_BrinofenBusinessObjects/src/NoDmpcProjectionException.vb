''' <summary>
''' Distinct exception type that adds nothing to the base Exception.
''' </summary>
Public Class NoDmpcProjectionException
    Inherits Exception
End Class
