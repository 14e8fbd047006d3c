' Holds a collection of Staff records that can be filled from every row of a data reader, restored
' from GZip-compressed XML, written to XML bytes, or re-exposed as a base-type list or as a data
' reader built from Staff's property list. Staff itself reads each row, so this class only drives
' the row loop and decides when the reader is closed.
Option Strict On

Imports System.IO
Imports System.Xml.Serialization
Imports Brinofen.Common.Serialization
Imports RENVATEC.Utilities

Namespace BaseSystem.Polling.iPOS

    ''' <summary>
    ''' StaffList
    ''' </summary>
    <Serializable()> _
    Public Class StaffList
        Inherits List(Of Staff)

#Region "Implementation of Serialization Between VB6 and .NET"

        ''' <summary>
        ''' Serialises a collection into binary data.
        ''' </summary>
        ''' <returns>Array of bytes</returns>
        Public Function Serialise() As Byte()
            Return SerializationHelper.XmlSerialise(Me).ToArray()
        End Function

        ''' <summary>
        ''' Deserialises a collection from compressed binary data.
        ''' </summary>
        ''' <param name="compressedData">The compressed bytes containing the serialised collection</param>
        ''' <returns>The deserialised collection</returns>
        Public Shared Function Deserialise(ByVal compressedData As Byte()) As StaffList
            Dim locationList As StaffList = Nothing

            ' Input must be GZip-compressed XML of a StaffList; the stream is rewound first
            ' because decompression may leave it positioned at its end.
            Using memoryStream As MemoryStream = DecompressByteArray(compressedData, CompressionFormat.GZip)
                Dim mnuListSerializer As _
                            New XmlSerializer(GetType(StaffList))
                memoryStream.Position = 0
                locationList = _
                    CType(mnuListSerializer.Deserialize( _
                        memoryStream), StaffList)
            End Using

            Return locationList

        End Function

#End Region

#Region " Class Constructors "

        ''' <summary>
        ''' Default constructor
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Overload accepting a data reader.
        ''' </summary>
        Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)

            ' Each Staff is built with False so it does not close the reader while rows remain; no
            ' rows yields an empty list.
            While (reader.Read)
                Me.Add(New Staff(reader, False))
            End While

            ' The reader is closed only if it is still open and closeAfterRead is True; otherwise
            ' the caller keeps ownership of it.
            If Not reader.IsClosed Then
                If closeAfterRead Then
                    reader.Close()
                End If
            End If
        End Sub

#End Region

        Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
            Return New List(Of MxBusinessObject)(Me.ToArray)
        End Function

        Public Function CreateReader() As MxBusinessObjectDataReader(Of Staff)
            Return New MxBusinessObjectDataReader(Of Staff)(Me, Staff.ReaderPropertyInformation())
        End Function
    End Class

End Namespace
