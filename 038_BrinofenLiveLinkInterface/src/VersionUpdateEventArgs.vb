' Carries a version update's URL, hash and LiveLink path to VersionUpdateEvent handlers; the
' constructor sets all three once and the properties only read them.
Imports System.ComponentModel

''' <summary>Application version alert parameters</summary>
Public Class VersionUpdateEventArgs
    Inherits EventArgs
    Private _livelinkPath As String

    Private _url As String
    Private _hash As String
    Public ReadOnly Property URL As String
        Get
            Return _url
        End Get
    End Property

    Public ReadOnly Property Hash As String
        Get
            Return _hash
        End Get
    End Property

    Public ReadOnly Property LiveLinkPath As String
        Get
            Return _livelinkPath
        End Get
    End Property

    ''' <summary>
    ''' All three parameters are strings in the order url, hash, path, so swapped arguments still
    ''' compile.
    ''' </summary>
    Public Sub New(url As String, hash As String, liveLinkPath As String)
        _url = url
        _hash = hash
        _livelinkPath = liveLinkPath
    End Sub

End Class
