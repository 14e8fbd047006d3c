' Carries one Boolean access flag to AccessEvent handlers; the constructor sets it once and the
' property only reads it.
Imports System.ComponentModel

''' <summary>Arguments passed with access eventArgs</summary>
Public Class AccessEventArgs
    Inherits EventArgs

    ''' <summary>Access Flag</summary>
    Private _access As Boolean

    Public ReadOnly Property Access As Boolean
        Get
            Return _access
        End Get
    End Property
    Public Sub New(access As Boolean)
        _access = access
    End Sub


End Class
