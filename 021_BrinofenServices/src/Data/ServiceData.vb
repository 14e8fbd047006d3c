Imports System.Data.SqlClient
Imports Brinofen.Common.Domain

Namespace Global.Brinofen.Data

''' <summary>
''' Audit trail: one row per audited event.
''' </summary>
Public Module AuditData

    Public Function qryRENVATECAudit_Insert(ByVal auditItem As EntityBase, ByVal hasChildren As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Integer
        ' The parameters are copied into a new List because RemoveAll and Add are needed before
        ' the call.
        Dim parameters As New List(Of SqlParameter)(DataUtility.ItemParameters(auditItem.Items))
        parameters.RemoveAll(Function(p) p.ParameterName = "@HasChildren")
        parameters.Add(DataUtility.Parameter("@HasChildren", hasChildren))
        ' ToArray turns the list back into the parameter array that ExecuteNonQuery takes. Its
        ' result is returned unchanged.
        Return DataUtility.ExecuteNonQuery("qryRENVATECAudit_Insert", transaction, 0, parameters.ToArray())
    End Function

    ''' <summary>
    ''' All nine values are typed Object and map onto named parameters in declared order. Swapping
    ''' two arguments at a call site still compiles but writes the wrong columns, so keep each
    ''' caller's order matched to this signature.
    ''' </summary>
    Public Function qryRENVATECAuditLog_Insert(ByVal auditDateTime As Object, ByVal auditType As Object, ByVal title As Object, ByVal auditNote As Object, ByVal auditQuantity As Object, ByVal auditValue As Object, ByVal userName As Object, ByVal fullName As Object, ByVal entity As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECAuditLog_Insert", transaction, 0, DataUtility.Parameter("@AuditDateTime", auditDateTime), DataUtility.Parameter("@AuditType", auditType), DataUtility.Parameter("@Title", title), DataUtility.Parameter("@AuditNote", auditNote), DataUtility.Parameter("@AuditQuantity", auditQuantity), DataUtility.Parameter("@AuditValue", auditValue), DataUtility.Parameter("@UserName", userName), DataUtility.Parameter("@FullName", fullName), DataUtility.Parameter("@Entity", entity))
    End Function

End Module

''' <summary>
''' Settings kept per entity: banking, cash-up, currency and trading day rules.
''' </summary>
Public Module SettingsData

    Public Function qryRENVATECBankingSettings_ListByEntityID_Reader(ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECBankingSettings_ListByEntityID", transaction, DataUtility.Parameter("@EntityID", entityID))
    End Function

    Public Function qryRENVATECCashUpSettings_GetByEntityID_Reader(ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECCashUpSettings_GetByEntityID", transaction, DataUtility.Parameter("@EntityID", entityID))
    End Function

    Public Function qryRENVATECCurrency_GetByEntityID_Reader(ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECCurrency_GetByEntityID", transaction, DataUtility.Parameter("@EntityID", entityID))
    End Function

    Public Function qryMMSMXDayRules_GetByEntityID_Reader(ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryMMSMXDayRules_GetByEntityID", transaction, DataUtility.Parameter("@EntityID", entityID))
    End Function

    ''' <summary>
    ''' Sends no parameters. Run it and the qryRENVATECSystem_Insert calls that follow in one
    ''' transaction, so a failed insert can be rolled back together with the delete instead of
    ''' leaving the rows removed.
    ''' </summary>
    Public Function qryRENVATECSystem_DeleteAll(Optional ByVal transaction As SqlTransaction = Nothing) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECSystem_DeleteAll", transaction, 0)
    End Function

    ''' <summary>
    ''' Parameters come straight from system.Items via ItemParameters. Unlike the audit insert, no
    ''' parameter is replaced.
    ''' </summary>
    Public Function qryRENVATECSystem_Insert(ByVal system As EntityBase, Optional ByVal transaction As SqlTransaction = Nothing) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECSystem_Insert", transaction, 0, DataUtility.ItemParameters(system.Items))
    End Function

    ''' <summary>
    ''' Sends no parameters. Results land in the table named tableName ("table0" unless given) of
    ''' dataSet; the last two FillDataSet arguments are a timeout of 0 and fillPrimaryKey False.
    ''' </summary>
    Public Function qryRENVATECTimeZoneOffset_ListEntityTimeZones(Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECTimeZoneOffset_ListEntityTimeZones", tableName, dataSet, transaction, 0, False)
    End Function

End Module

''' <summary>
''' Users' groups and the tasks the groups grant.
''' </summary>
Partial Public Module GroupData

    Public Function qryRENVATECGroupUser_GetTasksByUserID_Reader(ByVal userID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECGroupUser_GetTasksByUserID", transaction, DataUtility.Parameter("@UserID", userID))
    End Function

End Module

''' <summary>
''' POS days and shifts numbered through the take-a-number counters, and commands queued for a
''' store's POS.
''' </summary>
Public Module POSSessionData

    Public Function qryRENVATECTakeANumber_GetNextNumber_Scalar(ByVal entityID As Object, ByVal numberType As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Object
        Return DataUtility.ExecuteScalar("qryRENVATECTakeANumber_GetNextNumber", transaction, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@NumberType", numberType))
    End Function

    ''' <summary>
    ''' Differs from GetNextNumber only in the procedure it calls. Pass the same transaction as the
    ''' write that uses the number, so both commit or roll back together.
    ''' </summary>
    Public Function qryRENVATECTakeANumber_UpdateAndTakeANumber_Scalar(ByVal entityID As Object, ByVal numberType As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Object
        Return DataUtility.ExecuteScalar("qryRENVATECTakeANumber_UpdateAndTakeANumber", transaction, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@NumberType", numberType))
    End Function

    Public Function qryRENVATECPOSDay_GetByCurrentDay(ByVal entityID As Object, ByVal dayNumber As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECPOSDay_GetByCurrentDay", tableName, dataSet, transaction, 0, False, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@DayNumber", dayNumber))
    End Function

    Public Function qryRENVATECPOSShift_GetPreviousShiftByCashierForCurrentDay(ByVal entityID As Object, ByVal clerkName As Object, ByVal clerkID As Object, ByVal dayNumber As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECPOSShift_GetPreviousShiftByCashierForCurrentDay", tableName, dataSet, transaction, 0, False, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@ClerkName", clerkName), DataUtility.Parameter("@ClerkID", clerkID), DataUtility.Parameter("@DayNumber", dayNumber))
    End Function

    ''' <summary>
    ''' posShiftID is passed ByRef: its current value seeds the output parameter, and after the
    ''' insert ReadOutput copies the database's value back into it. The read must follow
    ''' ExecuteNonQuery. If the call throws, ReadOutput is never reached and posShiftID keeps the
    ''' caller's value.
    ''' </summary>
    Public Function qryRENVATECPOSShift_Insert(ByVal posType As Object, ByVal entityID As Object, ByVal registerID As Object, ByVal clerkID As Object, ByVal clerkName As Object, ByVal openDate As Object, ByVal closeDate As Object, ByVal dayNumber As Object, ByVal shiftNumber As Object, ByRef posShiftID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Integer
        Dim posShiftIDParameter As SqlParameter = DataUtility.OutputParameter("@POSShiftID", posShiftID)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryRENVATECPOSShift_Insert", transaction, 0, DataUtility.Parameter("@POSType", posType), DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@RegisterID", registerID), DataUtility.Parameter("@ClerkID", clerkID), DataUtility.Parameter("@ClerkName", clerkName), DataUtility.Parameter("@OpenDate", openDate), DataUtility.Parameter("@CloseDate", closeDate), DataUtility.Parameter("@DayNumber", dayNumber), DataUtility.Parameter("@ShiftNumber", shiftNumber), posShiftIDParameter)
        DataUtility.ReadOutput(posShiftIDParameter, posShiftID)
        ' Returns ExecuteNonQuery's result, not the new id; the id comes back only through
        ' posShiftID.
        Return executed
    End Function

    ''' <summary>
    ''' Keyed by entity and command type; the reader is returned open for the caller to dispose.
    ''' </summary>
    Public Function qryRENVATECPosCommand_GetLast_Reader(ByVal entityID As Object, ByVal commandType As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECPosCommand_GetLast", transaction, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@CommandType", commandType))
    End Function

    ''' <summary>
    ''' Sends four values positionally as named parameters. There is no output id, so the caller
    ''' gets only ExecuteNonQuery's result.
    ''' </summary>
    Public Function qryRENVATECPosCommand_Insert(ByVal entityID As Object, ByVal commandType As Object, ByVal commandData As Object, ByVal status As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECPosCommand_Insert", transaction, 0, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@CommandType", commandType), DataUtility.Parameter("@CommandData", commandData), DataUtility.Parameter("@Status", status))
    End Function

End Module

Partial Public Module TransactionCashCountData

    ''' <summary>
    ''' Insert and Update (next) take the same five values in the same order; only the procedure
    ''' differs, so the caller chooses between them.
    ''' </summary>
    Public Function qryRENVATECTransactionCashCountDetail_Insert(ByVal transactionCashCountID As Object, ByVal denominationCode As Object, ByVal loose As Object, ByVal rolls As Object, ByVal total As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECTransactionCashCountDetail_Insert", transaction, 0, DataUtility.Parameter("@TransactionCashCountID", transactionCashCountID), DataUtility.Parameter("@DenominationCode", denominationCode), DataUtility.Parameter("@Loose", loose), DataUtility.Parameter("@Rolls", rolls), DataUtility.Parameter("@Total", total))
    End Function

    Public Function qryRENVATECTransactionCashCountDetail_Update(ByVal transactionCashCountID As Object, ByVal denominationCode As Object, ByVal loose As Object, ByVal rolls As Object, ByVal total As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECTransactionCashCountDetail_Update", transaction, 0, DataUtility.Parameter("@TransactionCashCountID", transactionCashCountID), DataUtility.Parameter("@DenominationCode", denominationCode), DataUtility.Parameter("@Loose", loose), DataUtility.Parameter("@Rolls", rolls), DataUtility.Parameter("@Total", total))
    End Function

End Module

Partial Public Module MxDayData

    Public Function qryMMSMXDayShift_DeleteByDayID(ByVal mXDayID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Integer
        Return DataUtility.ExecuteNonQuery("qryMMSMXDayShift_DeleteByDayID", transaction, 0, DataUtility.Parameter("@MXDayID", mXDayID))
    End Function

End Module

End Namespace
