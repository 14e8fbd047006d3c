' Stand-in for the Xceed.Compression.Formats assembly (commercial, not served): the compressed
' streams the project opens. Each constructor checks the licence, which accepts no key, so no
' stream is ever opened and the Stream members below are never reached.
Imports System.IO
Imports Xceed.Compression

Namespace Xceed.Compression.Formats
    Public MustInherit Class FormattedCompressedStream
        Inherits Stream

        Protected Sub New(inner As Stream)
            Throw Licenser.Refuse(Me.GetType(), Me)
        End Sub

        Public Overrides ReadOnly Property CanRead As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanSeek As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanWrite As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property Length As Long
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public Overrides Property Position As Long
            Get
                Throw New NotSupportedException()
            End Get
            Set(value As Long)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Overrides Sub Flush()
        End Sub

        Public Overrides Function Read(buffer() As Byte, offset As Integer, count As Integer) As Integer
            Throw New NotSupportedException()
        End Function

        Public Overrides Sub Write(buffer() As Byte, offset As Integer, count As Integer)
            Throw New NotSupportedException()
        End Sub

        Public Overrides Function Seek(offset As Long, origin As SeekOrigin) As Long
            Throw New NotSupportedException()
        End Function

        Public Overrides Sub SetLength(value As Long)
            Throw New NotSupportedException()
        End Sub
    End Class

    Public Class GZipCompressedStream
        Inherits FormattedCompressedStream

        Public Sub New(inner As Stream)
            MyBase.New(inner)
        End Sub
    End Class

    Public Class ZLibCompressedStream
        Inherits FormattedCompressedStream

        Public Sub New(inner As Stream)
            MyBase.New(inner)
        End Sub

        ''' <summary>
        ''' The method and level arguments are dropped here, where the library's stream compresses
        ''' with them; the base constructor throws before either could have any effect.
        ''' </summary>
        Public Sub New(inner As Stream, method As CompressionMethod, level As CompressionLevel)
            MyBase.New(inner)
        End Sub
    End Class

    Public Class XceedCompressedStream
        Inherits FormattedCompressedStream

        Public Sub New(inner As Stream)
            MyBase.New(inner)
        End Sub

        Public Sub New(inner As Stream, method As CompressionMethod, level As CompressionLevel)
            MyBase.New(inner)
        End Sub
    End Class
End Namespace
