' Holds Product entities loaded from a data reader, turns the list into bytes with XML
' serialisation, and rebuilds a list from GZip-compressed XML bytes. It can also hand its items
' out as a list of base entities or as a data reader.
Imports Brinofen.Common.Serialization
Imports Brinofen.Common.Domain
Imports System.IO
Imports System.Data
Imports RENVATEC.Utilities

Namespace BaseSystem.Polling.iPOS

<Serializable>
Public Class ProductList
    Inherits List(Of Product)

    Public Function Serialise() As Byte()
        Return Brinofen.Common.Serialization.SerializationHelper.XmlSerialise(Of ProductList)(Me).ToArray()
    End Function

    Public Shared Function Deserialise(ByVal compressedData() As Byte) As ProductList
        Dim result As ProductList = Nothing

        ' The input is GZip-decompressed into a memory stream, which the Using block disposes
        ' after deserialisation.
        Using inStream As MemoryStream = mod_RENVATEC_Compression.DecompressByteArray(compressedData, CompressionFormat.GZip)

            Dim xmlSerialiser As New System.Xml.Serialization.XmlSerializer(GetType(ProductList))
            ' Rewinds the stream so the serializer reads it from the first byte.
            inStream.Position = 0
            result = xmlSerialiser.Deserialize(inStream)

        End Using

        Return result
    End Function

    Public Sub New()

    End Sub

    Public Sub New(ByVal reader As IDataReader)
        ' By default the reader is closed once all rows are read.
        Me.New(reader, True)
    End Sub

    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
        ' Each row read becomes one Product, in reader order.
        Do While reader.Read
            Me.Add(New Product(reader, False))
        Loop
        ' The reader is closed only if it is still open and closing was asked for; otherwise it
        ' stays with the caller.
        If reader.IsClosed = False Then
            If closeAfterRead Then
                reader.Close()
            End If
        End If
    End Sub

    Public Function ToBaseList() As List(Of EntityBase)
        ' Copies the items into a new list, so adding or removing items in either list leaves the
        ' other unchanged.
        Return New List(Of EntityBase)(Me.ToArray)
    End Function

    Public Function CreateReader() As MxBusinessObjectDataReader(Of Product)
        Return New MxBusinessObjectDataReader(Of Product)(Me, Product.ReaderPropertyInformation())
    End Function

End Class

End Namespace
