''' <summary>List of Entities</summary>
<Serializable()> _
Public Class SimpleEntityList
    Inherits List(Of SimpleEntity)
#Region " Properties "
    ''' <summary>
    ''' Entries keep list order, and duplicate IDs are kept.
    ''' </summary>
    Public ReadOnly Property EntityIdList() As List(Of Long)
        Get
            Dim retList As New List(Of Long)
            For Each thisEntity As SimpleEntity In Me

                retList.Add(thisEntity.EntityID)
            Next
            Return retList
        End Get
    End Property
#End Region

#Region " Methods "

    ''' <summary>
    ''' Plain XML of this list, as the other Serialise methods give. Deserialise reads GZip input,
    ''' so the sender compresses these bytes first.
    ''' </summary>
    Public Function Serialise() As Byte()

        Return Common.Serialization.SerializationHelper.XmlSerialise(Me).ToArray

    End Function

    Public Shared Function Deserialise(ByVal compressedData() As Byte) As SimpleEntityList

        'Uncompress
        Dim o As SimpleEntityList = Nothing
        Using ms As IO.MemoryStream = RENVATEC.Utilities.mod_RENVATEC_Compression.DecompressByteArray(compressedData, RENVATEC.Utilities.CompressionFormat.GZip)
            'Deserialize
            Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(SimpleEntityList))
            ' Rewind so the serializer reads the decompressed stream from its start.
            ms.Position = 0 ' reset the position
            o = CType(serializer.Deserialize(ms), SimpleEntityList)
        End Using

        Return o

    End Function

#End Region

#Region " Constructors "

    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' We need to scope this reader so it disposes (or at least offer a parameter to control this exposure)
    ''' </summary>
    ''' <param name="reader">The reader.</param>
    ''' <param name="closeAfterRead">close reader after read executed, default to true...</param>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        Me.New()

        'Add the items
        Do While reader.Read
            MyBase.Add(New SimpleEntity(reader, False))
        Loop

        ' The reader is closed only when closeAfterRead is True. A reader that is already closed
        ' is left alone.
        If reader.IsClosed = False AndAlso closeAfterRead = True Then
            reader.Close()
        End If
    End Sub

    Public Sub New(ByVal table As DataTable)
        Me.New()

        'Add the items
        For Each row As DataRow In table.Rows
            MyBase.Add(New SimpleEntity(row))
        Next
    End Sub


#End Region

    ''' <summary>
    ''' Convert to List(of MxBusinessObject) without needing to cast each member ie. ctype(current,MxBusinessObject)
    ''' </summary>
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        ' The new list holds the same entry objects, not copies.
        Return New List(Of MxBusinessObject)(Me.ToArray())

    End Function

#Region " CreateReader "

    Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of SimpleEntity)
        Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of SimpleEntity)(Me, SimpleEntity.ReaderPropertyInformation)
    End Function

#End Region


End Class
