' Holds one item's identity plus an optional parent link and modifier sequence; only UniqueId is
' set when constructed, and the other members stay Nothing or False.
Namespace Micros3700
Public Class ItemMapping
    Public Property UniqueId As Integer
    Public Property ParentId As Integer?
    Public Property ModifierDetailSeq As Integer?
    Public Property IsChildItem As Boolean = False
    Public Property IsGrandChildItem As Boolean = False

    Public Sub New(ByVal uniqueId As Integer)
        Me.UniqueId = uniqueId
    End Sub

End Class
End Namespace
