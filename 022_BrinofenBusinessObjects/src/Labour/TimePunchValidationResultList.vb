' Holds time punch validation results and turns them into bytes, a base business object list, a
' data reader or a copy. Deserialise GZip-decompresses its input and then reads it as XML of this
' list type.
Imports Brinofen.Common.Serialization
Imports RENVATEC.Utilities
Imports System.Xml.Serialization
Imports System.IO

Namespace Labour

  <Serializable()> _
  Public Class TimePunchValidationResultList
    Inherits List(Of TimePunchValidationResult)


    Public Function Serialise() As Byte()
      Return SerializationHelper.XmlSerialise(Me).ToArray
    End Function


    Public Shared Function Deserialise(ByVal compressedData As Byte()) As TimePunchValidationResultList

      ' Stays Nothing if the serializer yields nothing; any failure throws out of the Using block.
      Dim toReturn As TimePunchValidationResultList = Nothing

      Using serStream As MemoryStream = mod_RENVATEC_Compression.DecompressByteArray(compressedData, CompressionFormat.GZip)
        Dim x As XmlSerializer = New XmlSerializer(GetType(TimePunchValidationResultList))
        ' when we deserialize make sure the position is at zero
        serStream.Position = 0
        toReturn = CType(x.Deserialize(serStream), TimePunchValidationResultList)
      End Using

      Return toReturn
    End Function


    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
      ' The array is a snapshot, so later changes to this list don't reach the returned list.
      Return New List(Of MxBusinessObject)(ToArray())
    End Function
    Public Function CreateReader() As MxBusinessObjectDataReader(Of TimePunchValidationResult)
      Dim coll As MxBusinessObjectDataReader(Of TimePunchValidationResult) = New MxBusinessObjectDataReader(Of TimePunchValidationResult)(Me, TimePunchValidationResult.ReaderPropertyInformation())
      Return coll
    End Function

    Public Function Copy() As TimePunchValidationResultList

      Dim copiedList As New TimePunchValidationResultList
      For Each record As TimePunchValidationResult In Me
        ' Each record is rebuilt through its copying constructor, so the copy holds new record
        ' objects.
        copiedList.Add(New TimePunchValidationResult(record))
      Next
      Return copiedList

    End Function

  End Class

End Namespace
