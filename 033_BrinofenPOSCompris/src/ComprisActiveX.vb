' Wraps the CTAPOSM Terminal and Terminal2 COM objects to open and close the store business day,
' query terminal online and open-check state, and keep a one-line CurDay file in step. The
' constructor reads the terminal count from the config file and falls back to the caller's
' register count. SendOpen checks the CurDay flag, writes today's date with N, runs the pre
' script, sends the open by key ID, and on any zero result runs the post script and sets the flag
' to Y. SendClose follows the same path for the close and sets the flag back to N.
Imports System.Runtime.InteropServices
Imports CTAPOSM
Imports Brinofen.POS.Common


Public Class ComprisActiveX

    Private POSConfigFile As String
    Private POSCurDayFile As String
    ''' <summary>
    ''' Number of terminals polled by CheckOnlineStatus; while the config file is parsed, -1 means
    ''' no POSCOUNT line has been found yet.
    ''' </summary>
    Private TotalTerminals As Integer
    Private POSTerminal As CTAPOSM.Terminal
    Private POSTerminal2 As CTAPOSM.Terminal2
    ''' <summary>
    ''' Key system IDs passed to OpenStoreByKeyId and CloseStoreByKeyId respectively.
    ''' </summary>
    Private MEKeySystemIdSOD As Short
    Private MEKeySystemIdEOD As Short

    ''' <summary>
    ''' Script paths run before and after SOD and EOD; an empty or Nothing path makes RunScript skip
    ''' the run and still report success.
    ''' </summary>
    Private SODPreScript As String
    Private SODPostScript As String
    Private EODPreScript As String
    Private EODPostScript As String

    ''' <summary>
    ''' The property has no declared type, so the Integer count comes back as Object.
    ''' </summary>
    Public ReadOnly Property Terminals()
        Get
            Return TotalTerminals
        End Get
    End Property

    Public Sub New(ByVal MeKeySOD As Short, ByVal MeKeyEOD As Short, ByVal ScriptPreSOD As String, ByVal ScriptPostSOD As String, ByVal ScriptPreEOD As String, ByVal ScriptPostEOD As String, ByVal RegisterCount As Integer)
        Try
            POSConfigFile = LiveLinkConfiguration.ComprisActiveConfigFile
            POSCurDayFile = LiveLinkConfiguration.ComprisActiveCurDayFile
            POSTerminal = New CTAPOSM.Terminal()
            POSTerminal2 = New CTAPOSM.Terminal2()

            MEKeySystemIdSOD = MeKeySOD
            MEKeySystemIdEOD = MeKeyEOD

            SODPreScript = ScriptPreSOD
            SODPostScript = ScriptPostSOD
            EODPreScript = ScriptPreEOD
            EODPostScript = ScriptPostEOD

            ' Scans lines until the first one containing POSCOUNT and takes the last
            ' space-separated token as its value, so "POSCOUNT 4" gives 4. The loop also stops at
            ' the first empty line, so a blank line before POSCOUNT leaves the count at -1.
            Dim fs As System.IO.FileStream = System.IO.File.Open(POSConfigFile, IO.FileMode.Open)
            Using sr As New System.IO.StreamReader(fs)
            Dim strData As String = sr.ReadLine()
            TotalTerminals = -1
            Do While Not String.IsNullOrEmpty(strData)
                If (strData.IndexOf("POSCOUNT") >= 0) Then
                    Dim Parts() As String = strData.Trim.Split(" "c)
                    If (Parts.Length > 1) Then
                        ' A non-numeric token makes CInt throw, which lands in the Catch below and
                        ' uses RegisterCount.
                        TotalTerminals = CInt(Parts(Parts.Length - 1))
                        Exit Do
                    End If
                End If
                strData = sr.ReadLine()
            Loop
            ' -1 here means the file ended or hit a blank line without a usable POSCOUNT entry.
            If TotalTerminals < 0 Then
                TotalTerminals = RegisterCount
                LogEvent("Error: Failed to initialize terminal count.", EventLogEntryType.Error)
            End If
            End Using
        Catch ex As Exception
            ' Any failure, including a missing or locked config file, falls back to the register
            ' count supplied by the caller.
            TotalTerminals = RegisterCount
            LogEvent("Error: Failed to initialize terminal count. Exception:[" & ex.Message & "]", EventLogEntryType.Error)
        End Try
    End Sub

    Public Function CheckOpen(ByVal TerminalNo As Short, ByVal BUSDay As Date) As Boolean
        Dim rtn As Boolean = True
        Dim exists As Short
        ' Encodes the business day as the number MMddyy. Building it as a string and then calling
        ' CLng drops a leading zero, so a single-digit month gives a five-digit value.
        Dim BUSDayLong As Long = CLng(Format(BUSDay.Month, "00") & Format(BUSDay.Day, "00") & Right(BUSDay.Year, 2))
        ' IsOpen reports through its ByRef argument, and any nonzero value is taken as open.
        POSTerminal.IsOpen(TerminalNo, CInt(BUSDayLong), exists)
        If exists = 0 Then
            rtn = False
        End If
        Return rtn
    End Function

    Public Function CheckOpenOrders() As Boolean
        Dim rtn As Boolean = True
        Dim result As Short
        ' OpenChecks reports through the ByRef result, and any nonzero value gives True.
        POSTerminal.OpenChecks(result)
        If result = 0 Then
            rtn = False
        End If
        Return rtn
    End Function

    Public Function GetTerminalStatus(ByVal TerminalNo As Short) As Boolean
        Dim rtn As Boolean = True
        Dim result As Short
        ' GetOnlineStatus reports through the ByRef result; zero means offline, and any other
        ' value counts as online.
        POSTerminal.GetOnlineStatus(TerminalNo, result)
        If result = 0 Then
            rtn = False
        End If
        Return rtn
    End Function

    ''' <summary>
    ''' Returns the numbers from 1 to TotalTerminals that report offline, or Nothing instead of an
    ''' empty list when all are online. With a count of zero or less the loop does not run, so
    ''' Nothing is returned.
    ''' </summary>
    Public Function CheckOnlineStatus() As List(Of Short)
        Dim i As Short
        Dim _terminals As New List(Of Short)
        For i = 1 To CShort(TotalTerminals)
            If GetTerminalStatus(i) = False Then
                _terminals.Add(i)
            End If

        Next i
        If _terminals.Count <= 0 Then
            Return Nothing
        Else
            Return _terminals
        End If

    End Function

    ''' <summary>
    ''' The sense is the reverse of the status checks above: here a zero result from UpdateStatus
    ''' means success.
    ''' </summary>
    Public Function UpdateTerminal(ByVal TerminalNo As Short) As Boolean
        Dim rtn As Boolean = True
        Dim result As Short
        POSTerminal.UpdateStatus(TerminalNo, result)
        If result <> 0 Then
            rtn = False
        End If
        Return rtn
    End Function

    Public Function UpdateAllTerminals() As Boolean
        Dim rtn As Boolean = True
        ' As in UpdateTerminal, a zero return from UpdateAllStatus means success.
        If POSTerminal.UpdateAllStatus() <> 0 Then
            rtn = False
        End If
        Return rtn
    End Function

#Region " CurDay Routines "

    Private Function SetCurDay() As Object
        ' Write the current date to the CurDay file with the day flag set to N
        Try
            Dim fs As System.IO.FileStream
            ' A six-digit date followed by N marks a day that has been started but not yet
            ' confirmed open. SendOpen changes it to Y only after a successful response.
            Dim CurDay As String = Now().ToString("MMddyy") & "N"
            fs = System.IO.File.OpenWrite(POSCurDayFile)
            Dim sw As New System.IO.StreamWriter(fs)
            sw.WriteLine(CurDay)
            fs.Flush()
            sw.Close()
        Catch ex As Exception
            LogEvent("Error [SetCurDay]: Failed to update CurDay with SOD - Exception: " & ex.Message, EventLogEntryType.Error)
        End Try
    End Function

    ''' <summary>
    ''' Reads the first line and flips the flag by replacing every N with Y, or every Y with N. The
    ''' date part is digits, so only the flag changes. An empty file gets today's date plus the
    ''' flag, and any YesNo other than Y or N leaves a non-empty line as it was.
    ''' </summary>
    Private Function UpdateCurDay(ByVal YesNo As String) As Object
        Try
            Dim fs As System.IO.FileStream = System.IO.File.OpenRead(POSCurDayFile)
            Dim sr As New System.IO.StreamReader(fs)
            Dim strData As String = sr.ReadLine()
            fs.Flush()
            sr.Close()

            If String.IsNullOrEmpty(strData) Then
                strData = Now().ToString("MMddyy") & YesNo
            Else
                Select Case YesNo
                    Case "Y"
                        strData = strData.Replace("N", "Y")
                    Case "N"
                        strData = strData.Replace("Y", "N")
                End Select
            End If

            fs = System.IO.File.OpenWrite(POSCurDayFile)
            Dim sw As New System.IO.StreamWriter(fs)
            sw.WriteLine(strData)
            fs.Flush()
            sw.Close()
        Catch ex As Exception
            LogEvent("Error [UpdateCurDay]: Failed to update CurDay with EOD - Exception: " & ex.Message, EventLogEntryType.Error)
        End Try
    End Function

    ''' <summary>
    ''' N is checked first, so a line holding both letters gives N. An empty result means the file
    ''' was empty, unreadable, or held neither letter, and SendOpen treats that the same as N.
    ''' </summary>
    Private Function GetCurDayFlag() As String
        Dim returnValue As String = String.Empty
        Try
            Dim fs As System.IO.FileStream = System.IO.File.OpenRead(POSCurDayFile)
            Dim sr As New System.IO.StreamReader(fs)
            Dim currentDay As String = sr.ReadLine()
            fs.Flush()
            sr.Close()

            If Not String.IsNullOrEmpty(currentDay) Then
                If currentDay.IndexOf("N") >= 0 Then
                    returnValue = "N"
                ElseIf currentDay.IndexOf("Y") >= 0 Then
                    returnValue = "Y"
                Else
                    LogEvent("Warning [GetCurDayFlag]: Entry=[" & currentDay & "] in file=[" & POSCurDayFile & "] is not valid", EventLogEntryType.Warning)
                End If
            Else
                LogEvent("Warning [GetCurDayFlag]: File=[" & POSCurDayFile & "] is empty", EventLogEntryType.Warning)
            End If
        Catch ex As Exception
            LogEvent("Error [GetCurDayFlag]: Failed to read CurDay flag - Exception: " & ex.Message, EventLogEntryType.Error)
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' The path is quoted so that spaces survive Shell. Without blocking, Shell returns the started
    ''' process ID, so zero means the script did not start. With blocking and no timeout it returns
    ''' zero after the script ends, so zero is not treated as a failure then.
    ''' </summary>
    Private Function RunScript(ByVal Script As String) As Boolean
        Dim rtn As Boolean = True
        Try
            If Not String.IsNullOrEmpty(Script) Then
                LogEvent("COMPRIS - Running script=[" & Script & "]")
                If Shell("""" & Script & """", AppWinStyle.MinimizedNoFocus, LiveLinkConfiguration.ComprisActiveScriptBlockingEnabled) = 0 AndAlso Not LiveLinkConfiguration.ComprisActiveScriptBlockingEnabled Then
                    LogEvent("Error: [COMPRIS] - Script failed to run=[" & Script & "]", EventLogEntryType.Error)
                    rtn = False
                End If
            End If
        Catch ex As Exception
            rtn = False
            LogEvent("Exception: [COMPRIS] - Failed to run script=[" & Script & "] - " & ex.Message, EventLogEntryType.Error)
        End Try
        Return rtn
    End Function

#End Region

    ''' <summary>
    ''' The COM call fills Results, and EOD counts as sent if any element is zero. Nothing gives
    ''' Failure, no zero element gives NoResponse, and any exception, such as CInt on a non-numeric
    ''' element, gives Exception. The pre script's result is ignored, and the post script and the
    ''' reset to N run only on success.
    ''' </summary>
    Public Function SendClose(ByRef Results() As Object) As ComprisStatusEOD
        Dim Success As Boolean = False
        Dim returnVal As ComprisStatusEOD = ComprisStatusEOD.Success
        Try

            LogEvent("COMPRIS - Sending EOD")

            'Run the script before EOD
            RunScript(EODPreScript)

            ' Send EOD
            POSTerminal2.CloseStoreByKeyId(Results, MEKeySystemIdEOD)

            If Not (Results Is Nothing) Then
                For Each x As Object In Results
                    ' One zero among many nonzero responses is enough for success.
                    If CInt(x) = 0 Then Success = True
                Next
                If Success = True Then
                    LogEvent("COMPRIS - Successfully Sent EOD")

                    'Run the script after EOD
                    RunScript(EODPostScript)

                    ' Update CurDay
                    UpdateCurDay("N")
                Else
                    LogEvent("COMPRIS - Got no successful responses to sent EOD", EventLogEntryType.Error)
                    returnVal = ComprisStatusEOD.NoResponse
                End If
            Else
                LogEvent("COMPRIS - Failed to send close to POS", EventLogEntryType.Error)
                returnVal = ComprisStatusEOD.Failure
            End If

        Catch ex As Exception
            LogEvent("Exception:[SendClose] - " & ex.ToString, EventLogEntryType.Error)
            returnVal = ComprisStatusEOD.Exception
        End Try

        Return returnVal
    End Function


    ''' <summary>
    ''' Refuses to send when the CurDay flag is Y. Otherwise SetCurDay runs before the open is sent,
    ''' so the file holds today's date with N even if the send then fails. Only a zero response
    ''' flips it to Y, and the returned status follows the same rules as SendClose.
    ''' </summary>
    Public Function SendOpen(ByRef Results() As Object) As ComprisStatusSOD

        Dim Success As Boolean = False
        Dim BUSDayLong As Long
        Dim BUSDay As Date = Date.Now

        Dim returnVal As ComprisStatusSOD = ComprisStatusSOD.Success

        Try

            'Check the CurDay file to see if the day is still set as open.
            If GetCurDayFlag() = "Y" Then
                LogEvent("COMPRIS - Can not send SOD. Day is still set as open in [" & POSCurDayFile & "]", EventLogEntryType.Warning)
                returnVal = ComprisStatusSOD.DayAlreadyOpen
            Else

                LogEvent("COMPRIS - Sending SOD")

                SetCurDay()

                ' Same MMddyy numeric form as CheckOpen, taken from the time SendOpen was called.
                BUSDayLong = CLng(Format(BUSDay.Month, "00") & Format(BUSDay.Day, "00") & Right(BUSDay.Year, 2))

                'Run the script before SOD
                RunScript(SODPreScript)

                ' Send SOD
                POSTerminal2.OpenStoreByKeyId(CInt(BUSDayLong), Results, MEKeySystemIdSOD)

                If Not (Results Is Nothing) Then
                    For Each x As Object In Results
                        If CInt(x) = 0 Then Success = True
                    Next
                    If Success = True Then
                        LogEvent("COMPRIS - Successfully Sent SOD")

                        'Run the script after SOD
                        RunScript(SODPostScript)

                        ' Update CurDay
                        UpdateCurDay("Y")
                    Else
                        LogEvent("COMPRIS - Got no successful responses to sent SOD", EventLogEntryType.Error)
                        returnVal = ComprisStatusSOD.NoResponse
                    End If
                Else
                    LogEvent("COMPRIS - Failed to send open to POS", EventLogEntryType.Error)
                    returnVal = ComprisStatusSOD.Failure
                End If
            End If

        Catch ex As Exception
            LogEvent("Exception:[SendOpen] - " & ex.ToString, EventLogEntryType.Error)
            returnVal = ComprisStatusSOD.Exception
        End Try

        Return returnVal
    End Function

    ''' <summary>
    ''' The body is empty, so this always returns False.
    ''' </summary>
    Public Function UpdateCashier() As Boolean
        'Nothing currently this is unique to Radiant
    End Function

End Class
