' Collects BankingSettings objects, either copied from an existing sequence or built one per row
' from an IDataReader, and hands them on as an EntityBase list or wrapped in an
' MxBusinessObjectDataReader.
Imports System.Xml.Serialization
Imports System.Data
Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities

<Serializable()> _
Public Class BankingSettingsList
    Inherits List(Of BankingSettings)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal collection As IEnumerable(Of BankingSettings))
        MyBase.New(collection)
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        Me.New(reader, True)
    End Sub

    ''' <summary>
    ''' Reads until the reader is exhausted, so an empty result gives an empty list; the reader is
    ''' closed only when requested and still open.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
        While reader.Read()
            Me.Add(New BankingSettings(reader, False))
        End While

        If reader.IsClosed = False Then
            If closeAfterRead Then reader.Close()
        End If
    End Sub

    Public Function ToBaseList() As List(Of EntityBase)
        Return New List(Of EntityBase)(Me.ToArray())
    End Function

    ''' <summary>Creates a new MxBusinessObjectdataReader including the initialized metadata set.</summary>
    Public Function CreateReader() As MxBusinessObjectDataReader(Of BankingSettings)
        Return New MxBusinessObjectDataReader(Of BankingSettings)(Me, BankingSettings.ReaderPropertyInformation())
    End Function

End Class
