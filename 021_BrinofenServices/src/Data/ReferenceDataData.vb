Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module ReferenceDataData

    ''' <summary>
    ''' No member of this module takes a transaction argument, and each passes Nothing where the
    ''' other data modules pass the caller's SqlTransaction, so these reads never join a transaction
    ''' the caller has open. The reader is returned open and is IDisposable; wrap it in Using so it
    ''' is closed once its rows have been read.
    ''' </summary>
    Public Function qryMSSReference_GetLoyaltySchemes_Reader() As IDataReader
        ' This is the one procedure here with the qryMSS prefix; every other member calls a
        ' qryRENVATEC procedure, so a search by that prefix alone will miss it.
        Return DataUtility.ExecuteReader("qryMSSReference_GetLoyaltySchemes", Nothing)
    End Function

    ''' <summary>
    ''' Nothing is cached in this module: each call goes to the database again and reruns the
    ''' procedure, so a caller that needs the list several times should keep its own copy of the
    ''' rows.
    ''' </summary>
    Public Function qryRENVATECReference_GetAbsenceReason_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetAbsenceReason", Nothing)
    End Function

    ''' <summary>
    ''' The procedure name is a literal string. Renaming this method leaves the database call
    ''' unchanged, and renaming the procedure means editing this string by hand.
    ''' </summary>
    Public Function qryRENVATECReference_GetAccountSystem_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetAccountSystem", Nothing)
    End Function

    Public Function qryRENVATECReference_GetActionItem_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetActionItem", Nothing)
    End Function

    Public Function qryRENVATECReference_GetAdjustmentReason_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetAdjustmentReason", Nothing)
    End Function

    ''' <summary>
    ''' The reader is forward-only. To walk the brand rows a second time, copy them while reading or
    ''' call again, which reruns the procedure.
    ''' </summary>
    Public Function qryRENVATECReference_GetAllBrands_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetAllBrands", Nothing)
    End Function

    ''' <summary>
    ''' No argument is sent, so nothing the caller holds can narrow the language rows from here; any
    ''' selection is made inside the procedure.
    ''' </summary>
    Public Function qryRENVATECReference_GetAllLanguages_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetAllLanguages", Nothing)
    End Function

    Public Function qryRENVATECReference_GetAssetAge_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetAssetAge", Nothing)
    End Function

    Public Function qryRENVATECReference_GetAssetCategories_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetAssetCategories", Nothing)
    End Function

    ''' <summary>
    ''' The literal must name a stored procedure that exists in the target database. A mismatch only
    ''' shows up when the call runs, not when the code compiles.
    ''' </summary>
    Public Function qryRENVATECReference_GetAssetDepreciationCategories_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetAssetDepreciationCategories", Nothing)
    End Function

    Public Function qryRENVATECReference_GetAssetFaultTypes_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetAssetFaultTypes", Nothing)
    End Function

    Public Function qryRENVATECReference_GetAssetRepairTypes_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetAssetRepairTypes", Nothing)
    End Function

    Public Function qryRENVATECReference_GetAssetStatus_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetAssetStatus", Nothing)
    End Function

    ''' <summary>
    ''' The asset work-order readers share the no-argument form. To add a filter, add a parameter
    ''' here and to the procedure, as GetLabourZoneType does below.
    ''' </summary>
    Public Function qryRENVATECReference_GetAssetWorkOrderClassification_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetAssetWorkOrderClassification", Nothing)
    End Function

    Public Function qryRENVATECReference_GetAssetWorkOrderPaymentDelayReasons_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetAssetWorkOrderPaymentDelayReasons", Nothing)
    End Function

    Public Function qryRENVATECReference_GetBankAccount_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetBankAccount", Nothing)
    End Function

    Public Function qryRENVATECReference_GetBreakSalesItems_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetBreakSalesItems", Nothing)
    End Function

    Public Function qryRENVATECReference_GetCalendar_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetCalendar", Nothing)
    End Function

    ''' <summary>
    ''' The three CheckedList readers run separate procedures, and nothing here relates their result
    ''' sets. Any link between category and sub-category rows is left to the caller.
    ''' </summary>
    Public Function qryRENVATECReference_GetCheckedListCorrectiveAction_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetCheckedListCorrectiveAction", Nothing)
    End Function

    Public Function qryRENVATECReference_GetCheckedListDetailCategory_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetCheckedListDetailCategory", Nothing)
    End Function

    Public Function qryRENVATECReference_GetCheckedListDetailSubCategory_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetCheckedListDetailSubCategory", Nothing)
    End Function

    Public Function qryRENVATECReference_GetClassCode_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetClassCode", Nothing)
    End Function

    Public Function qryRENVATECReference_GetContactType_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetContactType", Nothing)
    End Function

    ''' <summary>
    ''' As with every member here, the result is whatever DataUtility.ExecuteReader produces. It is
    ''' passed straight through, with no wrapping and no check on the columns returned.
    ''' </summary>
    Public Function qryRENVATECReference_GetControlInfo_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetControlInfo", Nothing)
    End Function

    Public Function qryRENVATECReference_GetCourse_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetCourse", Nothing)
    End Function

    Public Function qryRENVATECReference_GetCurrency_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetCurrency", Nothing)
    End Function

    Public Function qryRENVATECReference_GetDataImportTasks_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetDataImportTasks", Nothing)
    End Function

    Public Function qryRENVATECReference_GetDaySegments_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetDaySegments", Nothing)
    End Function

    Public Function qryRENVATECReference_GetEditedPunchReason_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetEditedPunchReason", Nothing)
    End Function

    Public Function qryRENVATECReference_GetEmployeeClassification_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetEmployeeClassification", Nothing)
    End Function

    Public Function qryRENVATECReference_GetEmployeeTransferCode_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetEmployeeTransferCode", Nothing)
    End Function

    ''' <summary>
    ''' GetEntityStates and GetEntity (next) are separate procedures. Keep the two literals distinct
    ''' when editing either one.
    ''' </summary>
    Public Function qryRENVATECReference_GetEntityStates_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetEntityStates", Nothing)
    End Function

    Public Function qryRENVATECReference_GetEntity_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetEntity", Nothing)
    End Function

    ''' <summary>
    ''' GetFeeApplyObject, GetFeeType and GetFee each call their own procedure; the similar names
    ''' map one to one onto distinct procedure strings.
    ''' </summary>
    Public Function qryRENVATECReference_GetFeeApplyObject_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetFeeApplyObject", Nothing)
    End Function

    Public Function qryRENVATECReference_GetFeeType_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetFeeType", Nothing)
    End Function

    Public Function qryRENVATECReference_GetFee_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetFee", Nothing)
    End Function

    Public Function qryRENVATECReference_GetForecastingRules_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetForecastingRules", Nothing)
    End Function

    Public Function qryRENVATECReference_GetImportSources_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetImportSources", Nothing)
    End Function

    ''' <summary>
    ''' GetItemClass, GetItemGroup, GetItemRoyaltyGroup, GetItemSalesCategory and GetItem each name
    ''' a different procedure. None of them takes an item key, so each returns whatever its
    ''' procedure selects, with no filter from here.
    ''' </summary>
    Public Function qryRENVATECReference_GetItemClass_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetItemClass", Nothing)
    End Function

    Public Function qryRENVATECReference_GetItemGroup_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetItemGroup", Nothing)
    End Function

    Public Function qryRENVATECReference_GetItemRoyaltyGroup_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetItemRoyaltyGroup", Nothing)
    End Function

    Public Function qryRENVATECReference_GetItemSalesCategory_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetItemSalesCategory", Nothing)
    End Function

    Public Function qryRENVATECReference_GetItem_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetItem", Nothing)
    End Function

    Public Function qryRENVATECReference_GetJob_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetJob", Nothing)
    End Function

    ''' <summary>
    ''' The four Labour readers from here down take no argument. GetLabourZoneType is the one Labour
    ''' reader that needs a value.
    ''' </summary>
    Public Function qryRENVATECReference_GetLabourAgeCategory_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetLabourAgeCategory", Nothing)
    End Function

    Public Function qryRENVATECReference_GetLabourEmployee_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetLabourEmployee", Nothing)
    End Function

    Public Function qryRENVATECReference_GetLabourJobType_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetLabourJobType", Nothing)
    End Function

    Public Function qryRENVATECReference_GetLabourPayType_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetLabourPayType", Nothing)
    End Function

    Public Function qryRENVATECReference_GetLabourZoneType_Reader(ByVal zoneType As Object) As IDataReader
        ' Nothing still fills the transaction slot, so the parameter follows as the third
        ' argument. This matches the order used elsewhere: procedure name, then transaction, then
        ' parameters.
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetLabourZoneType", Nothing, DataUtility.Parameter("@ZoneType", zoneType))
    End Function

    Public Function qryRENVATECReference_GetLocalisation_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetLocalisation", Nothing)
    End Function

    Public Function qryRENVATECReference_GetManufacturer_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetManufacturer", Nothing)
    End Function

    Public Function qryRENVATECReference_GetMonitorAlarmStatus_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetMonitorAlarmStatus", Nothing)
    End Function

    ''' <summary>
    ''' GetMpConfigType and GetMpcTime (next) differ by a few letters but run separate procedures.
    ''' </summary>
    Public Function qryRENVATECReference_GetMpConfigType_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetMpConfigType", Nothing)
    End Function

    Public Function qryRENVATECReference_GetMpcTime_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetMpcTime", Nothing)
    End Function

    ''' <summary>
    ''' GetNumberRangeType and GetNumberRange (next) are distinct calls with distinct procedure
    ''' strings.
    ''' </summary>
    Public Function qryRENVATECReference_GetNumberRangeType_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetNumberRangeType", Nothing)
    End Function

    Public Function qryRENVATECReference_GetNumberRange_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetNumberRange", Nothing)
    End Function

    Public Function qryRENVATECReference_GetOrderCategory_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetOrderCategory", Nothing)
    End Function

    ''' <summary>
    ''' GetOrderCategory and GetOrderClass each return their own list. Neither is filtered by the
    ''' other here.
    ''' </summary>
    Public Function qryRENVATECReference_GetOrderClass_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetOrderClass", Nothing)
    End Function

    Public Function qryRENVATECReference_GetPettyCashType_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetPettyCashType", Nothing)
    End Function

    ''' <summary>
    ''' The two Preparation readers run separate procedures with the same no-argument call shape.
    ''' </summary>
    Public Function qryRENVATECReference_GetPreparationGroup_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetPreparationGroup", Nothing)
    End Function

    Public Function qryRENVATECReference_GetPreparationThawGroup_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetPreparationThawGroup", Nothing)
    End Function

    ''' <summary>
    ''' The two PriceTemplate channel readers, for delivery and order channels, run separate
    ''' procedures.
    ''' </summary>
    Public Function qryRENVATECReference_GetPriceTemplateDeliveryChannels_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetPriceTemplateDeliveryChannels", Nothing)
    End Function

    Public Function qryRENVATECReference_GetPriceTemplateOrderChannels_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetPriceTemplateOrderChannels", Nothing)
    End Function

    Public Function qryRENVATECReference_GetReportTiming_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetReportTiming", Nothing)
    End Function

    Public Function qryRENVATECReference_GetRewardScheme_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetRewardScheme", Nothing)
    End Function

    ''' <summary>
    ''' GetSalesItemBreakType, GetSalesItemGroup and GetSalesItemType are separate procedures from
    ''' GetBreakSalesItems further up, despite the shared words.
    ''' </summary>
    Public Function qryRENVATECReference_GetSalesItemBreakType_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetSalesItemBreakType", Nothing)
    End Function

    Public Function qryRENVATECReference_GetSalesItemGroup_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetSalesItemGroup", Nothing)
    End Function

    Public Function qryRENVATECReference_GetSalesItemType_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetSalesItemType", Nothing)
    End Function

    Public Function qryRENVATECReference_GetSkin_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetSkin", Nothing)
    End Function

    Public Function qryRENVATECReference_GetStocktakeGroup_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetStocktakeGroup", Nothing)
    End Function

    ''' <summary>
    ''' GetTaxCode and GetTaxType (next) are separate procedures. Each is read without a key.
    ''' </summary>
    Public Function qryRENVATECReference_GetTaxCode_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetTaxCode", Nothing)
    End Function

    Public Function qryRENVATECReference_GetTaxType_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetTaxType", Nothing)
    End Function

    Public Function qryRENVATECReference_GetTestMarket_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetTestMarket", Nothing)
    End Function

    Public Function qryRENVATECReference_GetTrafficCounter_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetTrafficCounter", Nothing)
    End Function

    Public Function qryRENVATECReference_GetTrainingQualification_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetTrainingQualification", Nothing)
    End Function

    Public Function qryRENVATECReference_GetUnitOfMeasure_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetUnitOfMeasure", Nothing)
    End Function

    ''' <summary>
    ''' No user or entity argument is sent, so the rows returned depend only on the procedure and
    ''' the database state.
    ''' </summary>
    Public Function qryRENVATECReference_GetUsers_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetUsers", Nothing)
    End Function

    ''' <summary>
    ''' To add a new reference list, copy this one-line pattern with its own procedure name and keep
    ''' the _Reader suffix. The suffix does not appear in the procedure string.
    ''' </summary>
    Public Function qryRENVATECReference_GetVendor_Reader() As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECReference_GetVendor", Nothing)
    End Function

End Module

End Namespace
