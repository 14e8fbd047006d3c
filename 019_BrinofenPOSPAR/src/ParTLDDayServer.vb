' Imports PAR TLD business days through an IPar importer picked in the constructor and re-raises
' that importer's per-record events to this class's own listeners. The constructor chooses
' ParExalt4 for "PAREXALT4" (in any case) or ParImport otherwise, creates the day list, and stores
' the day limit and cut-off date. Import walks at most TotalDays entries from the highest index
' down to 0 and skips days before the cut-off. For each remaining day it either starts that day's
' recovery or feeds each data item to ProcessDataPacket. Failures are logged, not thrown, so
' callers only see the count of days processed.
Imports RENVATEC.Utilities.FileParse
Public Class ParTLDDayServer
    Dim DayList As TLDSERVLib.PARTldDays
    Dim Day As TLDSERVLib.PARTldDay
    Dim DayItem As TLDSERVLib.PARTldDayDataItem
    Dim EndOfData As Boolean = False
    Dim connectionString As String
    Dim entityId As Integer
    Dim DontProcessBeforeDate As Date
    ''' <summary>
    ''' WithEvents is what lets the Handles clauses below bind to whichever importer the constructor
    ''' assigns.
    ''' </summary>
    Dim WithEvents par As IPar     'used  to handle events back from PAR import
    Public TotalDays As Integer

    Event RecordImported()
    Event RecordSkipped()
    Dim MyTLDServer As ParTLDServer

    ''' <summary>
    ''' DontProcessBeforeDate arrives as a String and is converted implicitly to Date. Any
    ''' exception, including from that conversion, is logged and leaves the object partly set up.
    ''' </summary>
    Public Sub New(ByVal posType As String, ByVal entityId As Integer, ByVal ConnectionString As String, Optional ByVal NumberOfDays As Integer = 7, Optional ByVal DontProcessBeforeDate As String = Nothing)
        Try
            Me.entityId = entityId
            Me.connectionString = ConnectionString
            Select Case posType.ToUpper
                Case "PAREXALT4"
                    par = New ParExalt4(entityId, ConnectionString)
                Case Else
                    par = New ParImport(ConnectionString)
            End Select
            DayList = New TLDSERVLib.PARTldDaysClass

            TotalDays = NumberOfDays
            ' When no cut-off is given, the earliest possible date is used, so no day is excluded.
            If DontProcessBeforeDate Is Nothing Then
                Me.DontProcessBeforeDate = Date.MinValue.Date
            Else
                Me.DontProcessBeforeDate = DontProcessBeforeDate
            End If

        Catch ex As Exception
            Brinofen.POS.Common.modLiveLink.LogEvent("PARTLDDayServer.New exception:[" & ex.Message & "]", EventLogEntryType.Error, 0)
        End Try

    End Sub


    Public Function Import(Optional ByVal InitiateRecovery As Boolean = False) As Integer
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim NumDaysProcessed As Integer = 0
        Try
            Dim NumDays As Integer = TotalDays
            ' Recovery mode skips ImportStart and only calls StartRecovery on each day.
            If Not InitiateRecovery Then par.ImportStart(False, False, 5)
            ' This clamps to the list size: with TotalDays 7 and 3 days available, i runs 2, 1, 0.
            If DayList.Count < NumDays Then NumDays = DayList.Count


            For i = NumDays - 1 To 0 Step -1
                Day = DayList(i)
                If Day Is Nothing Then Continue For
                ' The count includes days later skipped by the cut-off and days whose packets
                ' fail; only Nothing entries are left out.
                NumDaysProcessed += 1

                Day.FilterType = TLDSERVLib.PAR_CAP_TYPE.CAP_NONE
                Day.DataOrder = TLDSERVLib.PAR_SORT_TYPE.PSTNORMAL

                ' Both sides are reduced to midnight, so a day at 14:30 and a cut-off at 09:00 on
                ' the same date compare equal, and the day is imported.
                If Not RoundDate(Day.BUSDay) < RoundDate(DontProcessBeforeDate) Then
                    If InitiateRecovery Then
                        Day.StartRecovery()
                    Else
                        For j = 0 To Day.Count - 1
                            DayItem = Day(j)
                            'Check error, capture errors
                            If Not par.ProcessDataPacket(DayItem.Data, "", False) Then
                                Brinofen.POS.Common.modLiveLink.LogEvent("PARTLDDayServer.Import error for day [" & Day.BUSDay & "] record sequence [" & DayItem.SeqNum & "]", EventLogEntryType.Error, 0)
                            End If
                        Next j
                    End If
                End If
            Next i
        Catch ex As Exception
            ' An exception abandons the remaining days, but the days counted so far are still
            ' returned.
            Brinofen.POS.Common.modLiveLink.LogEvent("PARTLDDayServer.Import exception importing:[" & ex.Message & "]", EventLogEntryType.Error, 0)
        End Try
        Return NumDaysProcessed
    End Function
    Private Function RoundDate(BUSDay As Date) As Date
        Try
            ' Formatting to text and converting back to Date drops the time of day. The MMM month
            ' name follows the current culture both ways. If the conversion fails, the original
            ' value, time included, is returned.
            Return BUSDay.ToString("yyyy-MMM-dd")
        Catch ex As Exception
            Return BUSDay

        End Try
    End Function

    Private Sub ParImport_RecordSkipped() Handles par.RecordSkipped
        RaiseEvent RecordSkipped()
    End Sub

    Private Sub ParImport_RecordImported() Handles par.RecordImported
        RaiseEvent RecordImported()
    End Sub

End Class
