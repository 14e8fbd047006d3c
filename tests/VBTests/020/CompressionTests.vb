Imports System.ComponentModel
Imports System.IO
Imports RENVATEC.Utilities
Imports Xunit

Public Class CompressionTests

    <Fact>
    Public Sub XceedStreams_RefuseThePlaceholderLicenceKey()
        Dim data As Byte() = {1, 2, 3}
        ' Standard, GZip and ZLib are each expected to throw LicenseException once a stream is
        ' opened on non-empty input, for compression and decompression alike, so the exception
        ' must reach the caller rather than being caught.
        Assert.Throws(Of LicenseException)(Function() CompressByteArray(data, CompressionFormat.Standard))
        Assert.Throws(Of LicenseException)(Function() CompressByteArray(data, CompressionFormat.GZip))
        Assert.Throws(Of LicenseException)(Function() DecompressByteArray(data, CompressionFormat.ZLib))
        ' An empty array never opens a stream, so it gives an empty result.
        Assert.Equal(0L, DecompressByteArray(New Byte() {}).Length)
    End Sub

    <Fact>
    Public Sub ZipArchives_AreRefused_AndTheFailureIsReported()
        ' A unique temp folder per run keeps repeated or parallel runs from sharing files, and the
        ' Finally block deletes it with everything inside.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "t020z_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            Dim zip As String = Path.Combine(dir, "in.zip")
            File.WriteAllBytes(zip, New Byte() {80, 75, 5, 6})
            Dim message As String = Nothing

            ' The missing file is detected before any stream is opened, so the message is the
            ' fixed not-found text; the next call reuses the same variable, and ExtractZip
            ' overwrites it with the licence failure.
            Assert.False(ExtractZip(Path.Combine(dir, "none.zip"), dir, message))
            Assert.Equal("The specified zip file does not exist.", message)
            Assert.False(ExtractZip(zip, dir, message))
            Assert.Contains("license", message)

            Dim files As New Dictionary(Of String, String) From {{zip, "copy"}}
            ' Both archive writers report failure as a False return instead of throwing, unlike
            ' CompressByteArray above.
            Assert.False(CompressFiles(files, dir, "out.zip", True))
            Assert.False(GZipCompressFiles(files, dir, "out.gz", True))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub Base64Text_RoundTripsThroughFrameworkGZip()
        ' This path does not use the formats that need a licence, so the text round-trips; the
        ' accented characters check that the text encoding survives compression and Base64.
        Dim packed As String = CompressStringToBase64("Ünïcode text")
        Assert.Equal("Ünïcode text", DecompressBase64String(packed))
    End Sub

End Class
