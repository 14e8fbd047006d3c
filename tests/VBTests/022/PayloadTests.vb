Imports System.ComponentModel
Imports System.IO
Imports System.IO.Compression
Imports System.Xml.Serialization
Imports Brinofen.BusinessObjects
Imports Xunit

Public Class PayloadTests

    <Fact>
    Public Sub SimpleEntityList_SerialisesToXml_AndItsCompressedReplyGoesThroughTheXceedLicenceCheck()
        Dim stores As New SimpleEntityList From {New SimpleEntity(12, "Store 12", 2, 1), New SimpleEntity(14, "Store 14", 2, 1)}

        Dim xml As Byte() = stores.Serialise()
        Dim readBack = CType(New XmlSerializer(GetType(SimpleEntityList)).Deserialize(New MemoryStream(xml)), SimpleEntityList)
        Assert.Equal({12L, 14L}, readBack.EntityIdList)
        Assert.Equal("Store 14", readBack(1).Entity)

        ' The server answers with the same XML, gzip-compressed; Deserialise reads it through the
        ' Xceed streams, whose licence check refuses the placeholder key.
        Dim compressed As New MemoryStream()
        Using gzip As New GZipStream(compressed, CompressionMode.Compress, True)
            gzip.Write(xml, 0, xml.Length)
        End Using
        Assert.Throws(Of LicenseException)(Function() SimpleEntityList.Deserialise(compressed.ToArray()))
    End Sub

End Class
