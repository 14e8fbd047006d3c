Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module MXShiftData

    Public Function qryMMSMXShift_Close(ByVal entityId As Object, ByVal clerkId As Object, ByVal clerkName As Object, ByVal registerId As Object, ByVal shiftClose As Object, ByRef mXShiftID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        ' The output parameter is built and kept in a local before execution. This lets it sit in
        ' the call's parameter list and be read back afterwards.
        Dim mXShiftIDParameter As SqlParameter = DataUtility.OutputParameter("@MXShiftID", mXShiftID)
        ' The five inputs come first and the output comes last, matching the order of the method's
        ' arguments.
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryMMSMXShift_Close", transaction, timeout, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@ClerkId", clerkId), DataUtility.Parameter("@ClerkName", clerkName), DataUtility.Parameter("@RegisterId", registerId), DataUtility.Parameter("@ShiftClose", shiftClose), mXShiftIDParameter)
        ' This read must follow ExecuteNonQuery. An ADO.NET output parameter holds the procedure's
        ' value only after the command has run, so an earlier read would not give mXShiftID that
        ' value.
        DataUtility.ReadOutput(mXShiftIDParameter, mXShiftID)
        Return executed
    End Function

    Public Function qryMMSMXShift_CloseEarliestOpenShift(ByVal entityId As Object, ByVal clerkId As Object, ByVal clerkName As Object, ByVal shiftClose As Object, ByRef mXShiftID As Object, ByRef numberOfOpenShifts As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Dim mXShiftIDParameter As SqlParameter = DataUtility.OutputParameter("@MXShiftID", mXShiftID)
        ' Each output gets its own SqlParameter local, so both can be read independently once the
        ' call has finished.
        Dim numberOfOpenShiftsParameter As SqlParameter = DataUtility.OutputParameter("@NumberOfOpenShifts", numberOfOpenShifts)
        ' Both output parameters are appended after the four inputs in a single execution.
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryMMSMXShift_CloseEarliestOpenShift", transaction, timeout, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@ClerkId", clerkId), DataUtility.Parameter("@ClerkName", clerkName), DataUtility.Parameter("@ShiftClose", shiftClose), mXShiftIDParameter, numberOfOpenShiftsParameter)
        ' Each output is copied from its own parameter object. The two reads can come in either
        ' order, but both must follow execution.
        DataUtility.ReadOutput(mXShiftIDParameter, mXShiftID)
        DataUtility.ReadOutput(numberOfOpenShiftsParameter, numberOfOpenShifts)
        Return executed
    End Function

    ''' <summary>
    ''' Counts open shifts filtered by entity, openDate, closeDate, shift type and user. The count
    ''' arrives untyped from DataUtility.ExecuteScalar, so the caller converts it and handles a
    ''' missing value.
    ''' </summary>
    Public Function qryMMSMXShift_CountOpenShiftByUserId_Scalar(ByVal entityID As Object, ByVal openDate As Object, ByVal closeDate As Object, ByVal shiftType As Object, ByVal userID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Object
        Return DataUtility.ExecuteScalar("qryMMSMXShift_CountOpenShiftByUserId", transaction, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@OpenDate", openDate), DataUtility.Parameter("@CloseDate", closeDate), DataUtility.Parameter("@ShiftType", shiftType), DataUtility.Parameter("@UserID", userID))
    End Function

    ''' <summary>
    ''' Deletes shifts for an entity between startDate and endDate. The procedure decides whether
    ''' those bounds are inclusive. Running it in the caller's transaction lets the delete roll back
    ''' together with any follow-up writes.
    ''' </summary>
    Public Function qryMMSMXShift_DeleteByDateRange(ByVal entityId As Object, ByVal startDate As Object, ByVal endDate As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryMMSMXShift_DeleteByDateRange", transaction, timeout, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@StartDate", startDate), DataUtility.Parameter("@EndDate", endDate))
    End Function

    ''' <summary>
    ''' Deletes a cashier's open shifts for an entity between dayOpen and dayClose. The clerk is
    ''' identified by both clerkID and clerkName, so both must be supplied.
    ''' </summary>
    Public Function qryMMSMXShift_DeleteCashierOpenShifts(ByVal entityID As Object, ByVal dayOpen As Object, ByVal dayClose As Object, ByVal clerkID As Object, ByVal clerkName As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryMMSMXShift_DeleteCashierOpenShifts", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@DayOpen", dayOpen), DataUtility.Parameter("@DayClose", dayClose), DataUtility.Parameter("@ClerkID", clerkID), DataUtility.Parameter("@ClerkName", clerkName))
    End Function

    Public Function qryMMSMXShift_GetByShiftID_Reader(ByVal mxShiftID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryMMSMXShift_GetByShiftID", transaction, DataUtility.Parameter("@MxShiftID", mxShiftID))
    End Function

    Public Function qryMMSMXShift_Insert(ByVal entityId As Object, ByVal shiftType As Object, ByVal shiftNumber As Object, ByVal shiftOpen As Object, ByVal shiftClose As Object, ByVal title As Object, ByVal description As Object, ByVal exportComplete As Object, ByVal accountsExportComplete As Object, ByVal source As Object, ByVal authorisedBy As Object, ByVal registerId As Object, ByVal clerkId As Object, ByVal clerkName As Object, ByRef mXShiftID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Dim mXShiftIDParameter As SqlParameter = DataUtility.OutputParameter("@MXShiftID", mXShiftID)
        ' Inputs are bound in argument order with the output parameter last. Every value is passed
        ' as given, with no defaults applied here.
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryMMSMXShift_Insert", transaction, timeout, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@ShiftType", shiftType), DataUtility.Parameter("@ShiftNumber", shiftNumber), DataUtility.Parameter("@ShiftOpen", shiftOpen), DataUtility.Parameter("@ShiftClose", shiftClose), DataUtility.Parameter("@Title", title), DataUtility.Parameter("@Description", description), DataUtility.Parameter("@ExportComplete", exportComplete), DataUtility.Parameter("@AccountsExportComplete", accountsExportComplete), DataUtility.Parameter("@Source", source), DataUtility.Parameter("@AuthorisedBy", authorisedBy), DataUtility.Parameter("@RegisterId", registerId), DataUtility.Parameter("@ClerkId", clerkId), DataUtility.Parameter("@ClerkName", clerkName), mXShiftIDParameter)
        DataUtility.ReadOutput(mXShiftIDParameter, mXShiftID)
        Return executed
    End Function

    Public Function qryMMSMXShift_InsertCashierClose(ByVal entityID As Object, ByVal registerID As Object, ByVal clerkID As Object, ByVal clerkName As Object, ByVal shiftClose As Object, ByVal shiftType As Object, ByVal shiftnumber As Object, ByVal title As Object, ByVal description As Object, ByVal source As Object, ByRef mXShiftID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Dim mXShiftIDParameter As SqlParameter = DataUtility.OutputParameter("@MXShiftID", mXShiftID)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryMMSMXShift_InsertCashierClose", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@RegisterID", registerID), DataUtility.Parameter("@ClerkID", clerkID), DataUtility.Parameter("@ClerkName", clerkName), DataUtility.Parameter("@ShiftClose", shiftClose), DataUtility.Parameter("@ShiftType", shiftType), DataUtility.Parameter("@Shiftnumber", shiftnumber), DataUtility.Parameter("@Title", title), DataUtility.Parameter("@Description", description), DataUtility.Parameter("@Source", source), mXShiftIDParameter)
        DataUtility.ReadOutput(mXShiftIDParameter, mXShiftID)
        Return executed
    End Function

    Public Function qryMMSMXShift_InsertCashierCloseOverMultipleDays(ByVal entityID As Object, ByVal registerID As Object, ByVal clerkID As Object, ByVal clerkName As Object, ByVal shiftClose As Object, ByVal shiftType As Object, ByVal title As Object, ByVal description As Object, ByVal source As Object, ByVal daySpan As Object, ByRef mXShiftID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Dim mXShiftIDParameter As SqlParameter = DataUtility.OutputParameter("@MXShiftID", mXShiftID)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryMMSMXShift_InsertCashierCloseOverMultipleDays", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@RegisterID", registerID), DataUtility.Parameter("@ClerkID", clerkID), DataUtility.Parameter("@ClerkName", clerkName), DataUtility.Parameter("@ShiftClose", shiftClose), DataUtility.Parameter("@ShiftType", shiftType), DataUtility.Parameter("@Title", title), DataUtility.Parameter("@Description", description), DataUtility.Parameter("@Source", source), DataUtility.Parameter("@DaySpan", daySpan), mXShiftIDParameter)
        DataUtility.ReadOutput(mXShiftIDParameter, mXShiftID)
        Return executed
    End Function

    ''' <summary>
    ''' Register-close counterpart to the cashier-close methods. It takes the same inputs as
    ''' qryMMSMXShift_InsertCashierCloseOverMultipleDays, minus daySpan, and returns its ID through
    ''' the ByRef mXShiftID in the same way.
    ''' </summary>
    Public Function qryMMSMXShift_InsertRegisterClose(ByVal entityID As Object, ByVal registerID As Object, ByVal clerkID As Object, ByVal clerkName As Object, ByVal shiftClose As Object, ByVal shiftType As Object, ByVal title As Object, ByVal description As Object, ByVal source As Object, ByRef mXShiftID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Dim mXShiftIDParameter As SqlParameter = DataUtility.OutputParameter("@MXShiftID", mXShiftID)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryMMSMXShift_InsertRegisterClose", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@RegisterID", registerID), DataUtility.Parameter("@ClerkID", clerkID), DataUtility.Parameter("@ClerkName", clerkName), DataUtility.Parameter("@ShiftClose", shiftClose), DataUtility.Parameter("@ShiftType", shiftType), DataUtility.Parameter("@Title", title), DataUtility.Parameter("@Description", description), DataUtility.Parameter("@Source", source), mXShiftIDParameter)
        DataUtility.ReadOutput(mXShiftIDParameter, mXShiftID)
        Return executed
    End Function

    ''' <summary>
    ''' Lists the shifts for an entity between startTime and endTime as an unread reader that the
    ''' caller must dispose.
    ''' </summary>
    Public Function qryMMSMXShift_ListByEntityDates_Reader(ByVal entityID As Object, ByVal startTime As Object, ByVal endTime As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryMMSMXShift_ListByEntityDates", transaction, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@StartTime", startTime), DataUtility.Parameter("@EndTime", endTime))
    End Function

    ''' <summary>
    ''' Lists open shifts using the same entity, openDate, closeDate and shiftType filter as
    ''' qryMMSMXShift_CountOpenShiftByUserId, but without the user. It returns the rows as a reader
    ''' rather than a count.
    ''' </summary>
    Public Function qryMMSMXShift_ListOpenShiftsForDay_Reader(ByVal entityID As Object, ByVal openDate As Object, ByVal closeDate As Object, ByVal shiftType As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryMMSMXShift_ListOpenShiftsForDay", transaction, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@OpenDate", openDate), DataUtility.Parameter("@CloseDate", closeDate), DataUtility.Parameter("@ShiftType", shiftType))
    End Function

    ''' <summary>
    ''' Updates shift close times for an entity against the day identified by mXDayID. The Integer
    ''' returned is whatever ExecuteNonQuery reports.
    ''' </summary>
    Public Function qryMMSMXShift_UpdateCloseToEndOfDay(ByVal entityID As Object, ByVal mXDayID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryMMSMXShift_UpdateCloseToEndOfDay", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@MXDayID", mXDayID))
    End Function

    ''' <summary>
    ''' Sets the close time of a single shift, identified by mXShiftID. This is the direct form of
    ''' the ID that the close and insert methods hand back through their ByRef arguments.
    ''' </summary>
    Public Function qryMMSMXShift_UpdateShiftClose(ByVal mXShiftID As Object, ByVal shiftClose As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryMMSMXShift_UpdateShiftClose", transaction, timeout, DataUtility.Parameter("@MXShiftID", mXShiftID), DataUtility.Parameter("@ShiftClose", shiftClose))
    End Function

End Module

End Namespace
