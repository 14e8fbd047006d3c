' Stand-in for the Xceed.Compression assembly (commercial, not served): only the enum values the
' project passes to the compressed streams of Xceed.Compression.Formats.
Namespace Xceed.Compression
    Public Enum CompressionMethod
        Deflated
    End Enum

    Public Enum CompressionLevel
        BestCompression
    End Enum
End Namespace
