Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module BankingFloatCountData

    Public Function qryRENVATECBankingFloatCount_Authorise(ByVal comments As Object, ByVal authorisedBy1 As Object, ByVal authorisedBy2 As Object, ByVal floatcountID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECBankingFloatCount_Authorise", transaction, timeout, DataUtility.Parameter("@Comments", comments), DataUtility.Parameter("@AuthorisedBy1", authorisedBy1), DataUtility.Parameter("@AuthorisedBy2", authorisedBy2), DataUtility.Parameter("@FloatcountID", floatcountID))
    End Function

    ''' <summary>
    ''' Reports through the ByRef count on whether the float count is authorised. Callers read
    ''' count, not the returned Integer, which is ExecuteNonQuery's result.
    ''' </summary>
    Public Function qryRENVATECBankingFloatCount_CheckIfFloatCountAuthorised(ByVal floatCountID As Object, ByRef count As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        ' Created before execution so it can be appended after @FloatCountID in the argument list.
        Dim countParameter As SqlParameter = DataUtility.OutputParameter("@Count", count)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryRENVATECBankingFloatCount_CheckIfFloatCountAuthorised", transaction, timeout, DataUtility.Parameter("@FloatCountID", floatCountID), countParameter)
        ' Read only after the call, because SqlClient fills output parameters once the command has
        ' completed.
        DataUtility.ReadOutput(countParameter, count)
        Return executed
    End Function

    Public Function qryRENVATECBankingFloatCount_Insert(ByVal entityID As Object, ByVal floatDate As Object, ByVal timeStamp As Object, ByVal float As Object, ByVal total As Object, ByVal variance As Object, ByVal floatCountRefID As Object, ByVal topSafe As Object, ByVal topSafeCountRefID As Object, ByVal bottomSafe As Object, ByVal bottomSafeCountRefID As Object, ByVal skims As Object, ByVal finalDrop As Object, ByVal comments As Object, ByVal pettyCash As Object, ByVal pettyCashAuthorisedBy As Object, ByVal authorisedBy1 As Object, ByVal authorisedBy2 As Object, ByVal authorised As Object, ByVal bankingTypeID As Object, ByRef floatCountID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        ' Goes last among the parameters, after the twenty inputs.
        Dim floatCountIDParameter As SqlParameter = DataUtility.OutputParameter("@FloatCountID", floatCountID)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryRENVATECBankingFloatCount_Insert", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@FloatDate", floatDate), DataUtility.Parameter("@TimeStamp", timeStamp), DataUtility.Parameter("@Float", float), DataUtility.Parameter("@Total", total), DataUtility.Parameter("@Variance", variance), DataUtility.Parameter("@FloatCountRefID", floatCountRefID), DataUtility.Parameter("@TopSafe", topSafe), DataUtility.Parameter("@TopSafeCountRefID", topSafeCountRefID), DataUtility.Parameter("@BottomSafe", bottomSafe), DataUtility.Parameter("@BottomSafeCountRefID", bottomSafeCountRefID), DataUtility.Parameter("@Skims", skims), DataUtility.Parameter("@FinalDrop", finalDrop), DataUtility.Parameter("@Comments", comments), DataUtility.Parameter("@PettyCash", pettyCash), DataUtility.Parameter("@PettyCashAuthorisedBy", pettyCashAuthorisedBy), DataUtility.Parameter("@AuthorisedBy1", authorisedBy1), DataUtility.Parameter("@AuthorisedBy2", authorisedBy2), DataUtility.Parameter("@Authorised", authorised), DataUtility.Parameter("@BankingTypeID", bankingTypeID), floatCountIDParameter)
        ' Follows the same order as the other output members: execute first, then read.
        DataUtility.ReadOutput(floatCountIDParameter, floatCountID)
        Return executed
    End Function

    ''' <summary>
    ''' Runs the same procedure as the _Reader member below, but returns a filled DataSet instead of
    ''' an open reader.
    ''' </summary>
    Public Function qryRENVATECBankingFloatCount_Select(ByVal entityID As Object, ByVal selectedDate As Object, ByVal bankingTypeID As Object, ByVal value4 As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECBankingFloatCount_Select", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@SelectedDate", selectedDate), DataUtility.Parameter("@BankingTypeID", bankingTypeID), DataUtility.Parameter("@Value4", value4))
    End Function

    ''' <summary>
    ''' Returns an open reader over the Select procedure for the entity, date and banking type. The
    ''' caller must dispose it, and reader members take no timeout.
    ''' </summary>
    Public Function qryRENVATECBankingFloatCount_Select_Reader(ByVal entityID As Object, ByVal selectedDate As Object, ByVal bankingTypeID As Object, ByVal create As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECBankingFloatCount_Select", transaction, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@SelectedDate", selectedDate), DataUtility.Parameter("@BankingTypeID", bankingTypeID), DataUtility.Parameter("@Create", create))
    End Function

    Public Function qryRENVATECBankingFloatCount_Update(ByVal floatCountRefID As Object, ByVal amountToCompare As Object, ByVal total As Object, ByVal variance As Object, ByVal topSafe As Object, ByVal bottomSafe As Object, ByVal topSafeCountRefID As Object, ByVal bottomSafeCountRefID As Object, ByVal pettyCash As Object, ByVal floatcountID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECBankingFloatCount_Update", transaction, timeout, DataUtility.Parameter("@FloatCountRefID", floatCountRefID), DataUtility.Parameter("@AmountToCompare", amountToCompare), DataUtility.Parameter("@Total", total), DataUtility.Parameter("@Variance", variance), DataUtility.Parameter("@TopSafe", topSafe), DataUtility.Parameter("@BottomSafe", bottomSafe), DataUtility.Parameter("@TopSafeCountRefID", topSafeCountRefID), DataUtility.Parameter("@BottomSafeCountRefID", bottomSafeCountRefID), DataUtility.Parameter("@PettyCash", pettyCash), DataUtility.Parameter("@FloatcountID", floatcountID))
    End Function

    Public Function qryRENVATECBankingTransaction_GetChangeFundBalanceByEntityDate_Reader(ByVal entityID As Object, ByVal floatDate As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECBankingTransaction_GetChangeFundBalanceByEntityDate", transaction, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@FloatDate", floatDate))
    End Function

    ''' <summary>
    ''' The entity-only version of the change-fund balance read. It returns an open reader for the
    ''' caller to dispose.
    ''' </summary>
    Public Function qryRENVATECBankingTransaction_GetChangeFundBalance_Reader(ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECBankingTransaction_GetChangeFundBalance", transaction, DataUtility.Parameter("@EntityID", entityID))
    End Function

    ''' <summary>
    ''' Removes a float count setting from an entity. The pair of ids identifies the link, the same
    ''' pair the insert below takes.
    ''' </summary>
    Public Function qryRENVATECEntityFloatCountSettings_DeleteEntityFloatCountSetting(ByVal floatCountSettingsID As Object, ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECEntityFloatCountSettings_DeleteEntityFloatCountSetting", transaction, timeout, DataUtility.Parameter("@FloatCountSettingsID", floatCountSettingsID), DataUtility.Parameter("@EntityID", entityID))
    End Function

    ''' <summary>
    ''' Links a float count setting to an entity using the same two ids the delete above takes.
    ''' </summary>
    Public Function qryRENVATECEntityFloatCountSettings_InsertEntityFloatCountSetting(ByVal floatCountSettingsID As Object, ByVal entityID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECEntityFloatCountSettings_InsertEntityFloatCountSetting", transaction, timeout, DataUtility.Parameter("@FloatCountSettingsID", floatCountSettingsID), DataUtility.Parameter("@EntityID", entityID))
    End Function

    ''' <summary>
    ''' Looks up a float count setting by its description text rather than its id, returning an open
    ''' reader.
    ''' </summary>
    Public Function qryRENVATECFloatCountSettings_GetByDescription_Reader(ByVal floatCountDescription As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECFloatCountSettings_GetByDescription", transaction, DataUtility.Parameter("@FloatCountDescription", floatCountDescription))
    End Function

    Public Function qryRENVATECFloatCountSettings_GetByID_Reader(ByVal floatCountSettingsID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECFloatCountSettings_GetByID", transaction, DataUtility.Parameter("@FloatCountSettingsID", floatCountSettingsID))
    End Function

    Public Function qryRENVATECFloatCountSettings_ListByEntityID_Reader(ByVal entityId As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECFloatCountSettings_ListByEntityID", transaction, DataUtility.Parameter("@EntityId", entityId))
    End Function

End Module

End Namespace
