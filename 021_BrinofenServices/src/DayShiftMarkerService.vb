' Keeps an entity's trading days, day shifts, markers and cashier or register shifts in the
' database in line with its day rule. Markers are stored first, and each insert is given a minimum
' spacing in minutes. Day rows are then derived from those markers, either by
' RebuildDaysAndDayShifts or by MaintainDays and the Create...Day helpers, which all end in
' InsertDay. The methods that change several rows open one transaction, hand it to every helper,
' and commit or roll back once at the end. Errors go to the Enterprise Library "Service Policy",
' which decides whether to rethrow; when it does not, callers get the method's default value.
Imports System.Xml
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling
Imports Brinofen.Data
Imports Brinofen.Data.DataUtility
Imports Brinofen.Data.MxDayData
Imports RENVATEC.Utilities
Imports Brinofen.BusinessObjects
Imports Brinofen.BusinessObjects.MxDayRule.CalendarDayRuleType
Imports Brinofen.BusinessObjects.MxDayRule
Imports Brinofen.BusinessObjects.MxShift

''' <summary>
''' DayShiftMarkerService
''' </summary>
Partial Public Class DayShiftMarkerService


#Region " Class Constants "
  ''' <summary>
  ''' missingMarkerDescription
  ''' </summary>
  Const missingMarkerDescription As String = "AutoMarker"
  Const missingMarkerSearchExtraDays As Short = 2
  ''' <summary>
  ''' Define the datetime format for DayShiftMarker management
  ''' </summary>
  Private Const FullDateTimeFormat As String = "yyyy/MM/dd HH:mm:ss"
  ''' <summary>
  ''' Define the minimum exclusion range in minutes to allow between markers
  ''' </summary>
  Private Const ExclusionRange As Integer = 60

#End Region

#Region " Public Methods "

  ''' <summary>
  ''' Fills in any days missing since the last day marker, then generates markers ahead up to
  ''' rule.DaysInAdvance, and finally rebuilds days and day shifts over the whole span, all in one
  ''' read-committed transaction. Example: if the last marker was three days ago, the While loop
  ''' generates two days ago and yesterday, and the For loop starts on today's date.
  ''' </summary>
  Public Shared Sub PregenerateDays(ByVal entityid As Long)
    ' get last valid day based on DayShiftMarker
    Dim lastMarkerDate As DateTime = GetLastDayMarkerDateByEntityID(entityid)

    ' startDate stays DateTime.MinValue when the entity has no markers yet, and that value is what
    ' selects the Else branch below.
    Dim startDate As DateTime = lastMarkerDate

    ' get rule for the specified entity
    Dim rule As MxDayRule = MXDayRulesService.GetRuleByEntityID(entityid)

    ' generate future days up to days in advance from rule
    Dim futureDate As DateTime = DateAdd(DateInterval.Day, rule.DaysInAdvance, Now)

    Dim transaction As SqlClient.SqlTransaction = Brinofen.Data.DataUtility.BeginTransaction("", IsolationLevel.ReadCommitted)
    ' Stepping one day forward keeps the day of the last existing marker from being generated a
    ' second time.
    If lastMarkerDate <> DateTime.MinValue Then
      ' begin the day regeneration from the next day
      startDate = startDate.AddDays(1)
    End If
    Try
      Dim position As Date = startDate
      ' Each missing day up to but not including today is generated. position leaves the loop on
      ' today's date, still carrying the last marker's time of day; GenerateSingleTradingDay
      ' replaces that time with the rule's start time.
      If startDate <> Date.MinValue Then
        ' Check markers from the day after the last valid one up to today
        Do While position.Date < Now.Date
          ' generate the past day
          GenerateSingleTradingDay(position, rule, transaction)
          position = position.AddDays(1)
        Loop
      Else
        ' With no earlier markers, future generation starts from the current moment; only its date
        ' matters, because GenerateSingleTradingDay resets the time.
        position = Now
      End If

      ' At most DaysInAdvance days are generated, starting at position, and the futureDate guard
      ' stops early when markers already reach into the future. Example: with markers up to five
      ' days ahead and DaysInAdvance 7, position starts six days ahead, so day six is generated
      ' and day seven only if its time of day is not later than now. If DaysInAdvance is zero or
      ' negative, no future day is made.
      For i As Integer = 0 To rule.DaysInAdvance - 1
        'ensure not already past preset
        If position > futureDate Then Exit For
        ' generate a future day
        GenerateSingleTradingDay(position, rule, transaction)
        ' After the loop, position is the day after the last generated day, and it becomes the end
        ' of the rebuild range.
        position = position.AddDays(1)
      Next

      If lastMarkerDate = DateTime.MinValue Then
        ' DateTime.MinValue lies below the SQL Server datetime range, so the SQL minimum constant
        ' is passed as the rebuild start instead.
        lastMarkerDate = MxConstants.SQL_MINDATETIME
      End If

      ' The rebuild runs from the last marker that existed before this call to just past the
      ' newest generated marker, so the new markers and the old one before them become days in the
      ' same transaction.
      RebuildDaysAndDayShifts(entityid, lastMarkerDate, position, transaction)
      CommitTransaction(transaction)
    Catch ex As Exception
      ' Every marker generated in this call is rolled back. HandleException returns True when the
      ' policy asks for a rethrow, and the bare Throw keeps the original stack trace.
      RollbackTransaction(transaction)
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
  End Sub

  Public Shared Sub RebuildDaysAndShiftsForEntity(ByVal entityid As Long, ByVal startDate As Date, ByVal endDate As Date)
    ' Serializable isolation keeps other transactions from inserting rows into the ranges this
    ' rebuild reads until it commits.
    Dim transaction As SqlClient.SqlTransaction = Brinofen.Data.DataUtility.BeginTransaction("", IsolationLevel.Serializable)
    Try
      RebuildDaysAndDayShifts(entityid, startDate, endDate, transaction)
      CommitTransaction(transaction)
    Catch ex As Exception
      RollbackTransaction(transaction)
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Routes XML requests to the read or the replace path. An unknown operation, or an exception
  ''' raised in either handler, is turned into an error response instead of reaching the caller.
  ''' </summary>
  Public Shared Function ProcessDayShiftMarkerRequest(ByVal request As MarkerRequestDocument) As MarkerResponseDocument
    Dim response As MarkerResponseDocument
    Try
      Select Case request.Operation
        Case MarkerRequestDocument.OperationType.GetData
          response = GetData(request)
        Case MarkerRequestDocument.OperationType.UpdateData
          response = UpdateData(request)
        Case Else
          response = MarkerResponseDocument.SimpleError("Invalid operation")
      End Select
    Catch ex As Exception
      response = MarkerResponseDocument.SimpleError(ex.Message)
    End Try
    Return response
  End Function

  ''' <summary>
  ''' Inserts one marker, rebuilds what it affects and returns the marker's ID. Day open and close
  ''' markers rebuild days with the marker time as both range start and end. Shift and shift-end
  ''' markers leave the day rows alone and rebuild only the day shifts of each day that
  ''' ListDaysByTime returns for the marker time.
  ''' </summary>
  Public Shared Function AddDayShiftMarker(ByVal dayShiftMarker As MxDayShiftMarker, Optional ByVal OverrideMarkerType As Boolean = True) As Long
    Dim transaction As SqlClient.SqlTransaction = Brinofen.Data.DataUtility.BeginTransaction("", IsolationLevel.ReadCommitted)
    Try
      Dim rule As MxDayRule = MXDayRulesService.GetRuleByEntityID(dayShiftMarker.EntityID)
      'Checking from 'ui' we force to set 3 -> 4 and 0 -> 5 just to preserve markers integrity - FOR LONDON AUDIT EVENTs
      If OverrideMarkerType AndAlso (rule.Type = MxDayRule.RuleType.FromPOS) Then
        ' For entities whose rule type is FromPOS, and when OverrideMarkerType is True, DayOpen
        ' and DayClose are replaced by the numeric types 4 and 5 before storage. The caller's
        ' object is changed in place, and other types and rule types pass through unchanged.
        If (dayShiftMarker.MarkerType = MxDayShiftMarker.MxMarkerType.DayOpen) Then
          dayShiftMarker.MarkerType = 4
        ElseIf (dayShiftMarker.MarkerType = MxDayShiftMarker.MxMarkerType.DayClose) Then
          dayShiftMarker.MarkerType = 5
        End If
      End If

      ' The ID is read back from the marker after the insert. InsertDayShiftMarker skips a marker
      ' whose time equals the SQL minimum, and no rebuild runs while the ID is not positive.
      InsertDayShiftMarker(dayShiftMarker, ExclusionRange, transaction)
      If dayShiftMarker.MXDayShiftMarkerID > 0 Then
        ' The type is tested after the remapping above, so the branch taken depends on the type
        ' actually stored.
        If dayShiftMarker.MarkerType = MxDayShiftMarker.MxMarkerType.DayOpen OrElse dayShiftMarker.MarkerType = MxDayShiftMarker.MxMarkerType.DayClose Then
          RebuildDaysAndDayShifts(dayShiftMarker.EntityID, dayShiftMarker.MarkerDateTime, dayShiftMarker.MarkerDateTime, transaction)
        ElseIf dayShiftMarker.MarkerType = MxDayShiftMarker.MxMarkerType.DayShift OrElse dayShiftMarker.MarkerType = MxDayShiftMarker.MxMarkerType.DayShiftEnd Then
          Dim dList As MxDayList = ListDaysByTime(dayShiftMarker.EntityID, dayShiftMarker.MarkerDateTime, transaction)
          For Each day As MxDay In dList
            RebuildDayShiftsForOneDay(day, rule, transaction)
          Next
        End If
      End If
      CommitTransaction(transaction)
    Catch ex As Exception
      RollbackTransaction(transaction)
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
    Return dayShiftMarker.MXDayShiftMarkerID
  End Function

#Region " -- Shift Data -- "

  ''' <summary>
  ''' Opens a cashier shift with shift number 0, empty title, description and source, both export
  ''' flags 0, and a close time of the SQL maximum. CreateRightOpenDay uses that same maximum for
  ''' open-ended days. The new ID comes back from the data call, or stays 0 if the policy swallows
  ''' an error.
  ''' </summary>
  Public Shared Function OpenCashierShift(ByVal entityId As Long, ByVal clerkId As Integer, ByVal clerkName As String, ByVal registerId As Integer, shiftOpen As DateTime, Optional transaction As SqlClient.SqlTransaction = Nothing) As Long
    Dim mXShiftID As Long = 0
    Try
      Brinofen.Data.MXShiftData.qryMMSMXShift_Insert(entityId, MxShift.MxShiftType.CashierShift, 0, shiftOpen, MxConstants.SQL_MAXDATETIME, String.Empty, String.Empty, 0, 0, String.Empty, String.Empty, registerId, clerkId, clerkName, mXShiftID, transaction)
    Catch ex As Exception
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
    Return mXShiftID
  End Function

  ''' <summary>
  ''' Closes the shift that matches entity, clerk and register at shiftClose. The returned ID is
  ''' whatever the data call writes into mXShiftID, otherwise 0.
  ''' </summary>
  Public Shared Function CloseCashierShift(ByVal entityId As Long, ByVal clerkId As Integer, ByVal clerkName As String, ByVal registerId As Integer, shiftClose As DateTime, Optional transaction As SqlClient.SqlTransaction = Nothing) As Long
    Dim mXShiftID As Long = 0
    Try
      Brinofen.Data.MXShiftData.qryMMSMXShift_Close(entityId, clerkId, clerkName, registerId, shiftClose, mXShiftID, transaction)
    Catch ex As Exception
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
    Return mXShiftID
  End Function

  ''' <summary>
  ''' Works like CloseCashierShift but without a register. numberOfOpenShifts is passed ByRef
  ''' straight to the data call, so its value afterwards is whatever that call set.
  ''' </summary>
  Public Shared Function CloseEarliestCashierShift(ByVal entityId As Long, ByVal clerkId As Integer, ByVal clerkName As String, ByVal shiftClose As DateTime, ByRef numberOfOpenShifts As Integer, Optional transaction As SqlClient.SqlTransaction = Nothing) As Long
    Dim mXShiftID As Long = 0
    Try
      Brinofen.Data.MXShiftData.qryMMSMXShift_CloseEarliestOpenShift(entityId, clerkId, clerkName, shiftClose, mXShiftID, numberOfOpenShifts, transaction)
    Catch ex As Exception
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
    Return mXShiftID
  End Function

  ''' <summary>
  ''' Returns the data call's result, or -1 when an exception is swallowed, so callers can tell a
  ''' failure from a result of 0.
  ''' </summary>
  Public Shared Function UpdateShiftClose(ByVal mXShiftID As Long, shiftClose As DateTime, Optional transaction As SqlClient.SqlTransaction = Nothing) As Integer
    Dim res As Integer = -1
    Try
      res = Brinofen.Data.MXShiftData.qryMMSMXShift_UpdateShiftClose(mXShiftID, shiftClose, transaction)
    Catch ex As Exception
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
    Return res
  End Function

  ''' <summary>
  ''' Deletes the clerk's open cashier shifts between dayOpen and dayClose, keeping the same -1
  ''' convention for swallowed errors.
  ''' </summary>
  Public Shared Function DeleteCashierOpenShifts(ByVal entityID As Long, ByVal dayOpen As DateTime, ByVal dayClose As DateTime, ByVal clerkID As Integer, ByVal clerkName As String, Optional transaction As SqlClient.SqlTransaction = Nothing) As Integer
    Dim res As Integer = -1
    Try
      res = Brinofen.Data.MXShiftData.qryMMSMXShift_DeleteCashierOpenShifts(entityID, dayOpen, dayClose, clerkID, clerkName, transaction)
    Catch ex As Exception
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
    Return res
  End Function

  Public Shared Function InsertClose(ByVal entityID As Long, ByVal registerID As Integer, ByVal clerkID As Integer, clerkName As String, shiftClose As DateTime, shiftType As MxShift.MxShiftType,
                                      title As String, description As String, source As String, Optional transaction As SqlClient.SqlTransaction = Nothing) As Long
    Dim mxShiftID As Long

    ' Cashier closes get shift number 0. Any other type is logged as a warning and returns 0
    ' without touching the database, so 0 can mean that case or a swallowed error.
    Select Case shiftType
      Case MxShift.MxShiftType.CashierShift
        mxShiftID = InsertCashierClose(entityID, registerID, clerkID, clerkName, shiftClose, 0, title, description, source, transaction)
      Case MxShift.MxShiftType.RegisterShift
        mxShiftID = InsertRegisterClose(entityID, registerID, clerkID, clerkName, shiftClose, title, description, source, transaction)
      Case Else
        MxLogger.LogWarning(MxLogger.LogCategory.Master_Data, MxLogger.EventId.OperationWarning, 0, "MX Shift Close", Nothing, "Invalid close type:[{0}:{1}]", shiftType, shiftType.ToString)
        mxShiftID = 0
    End Select
    Return mxShiftID
  End Function

  ''' <summary>
  ''' Records a close for a cashier shift with the caller's shift number. mXShiftID stays 0 unless
  ''' the data call writes it.
  ''' </summary>
  Public Shared Function InsertCashierClose(ByVal entityID As Long, ByVal registerID As Integer, ByVal clerkID As Integer, clerkName As String, shiftClose As DateTime,
                                             shiftnumber As Long, title As String, description As String, source As String,
                                             Optional transaction As SqlClient.SqlTransaction = Nothing) As Long
    Dim mXShiftID As Long = 0
    Try
      Brinofen.Data.MXShiftData.qryMMSMXShift_InsertCashierClose(entityID, registerID, clerkID, clerkName, shiftClose, MxShift.MxShiftType.CashierShift, shiftnumber, title, description, source, mXShiftID, transaction)
    Catch ex As Exception
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
    Return mXShiftID
  End Function
  Public Shared Function InsertCashierCloseOverMultipleDays(ByVal entityID As Long, ByVal registerID As Integer, ByVal clerkID As Integer, clerkName As String, shiftClose As DateTime, title As String,
                                                            description As String, source As String, daySpan As Integer,
                                                            Optional transaction As SqlClient.SqlTransaction = Nothing) As Long
    Dim mXShiftID As Long = 0
    Try
      ' daySpan is passed through to the data call together with the cashier shift type.
      Brinofen.Data.MXShiftData.qryMMSMXShift_InsertCashierCloseOverMultipleDays(entityID, registerID, clerkID, clerkName, shiftClose, MxShift.MxShiftType.CashierShift, title, description, source, daySpan, mXShiftID, transaction)
    Catch ex As Exception
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
    Return mXShiftID
  End Function

  Public Shared Function InsertRegisterClose(ByVal entityID As Long, ByVal registerID As Integer, ByVal clerkID As Integer, clerkName As String, shiftClose As DateTime, title As String,
                                              description As String, source As String,
                                              Optional transaction As SqlClient.SqlTransaction = Nothing) As Long
    Dim mXShiftID As Long = 0
    Try
      ' Same pattern as the cashier close, but stored with the RegisterShift type.
      Brinofen.Data.MXShiftData.qryMMSMXShift_InsertRegisterClose(entityID, registerID, clerkID, clerkName, shiftClose, MxShift.MxShiftType.RegisterShift, title, description, source, mXShiftID, transaction)
    Catch ex As Exception
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
    Return mXShiftID
  End Function


  ''' <summary>
  ''' Returns Nothing when the reader has no row or when an error is swallowed. The Using block
  ''' disposes the reader before the shift is returned.
  ''' </summary>
  Public Shared Function GetByShiftID(ByVal mxShiftID As Long, Optional transaction As SqlClient.SqlTransaction = Nothing) As MxShift
    Dim shift As MxShift = Nothing
    Try
      Using rdr As IDataReader = MXShiftData.qryMMSMXShift_GetByShiftID_Reader(mxShiftID, transaction)
        If rdr.Read Then
          shift = New MxShift(rdr, True)
        End If
      End Using
    Catch ex As Exception
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
    Return shift
  End Function

  Public Shared Function ListOpenCashierShifts(ByVal entityID As Long, ByVal openDate As DateTime, ByVal closeDate As DateTime, Optional transaction As SqlClient.SqlTransaction = Nothing) As MxShiftList
    Dim openShifts As MxShiftList = Nothing
    Try
      ' Only cashier shifts are listed. The result is Nothing if the policy swallows an error.
      Using rdr As IDataReader = MXShiftData.qryMMSMXShift_ListOpenShiftsForDay_Reader(entityID, openDate, closeDate, MxShift.MxShiftType.CashierShift, transaction)
        openShifts = New MxShiftList(rdr)
      End Using
    Catch ex As Exception
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
    Return openShifts
  End Function
  Public Shared Function CountOpenShiftByUserId(ByVal entityID As Long, ByVal openDate As DateTime, ByVal closeDate As DateTime, userID As Long, Optional transaction As SqlClient.SqlTransaction = Nothing) As Integer
    Dim count As Integer = 0
    Try
      ' The count is restricted to cashier shifts and stays 0 when an error is swallowed.
      count = MXShiftData.qryMMSMXShift_CountOpenShiftByUserId_Scalar(entityID, openDate, closeDate, MxShift.MxShiftType.CashierShift, userID, transaction)
    Catch ex As Exception
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
    Return count
  End Function


#End Region

#End Region

#Region " Private Methods "

  ''' <summary>
  ''' Returns DateTime.MinValue when the query sets no date or an error is swallowed, and
  ''' PregenerateDays reads that value as "no markers yet".
  ''' </summary>
  Private Shared Function GetLastDayMarkerDateByEntityID(ByVal entityID As Long) As DateTime
    Dim markerDate As DateTime = DateTime.MinValue
    Try
      qryMMSMXDayShiftMarker_GetLastDayMarkerDate(entityID, markerDate)
    Catch ex As Exception
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
    Return markerDate
  End Function

  ''' <summary>
  ''' Generates a single day based on the day and the rule.
  ''' </summary>
  Private Shared Sub GenerateSingleTradingDay(day As Date, rule As MxDayRule, transaction As SqlClient.SqlTransaction)

    ' Keeps the date and replaces the time with the rule's start hour and minute, with seconds at
    ' zero. For example, 14:37 with a 06:00 start becomes 06:00 on the same date. The marker gets
    ' ID 0, the rule's marker type, DATETIME_NULL as its POS calendar day, and the same
    ' ExclusionRange as every other insert here.
    day = New Date(day.Year, day.Month, day.Day, rule.StartTime.Hour, rule.StartTime.Minute, 0)
    InsertDayShiftMarker(New MxDayShiftMarker(0, rule.MarkerType(), rule.EntityID, String.Empty, day, MxConstants.DATETIME_NULL, "Auto Generated", 0), ExclusionRange, transaction)

  End Sub

  Private Shared Function GetData(ByVal request As MarkerRequestDocument) As MarkerResponseDocument
    Dim response As MarkerResponseDocument
    Dim entityId As Long
    Dim calendarDay As Date
    ' A bad selection produces an error response without any database access.
    If Not ExtractSelection(request, entityId, calendarDay) Then
      response = MarkerResponseDocument.SimpleError("Error in selection arguments")
    Else
      response = GetData(entityId, calendarDay)
    End If
    Return response
  End Function

  Private Shared Function UpdateData(ByVal request As MarkerRequestDocument) As MarkerResponseDocument
    Dim response As MarkerResponseDocument
    Dim entityId As Long
    Dim calendarDay As Date
    If Not ExtractSelection(request, entityId, calendarDay) Then
      response = MarkerResponseDocument.SimpleError("Error in selection arguments")
    ElseIf (request.GetArgument("markers") Is Nothing) OrElse (request.GetArgument("shifts") Is Nothing) Then
      response = MarkerResponseDocument.SimpleError("Missing markers or shifts")
    Else
      UpdateData(entityId, calendarDay, request.GetArgument("markers").ChildNodes, request.GetArgument("shifts").ChildNodes)
      response = GetData(entityId, calendarDay)
    End If
    Return response
  End Function

  ''' <summary>
  ''' Returns True only when the selection node has EntityId and BusinessDate attributes that parse
  ''' as a Long and a date. XML attribute names are case-sensitive, and the date is parsed with the
  ''' current culture. The ByRef outputs can be partly written when False is returned.
  ''' </summary>
  Private Shared Function ExtractSelection(ByVal request As MarkerRequestDocument, ByRef entityId As Long,
                                           ByRef calendarDay As Date) As Boolean
    Dim selectionNode As XmlNode = request.GetArgument("selection")
    If (selectionNode Is Nothing) OrElse
       (selectionNode.Attributes("EntityId") Is Nothing) OrElse
       (selectionNode.Attributes("BusinessDate") Is Nothing) Then
      Return False
    ElseIf (Not Long.TryParse(selectionNode.Attributes("EntityId").Value, entityId)) OrElse
    (Not DateTime.TryParse(selectionNode.Attributes("BusinessDate").Value, calendarDay)) Then
      Return False
    Else
      Return True
    End If
  End Function

  ''' <summary>
  ''' Replaces one business day's data. The period found for calendarDay is cleared, the client's
  ''' markers are inserted, and days are rebuilt from one day before to one day after the period so
  ''' the neighbouring days reconnect with the new markers. Shifts in the period are then deleted
  ''' and replaced by the client's shifts. Markers must be stored before the rebuild because days
  ''' are derived from them.
  ''' </summary>
  Private Shared Sub UpdateData(ByVal entityId As Long, ByVal calendarDay As Date,
                                ByVal markerNodes As XmlNodeList, ByVal shiftNodes As XmlNodeList)
    Dim transaction As SqlClient.SqlTransaction = Brinofen.Data.DataUtility.BeginTransaction("", IsolationLevel.ReadCommitted)
    Try
      Dim startDate As DateTime = DateTime.MinValue
      Dim endDate As DateTime = DateTime.MaxValue
      ' The call is used only for its ByRef outputs, the period's opening and closing times, and
      ' it is given no transaction.
      ListDaysByCalendarDay(entityId, calendarDay, startDate, endDate)
      DeleteDayShiftInfo(entityId, startDate, endDate, transaction)
      For Each markerNode As XmlNode In markerNodes
        ' PosCalendarDay is reset to DATE_NULL on each incoming marker, so a value sent by the
        ' client is never stored.
        InsertDayShiftMarker(New MxDayShiftMarker(markerNode) With {.PosCalendarDay = MxConstants.DATE_NULL}, ExclusionRange, transaction)
      Next
      RebuildDaysAndDayShifts(entityId, startDate.AddDays(-1), endDate.AddDays(1), transaction)
      DeleteShiftsByDateRange(entityId, startDate, endDate, transaction)
      For Each shiftNode As XmlNode In shiftNodes
        InsertShift(New MxShift(shiftNode), transaction)
      Next
      CommitTransaction(transaction)
    Catch ex As Exception
      RollbackTransaction(transaction)
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Builds the response in the sections selection, days, dayShifts, markers and shifts. Listing
  ''' the days for calendarDate also sets startDate and endDate, and those bounds select the day
  ''' shifts, markers and shifts, so every section covers the same period. An error sets Success to
  ''' False with the message instead of throwing.
  ''' </summary>
  Private Shared Function GetData(ByVal entityID As Long, ByVal calendarDate As Date) As MarkerResponseDocument
    Dim response As New MarkerResponseDocument
    Try
      Dim selNode As XmlNode = response.AddReturn("selection")
      selNode.Attributes.Append(XmlUtilities.CreateAttribute(response, "EntityID", entityID.ToString))
      ' FullDateTimeFormat is combined with InvariantCulture so "/" is written literally; under
      ' another culture the custom "/" would become that culture's date separator.
      selNode.Attributes.Append(XmlUtilities.CreateAttribute(response, "BusinessDate", calendarDate.ToString(FullDateTimeFormat, Globalization.CultureInfo.InvariantCulture)))
      Dim startDate As DateTime = DateTime.MinValue
      Dim endDate As DateTime = DateTime.MaxValue
      Dim dayList As MxDayList = ListDaysByCalendarDay(entityID, calendarDate, startDate, endDate)
      Dim daysNode As XmlNode = response.AddReturn("days")
      ' If the day list is Nothing after a swallowed error, iterating it raises
      ' NullReferenceException, which the Catch below turns into Success False.
      For Each day As MxDay In dayList
        Dim dayNode As XmlNode = day.ToXmlNode(response, "day", FullDateTimeFormat)
        daysNode.AppendChild(dayNode)
      Next
      Dim dayShiftList As MxDayShiftList = ListDayShiftsByEntityDates(entityID, startDate, endDate)
      ' StartDate and EndDate are appended only here because the bounds are filled in by
      ' ListDaysByCalendarDay above.
      selNode.Attributes.Append(XmlUtilities.CreateAttribute(response, "StartDate", startDate.ToString(FullDateTimeFormat, Globalization.CultureInfo.InvariantCulture)))
      selNode.Attributes.Append(XmlUtilities.CreateAttribute(response, "EndDate", endDate.ToString(FullDateTimeFormat, Globalization.CultureInfo.InvariantCulture)))
      Dim dayShiftsNode As XmlNode = response.AddReturn("dayShifts")
      For Each dayShift As MxDayShift In dayShiftList
        Dim dayShiftNode As XmlNode = dayShift.ToXmlNode(response, "dayShift", FullDateTimeFormat)
        dayShiftsNode.AppendChild(dayShiftNode)
      Next
      Dim markerList As MxDayShiftMarkerList = ListdayShiftMarkersByEntityDates(entityID, startDate, endDate)
      Dim markersNode As XmlNode = response.AddReturn("markers")
      For Each marker As MxDayShiftMarker In markerList
        Dim markerNode As XmlNode = marker.ToXmlNode(response, "dayShiftMarker", FullDateTimeFormat)
        markersNode.AppendChild(markerNode)
      Next
      Dim shiftList As MxShiftList = ListShiftsByEntityDates(entityID, startDate, endDate, Nothing)
      Dim shiftsNode As XmlNode = response.AddReturn("shifts")
      For Each shift As MxShift In shiftList
        Dim shiftNode As XmlNode = shift.ToXmlNode(response, "shift", FullDateTimeFormat)
        shiftsNode.AppendChild(shiftNode)
      Next
      response.Success = True
    Catch ex As Exception
      response.Success = False
      response.Message = ex.Message
    End Try
    Return response
  End Function

  Private Shared Sub DeleteDayShiftInfo(ByVal entityId As Long, ByVal startDate As Date,
                                        ByVal endDate As Date, ByVal transaction As SqlClient.SqlTransaction)
    ' Forwards the entity and range to the data call that clears days and shifts, inside the
    ' caller's transaction.
    qryMMSMXDayShiftMarker_DeleteDaysAndShiftsByDateRange(entityId, startDate, endDate, transaction)
  End Sub

  ''' <summary>
  ''' Markers at the SQL minimum are skipped. CByte raises OverflowException for a marker type
  ''' outside 0 to 255. When a property such as MXDayShiftMarkerID is passed to a ByRef parameter,
  ''' VB copies the value back after the call, which is how an ID written by the insert reaches the
  ''' marker.
  ''' </summary>
  Private Shared Sub InsertDayShiftMarker(ByVal dayShiftMarker As MxDayShiftMarker, ByVal exclusionRange As Integer,
                                          ByVal transaction As SqlClient.SqlTransaction)
    With dayShiftMarker
      ' Make sure that the markerdatetime is valid.  Just to be safe.
      If .MarkerDateTime <> MxConstants.SQL_MINDATETIME Then
        qryMMSMXDayShiftMarker_Insert(CByte(.MarkerType), .EntityID,
                                  .Description, .MarkerDateTime, .PosCalendarDay, .Source, .RegisterID,
                                  exclusionRange, .MXDayShiftMarkerID, transaction)
      End If
    End With
  End Sub

  Private Shared Sub DeleteShiftsByDateRange(ByVal entityId As Long, ByVal startDate As Date,
                                             ByVal endDate As Date, ByVal transaction As SqlClient.SqlTransaction)
    ' Removes the entity's shifts in the range inside the caller's transaction, so a rollback
    ' restores them.
    Brinofen.Data.MXShiftData.qryMMSMXShift_DeleteByDateRange(entityId, startDate, endDate, transaction)
  End Sub

  Private Shared Sub InsertShift(ByVal shift As MxShift, ByVal transaction As SqlClient.SqlTransaction)
    With shift
      ' Copies every field of the incoming shift, and MXShiftID is passed the same way as the
      ' marker ID above.
      Brinofen.Data.MXShiftData.qryMMSMXShift_Insert(.EntityID, .ShiftType, .ShiftNumber,
                               .ShiftOpen, .ShiftClose, .Title, .Description,
                               .ExportComplete, .AccountsExportComplete,
                               .Source, .AuthorisedBy, .RegisterID,
                               .ClerkID, .ClerkName,
                               .MXShiftID, transaction)
    End With
  End Sub

  Private Shared Sub InsertDayShift(ByVal dayShiftMarker As MxDayShift, ByVal transaction As SqlClient.SqlTransaction)
    With dayShiftMarker
      ' Same field copy for a day shift, which is tied to its day through MXDayID.
      qryMMSMXDayShift_Insert(.MXDayID, .ShiftType, .ShiftNumber,
                               .ShiftOpen, .ShiftClose, .Title, .Description,
                               .ExportComplete, .AccountsExportComplete,
                               .Source, .AuthorisedBy, .RegisterID,
                               .ClerkID, .ClerkName,
                              .MXDayShiftID, transaction)
    End With
  End Sub

  Private Shared Function ListDaysByCalendarDay(ByVal entityID As Long, ByVal calendarDay As DateTime,
                                                ByRef periodOpen As Date, ByRef periodClose As Date) As MxDayList
    Dim dayList As MxDayList = Nothing
    Try
      ' periodOpen and periodClose are passed ByRef to the query so the period bounds come back to
      ' the caller. The result is Nothing when the policy swallows an error.
      Dim ds As DataSet = qryMMSMXDay_ListByCalendarDay(entityID, calendarDay, periodOpen, periodClose, "table0", Nothing, Nothing)
      dayList = New MxDayList(ds.Tables(0))
    Catch ex As Exception
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
    Return dayList
  End Function

  Private Shared Function ListDaysByRange(ByVal entityID As Long, ByVal startDate As DateTime, ByVal endDate As Date,
                                          ByVal transaction As SqlClient.SqlTransaction) As MxDayList
    Dim dayList As MxDayList = Nothing
    Try
      ' Runs inside the caller's transaction, so rows written earlier in it are visible.
      Dim ds As DataSet = qryMMSMXDay_ListByEntityDates(entityID, startDate, endDate, "MxDays", Nothing, transaction)
      dayList = New MxDayList(ds.Tables(0))
    Catch ex As Exception
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
    Return dayList
  End Function

  Private Shared Function ListDaysByTime(ByVal entityID As Long, ByVal time As DateTime,
                                          ByVal transaction As SqlClient.SqlTransaction) As MxDayList
    Dim dayList As MxDayList = Nothing
    Try
      ' Lists the entity's days for one point in time, inside the transaction; AddDayShiftMarker
      ' rebuilds the day shifts of each day returned.
      Dim ds As DataSet = qryMMSMXDay_ListByEntityAndTime(entityID, time, "MxDays", Nothing, transaction)
      dayList = New MxDayList(ds.Tables(0))
    Catch ex As Exception
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
    Return dayList
  End Function

  Private Shared Function GetDayShiftTitle(ByVal shiftNames As String(), ByVal index As Integer,
                                           ByVal markerTitle As String) As String
    ' A non-empty marker title wins; otherwise index is a zero-based position in shiftNames. Past
    ' the end, the index itself is used: with two names and index 2 the result is "Shift 2".
    ' shiftNames must not be Nothing when no title is given.
    If Not String.IsNullOrEmpty(markerTitle) Then
      Return markerTitle
    ElseIf index < shiftNames.Length Then
      Return shiftNames(index)
    Else
      Return String.Format("Shift {0}", index)

    End If
  End Function

  Private Shared Function GetDayTitle(ByVal day As Date, ByVal defaultTitle As String) As String
    ' "dddd" gives the full weekday name in the current culture, for example Monday in English.
    ' InsertDay relies on this whenever its title is empty, which is the case for every day made
    ' by CreateDay.
    If Not String.IsNullOrEmpty(defaultTitle) Then
      Return defaultTitle
    Else
      Return day.ToString("dddd")

    End If
  End Function

  Private Shared Function ListDayShiftsByEntityDates(ByVal entityID As Long, ByVal startTime As DateTime,
                                                     ByVal endTime As DateTime) As MxDayShiftList
    Dim dayShiftList As MxDayShiftList = Nothing
    Try
      ' Reads without a transaction, so it only sees committed rows or rows on the data layer's
      ' own connection.
      Using rdr As IDataReader = qryMMSMXDayShift_ListByEntityDates_Reader(entityID, startTime, endTime)
        dayShiftList = New MxDayShiftList(rdr, True)
      End Using
    Catch ex As Exception
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
    Return dayShiftList
  End Function

  Public Shared Function ListShiftsByEntityDates(ByVal entityID As Long, ByVal startTime As DateTime,
                                                 ByVal endTime As DateTime, Optional transaction As SqlClient.SqlTransaction = Nothing) As MxShiftList
    Dim shiftList As MxShiftList = Nothing
    Try
      ' The transaction is optional, and GetData passes Nothing.
      Using rdr As IDataReader = MXShiftData.qryMMSMXShift_ListByEntityDates_Reader(entityID, startTime, endTime, transaction)
        shiftList = New MxShiftList(rdr)
      End Using
    Catch ex As Exception
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
    Return shiftList
  End Function

  Private Shared Function ListdayShiftMarkersByEntityDates(ByVal entityID As Long, ByVal startTime As DateTime,
                                                           ByVal endTime As DateTime) As MxDayShiftMarkerList
    Dim shiftMarkerList As MxDayShiftMarkerList = Nothing
    Try
      ' Lists all markers of the entity between the bounds, without a transaction.
      Using rdr As IDataReader = qryMMSMXDayShiftMarker_ListByEntityDates_Reader(entityID, startTime, endTime)
        shiftMarkerList = New MxDayShiftMarkerList(rdr, True)
      End Using
    Catch ex As Exception
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
    Return shiftMarkerList
  End Function

  ''' <summary>
  ''' Ensure that the row needed to establish the day is available.
  ''' </summary>
  Private Shared Function MaintainDays(ByVal entityId As Long, ByVal markerDate As Date, ByVal rule As MxDayRule,
                                       ByVal transaction As SqlClient.SqlTransaction) As List(Of Long)

    ' Derives the day rows around one marker time from the first row of the query. That row can
    ' hold a lower, a mid and an upper marker, each with its POS calendar day. The method returns
    ' the IDs of the days it inserted. All eight combinations of present and missing markers are
    ' handled: a missing lower one gives a day open to the left, a missing upper one a day open to
    ' the right, and none at all a single fully open day. Each closed day ends at the marker where
    ' the next day starts.
    Dim dayIds As New List(Of Long)
    Dim ds As DataSet = qryMMSMXDayShiftMarker_SelectDayMarkersByEntityTime(entityId, markerDate, rule.MarkerType,
                                                                            "tbMarkers", Nothing, transaction)

    With New MarkerRange(ServicesUtility.GetFirstRow(ds))

      If (Not .LowerBoundExists And Not .MidBoundExists And Not .UpperBoundExists) Then
        ' we will add no markers. we will only create an open day
        dayIds.Add(CreateOpenDay(transaction, entityId))
      ElseIf (Not .LowerBoundExists And Not .MidBoundExists And .UpperBoundExists) Then
        ' no markers. we add a left open day
        dayIds.Add(CreateLeftOpenDay(transaction, entityId, .UpperMarker, rule, .UpperPosCalendarDay))
      ElseIf (Not .LowerBoundExists And .MidBoundExists And Not .UpperBoundExists) Then
        ' add a left open day and a right open day
        dayIds.Add(CreateLeftOpenDay(transaction, entityId, .MidMarker, rule, .MidPosCalendarDay))
        dayIds.Add(CreateRightOpenDay(transaction, entityId, .MidMarker, rule, .MidPosCalendarDay))

      ElseIf (Not .LowerBoundExists And .MidBoundExists And .UpperBoundExists) Then
        ' we know that everything after UpperBound should be pre-done
        dayIds.Add(CreateLeftOpenDay(transaction, entityId, .MidMarker, rule, .MidPosCalendarDay))
        ' A closed day takes its POS calendar day from the marker that ends it; the same holds at
        ' every CreateDay call below except the special case in the next branch.
        dayIds.Add(CreateDay(transaction, entityId, .MidMarker, .UpperMarker, .UpperPosCalendarDay, rule))

      ElseIf (.LowerBoundExists And Not .MidBoundExists And Not .UpperBoundExists) Then
        dayIds.Add(CreateRightOpenDay(transaction, entityId, .LowerMarker, rule, .LowerPosCalendarDay))

      ElseIf (.LowerBoundExists And Not .MidBoundExists And .UpperBoundExists) Then
        dayIds.Add(CreateDay(transaction, entityId, .LowerMarker, .UpperMarker, .UpperPosCalendarDay, rule))

      ElseIf (.LowerBoundExists And .MidBoundExists And Not .UpperBoundExists) Then
        ' Only for continuous StartToStart Auto rules using the extended POS calendar rule, the
        ' later day is a closed day running to the SQL maximum, dated from the mid marker and
        ' titled by weekday, and the earlier day uses the lower marker's POS day. Otherwise the
        ' earlier day uses the mid marker's POS day and the later one is a right-open day titled
        ' "open".
        If rule.Continuous = ContinuousType.StartToStart AndAlso
          rule.Type = RuleType.Auto AndAlso rule.CalendarDayRule = CalendarDayRuleType.UsePosCalendarDayExtended Then
          dayIds.Add(CreateDay(transaction, entityId, .LowerMarker, .MidMarker, .LowerPosCalendarDay, rule))
          dayIds.Add(CreateDay(transaction, entityId, .MidMarker, MxConstants.SQL_MAXDATETIME, .MidPosCalendarDay, rule))
        Else
          dayIds.Add(CreateDay(transaction, entityId, .LowerMarker, .MidMarker, .MidPosCalendarDay, rule))
          ' add the day before the right-open day
          dayIds.Add(CreateRightOpenDay(transaction, entityId, .MidMarker, rule, .MidPosCalendarDay))
        End If

      ElseIf (.LowerBoundExists And .MidBoundExists And .UpperBoundExists) Then
        ' With all three markers present, the mid marker splits the span into two closed days.
        dayIds.Add(CreateDay(transaction, entityId, .LowerMarker, .MidMarker, .MidPosCalendarDay, rule))
        dayIds.Add(CreateDay(transaction, entityId, .MidMarker, .UpperMarker, .UpperPosCalendarDay, rule))
      End If

    End With

    Return dayIds

  End Function

  ''' <summary>
  ''' The day spans the SQL minimum to the SQL maximum, is dated today and titled "open ended";
  ''' MaintainDays uses it when no marker is found.
  ''' </summary>
  Private Shared Function CreateOpenDay(ByVal transaction As SqlClient.SqlTransaction, ByVal entityId As Long) As Long
    Dim calendarDay As DateTime = DateTime.Today
    Return InsertDay(transaction, entityId, MxConstants.SQL_MINDATETIME,
                     MxConstants.SQL_MAXDATETIME, calendarDay, "open ended")
  End Function

  Private Shared Function CreateLeftOpenDay(ByVal transaction As SqlClient.SqlTransaction, ByVal entityId As Long,
                                            ByVal endTime As DateTime, ByVal rule As MxDayRule,
                                            ByVal posCalendarDay As Date,
                                            Optional ByVal title As String = "open") As Long
    ' Under UsePosCalendarDay the POS day is used, unless endTime falls before that day's
    ' midnight; then endTime's date is used, so an end at 23:00 the evening before gives that
    ' earlier date. Any other rule, the extended POS rule included, uses endTime minus 12 hours:
    ' an end at 06:00 dates the day to the previous date, an end at 20:00 to the same date.
    Dim calendarDay As DateTime
    Select Case rule.CalendarDayRule
      Case CalendarDayRuleType.UsePosCalendarDay
        Dim calDay As Date = posCalendarDay
        If endTime < calDay Then
          calendarDay = endTime.Date
        Else
          calendarDay = calDay
        End If
      Case Else
        calendarDay = endTime.AddHours(-12)
    End Select
    Return InsertDay(transaction, entityId, MxConstants.SQL_MINDATETIME, endTime, calendarDay, title)
  End Function

  Private Shared Function CreateRightOpenDay(ByVal transaction As SqlClient.SqlTransaction, ByVal entityId As Long,
                                             ByVal startTime As DateTime, ByVal rule As MxDayRule,
                                             ByVal posCalendarDay As Date,
                                             Optional ByVal title As String = "open") As Long
    ' Under UsePosCalendarDay the day after the POS day is used, unless startTime is already past
    ' that day's midnight; then startTime's date is used. Other rules add 12 hours to startTime: a
    ' start at 06:00 keeps the same date, a start at 20:00 moves to the next date.
    Dim calendarDay As DateTime
    Select Case rule.CalendarDayRule
      Case CalendarDayRuleType.UsePosCalendarDay
        Dim calDay As Date = posCalendarDay.AddDays(1)
        If startTime > calDay Then
          calendarDay = startTime.Date
        Else
          calendarDay = calDay
        End If
      Case Else
        calendarDay = startTime.AddHours(12)
    End Select
    Return InsertDay(transaction, entityId, startTime, MxConstants.SQL_MAXDATETIME, calendarDay, title)
  End Function

  Private Shared Function CreateDay(ByVal transaction As SqlClient.SqlTransaction, ByVal entityId As Long,
                                    ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal posCalendarDay As Date,
                                    rule As MxDayRule) As Long
    ' calendarDay defaults to startTime for any rule not listed. The midpoint rules cap the half
    ' span at 12 hours. For 22:00 to 06:00 the half span is 4 hours, so both biases give 02:00 on
    ' the second date. For a 36-hour span the start bias gives startTime plus 12 hours.
    Dim calendarDay As Date = startTime
    Select Case rule.CalendarDayRule
      Case CalendarDayRuleType.UseFirstDay
        calendarDay = startTime
      Case CalendarDayRuleType.UseLastDay
        calendarDay = endTime
      Case CalendarDayRuleType.UseMidPointStartBias
        Dim halfSpanHours As Double = endTime.Subtract(startTime).TotalHours / 2
        calendarDay = startTime.AddHours(Math.Min(halfSpanHours, 12))
      Case CalendarDayRuleType.UseMidPointEndBias
        Dim halfSpanHours As Double = endTime.Subtract(startTime).TotalHours / 2
        calendarDay = endTime.AddHours(-Math.Min(halfSpanHours, 12))
      Case CalendarDayRuleType.UsePosCalendarDayExtended, CalendarDayRuleType.UsePosCalendarDay
        calendarDay = posCalendarDay
    End Select

    Return InsertDay(transaction, entityId, startTime, endTime, calendarDay)
  End Function

  Private Shared Function InsertDay(transaction As SqlClient.SqlTransaction, entityId As Long,
                                    startTime As DateTime, endTime As DateTime, calendarDay As Date,
                                    Optional title As String = "") As Long
    ' The entity's existing days in the startTime to endTime range are cleared first, inside the
    ' transaction, before the new row goes in.
    qryMMSMXDay_DeleteDaysByRange(entityId, startTime, endTime, transaction)
    Dim newID As Long
    Dim dayTitle As String = GetDayTitle(calendarDay.Date, title)
    ' Only the date part of calendarDay is stored, and newID is filled by the insert call. Each
    ' inserted day also writes a SystemAdmin audit entry.
    qryMMSMXDay_Insert(entityId, startTime, endTime, calendarDay.Date, dayTitle, newID, transaction)
    Dim auditStr As String = String.Format("EntityID={0}, StartTime={1}, EndTime={2}, CalendarDay={3}", entityId, startTime, endTime, calendarDay)
    AuditService.Audit(New AuditableItem(AuditService.GetStandardAuditItem(AuditItem.AuditCategory.SystemAdmin, AuditItem.AuditEvent.TradingDaysGenerated, "Trading Days Generated / Updated", auditStr, CInt(entityId), Nothing), Nothing), False, Nothing)
    Return newID
  End Function

  Private Shared Function CloseOpenShifts(ByVal day As MxDay, ByVal transaction As SqlClient.SqlTransaction) As Integer

    Dim val As Integer = -1
    Try
      ' Passes the day's entity and ID to the update query and returns its result, or -1 when the
      ' policy swallows an error.
      val = MXShiftData.qryMMSMXShift_UpdateCloseToEndOfDay(day.EntityID, day.MXDayID, transaction)
    Catch ex As Exception
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try

    Return val
  End Function

  Public Shared Function ListMarkerTypeByEntityDates(ByVal entityID As Long, ByVal startDate As DateTime,
                                          ByVal endDate As DateTime, ByVal markerType As MxDayShiftMarker.MxMarkerType) As MxDayShiftMarkerList
    Dim dayShiftMarkerList As MxDayShiftMarkerList = Nothing
    Try
      ' Lists only markers of the given type between the dates, without a transaction, and returns
      ' Nothing when an error is swallowed.
      Using rdr As IDataReader = qryMMSMXDayShiftMarker_ListMarkerTypeByEntityDates_Reader(entityID, startDate, endDate, markerType)
        dayShiftMarkerList = New MxDayShiftMarkerList(rdr, True)
      End Using
    Catch ex As Exception
      If ExceptionPolicy.HandleException(ex, "Service Policy") Then
        Throw
      End If
    End Try
    Return dayShiftMarkerList
  End Function

#End Region

End Class
