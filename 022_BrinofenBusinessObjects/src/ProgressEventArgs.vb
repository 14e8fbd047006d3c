' Cancellable progress arguments that time themselves: ElapsedMilliseconds measures from
' construction to each read, so repeated reads keep growing.
Imports System.ComponentModel

Public Class ProgressEventArgs : Inherits CancelEventArgs
    Private _started As DateTime = DateTime.Now
    Public Sub New()
        MyBase.New()
    End Sub
    Public ReadOnly Property ElapsedMilliseconds() As Double
        Get
            Return (DateTime.Now - _started).TotalMilliseconds
        End Get
    End Property
End Class
