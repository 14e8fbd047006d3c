' Maps each LiveLinkDataType to the class that fetches and builds its pending data, and matches
' result rows back to the objects that produced them. GetHeaders selects a batch, Create builds
' and initialises one object per header row, and CompareResultList finds the owner of each result
' row.
Imports System.Collections.Generic
Imports System.Data
Imports Brinofen.POS.Common

Public Class SendDataHelper

#Region "Enumerations"

    ''' <summary>
    ''' Values run from 0 to 5 in declared order; AlertData writes them as integers to the Synced
    ''' column.
    ''' </summary>
    Public Enum Synced
        UnSynced
        Success
        [Error]
        WrongEntity
        DuplicateTransaction
        UnknownError
    End Enum

    Public Enum LiveLinkDataType
        SummaryBasic
        SummaryWithDateAdded
        Alert
    End Enum

#End Region ' Enumerations

#Region " Methods "

    Public Shared Function GetHeaders(dataType As LiveLinkDataType, batchSize As Integer) As DataTable

        Select Case dataType
            Case LiveLinkDataType.SummaryBasic
                Return SummaryDataBase.GetHeaders(batchSize)
            ' Both summary kinds share one header query; they differ only in the object that
            ' Create builds.
            Case LiveLinkDataType.SummaryWithDateAdded
                Return SummaryDataBase.GetHeaders(batchSize)
            Case LiveLinkDataType.Alert
                Return AlertData.GetHeaders(batchSize)
            Case Else
                Return Nothing
        End Select
    End Function

    Public Shared Function Create(dataType As LiveLinkDataType, header As DataRow) As ILiveLinkData

        Dim _newData As ILiveLinkData = Nothing
        Select Case dataType
            Case LiveLinkDataType.SummaryBasic
                _newData = New SummaryBasic(header)
            Case LiveLinkDataType.SummaryWithDateAdded
                _newData = New SummaryWithDateAdded(header)
            Case LiveLinkDataType.Alert
                _newData = New AlertData(header)
        End Select
        If _newData IsNot Nothing Then
            ' Initialise runs straight away, so for AlertData, creating the object already writes
            ' a sync token and loads the row. An unknown type returns Nothing with no database
            ' work.
            _newData.Initialise()
        End If

        Return _newData

    End Function

    Public Shared Function CompareResultList(dataList As List(Of ILiveLinkData), result As DataRow) As ILiveLinkData

        ' The first object whose CompareResult returns True wins, so list order decides between
        ' candidates. For the shown types, that call also stores the result code on the matched
        ' object.
        For Each data As ILiveLinkData In dataList
            If data.CompareResult(result) Then
                Return data
            End If

        Next
        Return Nothing

    End Function

#End Region ' Methods

End Class
