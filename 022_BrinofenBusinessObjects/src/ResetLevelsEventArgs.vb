''' <summary>
''' Event data for a levels reset, carrying the new DmpcItemStatusCollection along with flags
''' telling whether the user started the reset and whether the user cancelled it. The constructor
''' stores all three values directly, and every property stays writable afterwards, so a handler can
''' change what later readers of the same instance see.
''' </summary>
Public Class ResetLevelsEventArgs
    Inherits EventArgs

    Public Sub New(ByVal newLevels As DmpcItemStatusCollection, ByVal userCancelled As Boolean, ByVal userInitiated As Boolean)
        _newLevels = newLevels
        _userCancelled = userCancelled
        _userInitiated = userInitiated
    End Sub

    Private _userInitiated As Boolean
    Public Property UserInitiated() As Boolean
        Get
            Return _userInitiated
        End Get
        Set(ByVal value As Boolean)
            _userInitiated = value
        End Set
    End Property

    Private _userCancelled As Boolean
    Public Property UserCancelled() As Boolean
        Get
            Return _userCancelled
        End Get
        Set(ByVal value As Boolean)
            _userCancelled = value
        End Set
    End Property

    Private _newLevels As DmpcItemStatusCollection
    Public Property NewLevels() As DmpcItemStatusCollection
        Get
            Return _newLevels
        End Get
        Set(ByVal value As DmpcItemStatusCollection)
            _newLevels = value
        End Set
    End Property
End Class
