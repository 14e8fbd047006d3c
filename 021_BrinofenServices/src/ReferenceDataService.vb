' Serves lookup lists of value and text pairs read from the database through ReferenceDataData
' reader methods, and caches each list per UI culture in one shared dictionary kept in
' ServiceCache. Each public getter passes a reader delegate, a ReferenceCacheKey and a translate
' flag to GetReferenceData. Under a single lock, GetReferenceData looks up "Key#culture". On a
' miss it runs the reader, builds a ReferenceDataList, optionally localises its texts through
' TranslateList, and stores the result. GetReferenceDataSource maps an enum value to its getter,
' and the text and value helpers scan a list for the first match. ClearCache drops one key's entry
' for the calling culture, so the next getter call reloads it.
Imports System.Threading
Imports System.Web.Caching
Imports Brinofen.BusinessObjects
Imports Brinofen.Data
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling

''' <summary>
''' All members are Shared, and all cache state lives in the Shared fields _cache and _cacheLock, so
''' every caller in the process sees the same cached lists.
''' </summary>
Public Class ReferenceDataService

#Region " Constructor "

#End Region ' Constructor

#Region " Public Methods "

#Region " Reference Data "

    ''' <summary>
    ''' Identifies each cached list. CacheKey formats the member name, not its number, into the
    ''' dictionary key, and TranslateList passes the same name as the translation category. Renaming
    ''' a member therefore changes both the cache slot and the translation lookup.
    ''' </summary>
    Public Enum ReferenceCacheKey
        AbsenceReason
        AccountSystem
        ActionItem
        AdjustmentReason
        BankAccount
        BreakSalesItems
        CheckedListCorrectiveAction
        CheckedListDetailCategory
        CheckedListDetailSubCategory
        ClassCode
        ContactType
        ControlInfo
        Currency
        DataImportTasks
        DaySegments
        EditedPunchReason
        EmployeeTransferCode
        Entity
        Fee
        FeeApplyObject
        FeeType
        ForecastRules
        ImportSource
        Item
        ItemClass
        ItemGroup
        ItemRoyaltyGroup
        ItemSalesCategory
        Job
        LabourAgeCategory
        LabourZoneType
        Localisation
        Manufacturer
        MonitorAlarmStatus
        ''' <summary>
        ''' EntityStates, TestMarket, Brand, the pricing channels, RewardTypes and several others
        ''' have no case in GetReferenceDataSource, so they can only be reached through their own
        ''' getters.
        ''' </summary>
        EntityStates
        TestMarket
        MpcConfigType
        MpcTime
        NumberRange
        NumberRangeType
        OrderCategory
        OrderClass
        PreparationGroup
        PreparationThawGroup
        ReportTiming
        SalesItemBreakType
        SalesItemGroup
        SalesItemType
        Skin
        StocktakeGroup
        TaxCode
        TaxType
        TrafficCounter
        UnitOfMeasure
        User
        Vendor
        Calendar
        LabourJobType
        LabourEmployee
        AssetCategory
        AssetAge
        AssetDepreciationCategory
        AssetWorkOrderClassification
        AssetFaultTypes
        AssetRepairTypes
        ''' <summary>
        ''' Brand is used by both GetAllBrands and GetBrands, so those two methods share one cached
        ''' list per culture.
        ''' </summary>
        Brand
        AssetWorkOrderPaymentDelayReasons
        PricingTemplateOrderChannel
        PricingTemplateDeliveryChannel
        ProductPropertyTemplate
        ProductTemplate
        RewardTypes
        Title
        Gender
        CustomerStatus
        CustomerMaritalStatus
        CustomerDietaryOptions
        CustomerAllergies
        RewardsScheme
        Language
        PettyCashType
        AssetStatuses
        LoyaltyScheme
        TrainingCourse
        TrainingQualification
        Course
        EmployeeClassification
        LabourPayType
    End Enum

#End Region ' Reference Data
    ''' <summary>
    ''' Clears the cache.
    ''' </summary>
    ''' <param name="key">The name.</param>
    Public Shared Sub ClearCache(ByVal key As ReferenceCacheKey)
        ' Takes the same lock as GetReferenceData, so an entry cannot be removed while another
        ' thread is checking for it or adding it.
        SyncLock _cacheLock
        ' Re-reads the dictionary from ServiceCache rather than trusting the static field, because
        ' the host cache may have expired the previous instance.
        _cache = ServiceCache.GetReferenceData("")
        ' If the dictionary has expired or was never created, nothing is cached, so there is
        ' nothing to clear.
        If (Not _cache Is Nothing) Then
            ' The key includes the current thread's UI culture. Only that culture's copy is
            ' removed; for example, clearing Currency under "fr-FR" leaves "Currency#en-GB" in
            ' place.
            Dim name As String = CacheKey(key)
            ' A missing entry is skipped silently, so clearing a key twice or clearing a key that
            ' was never loaded is harmless.
            If (_cache.ContainsKey(name)) Then
                ' Any exception from Remove is swallowed, so ClearCache never raises to its
                ' caller.
                Try
                    _cache.Remove(name)
                Catch ex As Exception
                    'do nothing
                End Try
            End If
        End If
        End SyncLock
    End Sub


    ''' <summary>
    ''' Gets the reference data text.
    ''' </summary>
    ''' <param name="referenceDataList">The reference data list.</param>
    ''' <param name="Value">The entity ID.</param>
    ''' <returns></returns>
    Public Shared Function GetReferenceDataText(ByVal referenceDataList As ReferenceDataList, ByVal value As Long) As String

        ' Linear scan of the supplied list. When several items share a value, the first in list
        ' order wins. For example, with items (1,"Cash") and (2,"Card"), a value of 2 returns
        ' "Card".
        For Each rd As ReferenceData In referenceDataList
            If (rd.Value = value) Then
                Return (rd.Text)
            End If
        Next

        ' An unmatched value gives an empty string rather than Nothing, so callers cannot tell a
        ' missing value from an item whose text is empty.
        Return String.Empty

    End Function

    ''' <summary>
    ''' Gets the reference data value.
    ''' </summary>
    ''' <param name="referenceDataList">The reference data list.</param>
    ''' <param name="text">The Text.</param>
    ''' <returns></returns>
    Public Shared Function GetReferenceDataValue(ByVal referenceDataList As ReferenceDataList, ByVal text As String, Optional ByVal ignoreCase As Boolean = False) As Long?

        ' The first item whose text matches is returned. If the list came from a getter called
        ' with translate True, its texts are already localised, so the search text must be in the
        ' caller's UI language.
        For Each rd As ReferenceData In referenceDataList
            ' String.Compare with a Boolean flag compares using the current culture. With
            ' ignoreCase True, "euro" matches a stored "EURO"; with the default False, it does
            ' not.
            If (String.Compare(rd.Text, text, ignoreCase) = 0) Then
                Return (rd.Value)
            End If
        Next

        ' Returns an empty Long? when no text matches, so callers must check HasValue before using
        ' the result.
        Return (Nothing)

    End Function
    ''' <summary>
    ''' Gets the reference data source.
    ''' </summary>
    ''' <param name="referenceKey">The key.</param>
    ''' <returns></returns>
    Public Shared Function GetReferenceDataSource(ByVal referenceKey As ReferenceCacheKey) As ReferenceDataList

        ' Stays Nothing for any key that has no case below, so callers of this method must handle
        ' a Nothing result.
        Dim result As ReferenceDataList = Nothing

        ' Dispatches to the matching getter, so the result comes from the same cache and
        ' translation path as a direct getter call.
        Select Case referenceKey

            Case ReferenceCacheKey.AbsenceReason : result = GetAbsenceReason()
            Case ReferenceCacheKey.AccountSystem : result = GetAccountSystem()
            Case ReferenceCacheKey.ActionItem : result = GetActionItem()
            Case ReferenceCacheKey.AdjustmentReason : result = GetAdjustmentReasons()
            Case ReferenceCacheKey.BankAccount : result = GetBankAccount()
            Case ReferenceCacheKey.BreakSalesItems : result = GetBreakSalesItems()
            Case ReferenceCacheKey.CheckedListCorrectiveAction : result = GetCheckedListCorrectiveAction()
            Case ReferenceCacheKey.CheckedListDetailCategory : result = GetCheckedListDetailCategory()
            Case ReferenceCacheKey.CheckedListDetailSubCategory : result = GetCheckedListDetailSubCategory()
            Case ReferenceCacheKey.ClassCode : result = GetClassCodes()
            Case ReferenceCacheKey.ContactType : result = GetContactType()
            Case ReferenceCacheKey.ControlInfo : result = GetControlInfo()
            Case ReferenceCacheKey.Currency : result = GetCurrency()
            Case ReferenceCacheKey.DataImportTasks : result = GetDataImportTasks()
            Case ReferenceCacheKey.DaySegments : result = GetDaySegments()
            Case ReferenceCacheKey.EditedPunchReason : result = GetEditedPunchReason()
            Case ReferenceCacheKey.EmployeeTransferCode : result = GetEmployeeTransferCode()
            Case ReferenceCacheKey.Entity : result = GetEntity()
            Case ReferenceCacheKey.Fee : result = GetFees()
            Case ReferenceCacheKey.FeeApplyObject : result = GetFeeApplyObjects()
            Case ReferenceCacheKey.FeeType : result = GetFeeTypes()
            Case ReferenceCacheKey.ForecastRules : result = GetForecastingRules()
            Case ReferenceCacheKey.ImportSource : result = GetImportSources()
            Case ReferenceCacheKey.Item : result = GetItem()
            Case ReferenceCacheKey.ItemClass : result = GetItemClass()
            Case ReferenceCacheKey.ItemGroup : result = GetItemGroup()
            Case ReferenceCacheKey.ItemRoyaltyGroup : result = GetItemRoyaltyGroup()
            Case ReferenceCacheKey.ItemSalesCategory : result = GetItemSalesCategory()
            Case ReferenceCacheKey.Job : result = GetJob()
            Case ReferenceCacheKey.LabourAgeCategory : result = GetLabourAgeCategory()
            Case ReferenceCacheKey.LabourZoneType : result = GetLabourZoneTypes()
            Case ReferenceCacheKey.Localisation : result = GetLocalisation()
            Case ReferenceCacheKey.Manufacturer : result = GetManufacturer()
            Case ReferenceCacheKey.MonitorAlarmStatus : result = GetMonitorAlarmStatus()
            Case ReferenceCacheKey.MpcConfigType : result = GetMpcConfigTypes()
            Case ReferenceCacheKey.MpcTime : result = GetMpcTimes()
            Case ReferenceCacheKey.NumberRange : result = GetNumberRanges()
            Case ReferenceCacheKey.NumberRangeType : result = GetNumberRangeTypes()
            Case ReferenceCacheKey.OrderCategory : result = GetOrderCategory()
            Case ReferenceCacheKey.OrderClass : result = GetOrderClass()
            Case ReferenceCacheKey.PreparationGroup : result = GetPreparationGroups()
            Case ReferenceCacheKey.PreparationThawGroup : result = GetPreparationThawGroups()
            Case ReferenceCacheKey.ReportTiming : result = GetReportTiming()
            Case ReferenceCacheKey.SalesItemBreakType : result = GetSalesItemBreakType()
            Case ReferenceCacheKey.SalesItemGroup : result = GetSalesItemGroup()
            Case ReferenceCacheKey.SalesItemType : result = GetSalesItemType()
            Case ReferenceCacheKey.Skin : result = GetSkin()
            Case ReferenceCacheKey.StocktakeGroup : result = GetStocktakeGroup()
            Case ReferenceCacheKey.TaxCode : result = GetTaxCode()
            Case ReferenceCacheKey.TaxType : result = GetTaxTypes()
            Case ReferenceCacheKey.TrafficCounter : result = GetTrafficCounters()
            Case ReferenceCacheKey.UnitOfMeasure : result = GetUnitOfMeasure()
            Case ReferenceCacheKey.User : result = GetUsers()
            Case ReferenceCacheKey.Vendor : result = GetVendor()
            Case ReferenceCacheKey.Calendar : result = GetCalendar()
            Case ReferenceCacheKey.LabourEmployee : result = GetLabourEmployees()
            Case ReferenceCacheKey.LabourJobType : result = GetLabourJobTypes()
            Case ReferenceCacheKey.AssetWorkOrderClassification : result = GetAssetWorkOrderClassification()
            Case ReferenceCacheKey.AssetFaultTypes : result = GetAssetFaultTypes()
            Case ReferenceCacheKey.AssetRepairTypes : result = GetAssetRepairTypes()
            Case ReferenceCacheKey.AssetDepreciationCategory : result = GetAssetDepreciationCategories()
            Case ReferenceCacheKey.AssetAge : result = GetAssetAge()
            Case ReferenceCacheKey.AssetCategory : result = GetAssetCategories()
            Case ReferenceCacheKey.AssetWorkOrderPaymentDelayReasons : result = GetAssetWorkOrderPaymentDelayReasons()
            Case ReferenceCacheKey.AssetStatuses : result = GetAssetStatuses()
            Case ReferenceCacheKey.LoyaltyScheme : result = GetLoyaltySchemes()
            Case ReferenceCacheKey.EmployeeClassification : result = GetEmployeeClassification()
            Case ReferenceCacheKey.LabourPayType : result = GetLabourPayTypes()

        End Select

        ' Either a cached or freshly loaded list, or Nothing for an unmapped key or a load failure
        ' that the exception policy did not rethrow.
        Return (result)

    End Function

#Region " Reference Data "


    ''' <summary>
    ''' Gets the labour pay types.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetLabourPayTypes() As ReferenceDataList

        ' The pattern for every getter below: the reader method is passed uncalled, as a delegate,
        ' so the database is hit only on a cache miss. The key selects the cache slot, and True
        ' asks for the item texts to be localised before caching.
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetLabourPayType_Reader, _
                                 ReferenceCacheKey.LabourPayType, _
                                 True))

    End Function

    ''' <summary>
    ''' Gets the employee classification.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetEmployeeClassification() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetEmployeeClassification_Reader, _
                                 ReferenceCacheKey.EmployeeClassification, _
                                 True))

    End Function

    ''' <summary>
    ''' Stored under AssetStatuses; the enum uses the plural here while the reader method uses the
    ''' singular.
    ''' </summary>
    Public Shared Function GetAssetStatuses() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetAssetStatus_Reader, _
                        ReferenceCacheKey.AssetStatuses, _
                        True))

    End Function

    ''' <summary>
    ''' Translated like the other asset lists, under the category name
    ''' AssetWorkOrderPaymentDelayReasons.
    ''' </summary>
    Public Shared Function GetAssetWorkOrderPaymentDelayReasons() As ReferenceDataList
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetAssetWorkOrderPaymentDelayReasons_Reader, _
                                ReferenceCacheKey.AssetWorkOrderPaymentDelayReasons, _
                                True))
    End Function

    ''' <summary>
    ''' Gets the Asset categories 
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetAssetCategories() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetAssetCategories_Reader, _
                        ReferenceCacheKey.AssetCategory, _
                        True))

    End Function

    ''' <summary>
    ''' Gets the Asset age
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetAssetAge() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetAssetAge_Reader, _
                        ReferenceCacheKey.AssetAge, _
                        True))
    End Function

    ''' <summary>
    ''' Gets the Asset Depreciation Categories
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetAssetDepreciationCategories() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetAssetDepreciationCategories_Reader, _
                        ReferenceCacheKey.AssetDepreciationCategory, _
                        True))
    End Function

    ''' <summary>
    ''' Gets the Asset Repair Types 
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetAssetRepairTypes() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetAssetRepairTypes_Reader, _
                ReferenceCacheKey.AssetRepairTypes, _
                True))
    End Function

    ''' <summary>
    ''' Gets the Asset fault types
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetAssetFaultTypes() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetAssetFaultTypes_Reader, _
                ReferenceCacheKey.AssetFaultTypes, _
                True))
    End Function

    ''' <summary>
    ''' Gets the asset work order classifications.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetAssetWorkOrderClassification() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetAssetWorkOrderClassification_Reader, _
                ReferenceCacheKey.AssetWorkOrderClassification, _
                True))

    End Function


    ''' <summary>
    ''' Gets the currencies.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetCurrency() As ReferenceDataList

        ' Currency texts are localised (translate True), so GetReferenceDataValue on this list
        ' must be given text in the caller's language.
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetCurrency_Reader, _
                ReferenceCacheKey.Currency, _
                True))

    End Function

    ''' <summary>
    ''' Gets the bank accounts.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetBankAccount() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetBankAccount_Reader, _
                ReferenceCacheKey.BankAccount, _
                True))

    End Function

    ''' <summary>
    ''' Gets the VAT codes.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetTaxCode() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetTaxCode_Reader, _
                ReferenceCacheKey.TaxCode, _
                True))

    End Function


    ''' <summary>
    ''' Gets the account systems.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetAccountSystem() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetAccountSystem_Reader, _
                ReferenceCacheKey.AccountSystem, _
                True))


    End Function

    ''' <summary>
    ''' Gets the localisation.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetLocalisation() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetLocalisation_Reader, _
                ReferenceCacheKey.Localisation, _
                True))


    End Function

    ''' <summary>
    ''' Gets the calendar.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetCalendar() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetCalendar_Reader, _
                ReferenceCacheKey.Calendar, _
                True))

    End Function


    ''' <summary>
    ''' Gets the report timing.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetReportTiming() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetReportTiming_Reader, _
                ReferenceCacheKey.ReportTiming, _
                True))

    End Function

    ''' <summary>
    ''' Gets the employee transfer code.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetEmployeeTransferCode() As ReferenceDataList

        ' Same three arguments as the other getters, with the flag on the same line; True means
        ' the texts are localised.
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetEmployeeTransferCode_Reader, _
                    ReferenceCacheKey.EmployeeTransferCode, True))
    End Function

    ''' <summary>
    ''' Gets the contact types.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetContactType() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetContactType_Reader, _
                ReferenceCacheKey.ContactType, _
                True))


    End Function

    ''' <summary>
    ''' Gets the order classes.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetOrderClass() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetOrderClass_Reader, _
                ReferenceCacheKey.OrderClass, _
                True))

    End Function

    ''' <summary>
    ''' Gets the vendors.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetVendor() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetVendor_Reader, _
                    ReferenceCacheKey.Vendor, True))
    End Function


    ''' <summary>
    ''' Gets the monitor alarm status.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetMonitorAlarmStatus() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetMonitorAlarmStatus_Reader, _
                ReferenceCacheKey.MonitorAlarmStatus, _
                True))

    End Function

    ''' <summary>
    ''' Gets the entity states.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetEntityStates() As ReferenceDataList

        ' EntityStates has no case in GetReferenceDataSource, so this getter is the only way shown
        ' here to load that list.
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetEntityStates_Reader, _
                    ReferenceCacheKey.EntityStates, _
                    True))

    End Function

    ''' <summary>
    ''' Gets the test market status.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetTestMarket() As ReferenceDataList

        ' TestMarket is likewise missing from GetReferenceDataSource and is reached only through
        ' this getter.
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetTestMarket_Reader, _
                    ReferenceCacheKey.TestMarket, _
                    True))

    End Function

    ''' <summary>
    ''' Skin texts are localised and cached per culture like the other translated lists.
    ''' </summary>
    Public Shared Function GetSkin() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetSkin_Reader, _
                    ReferenceCacheKey.Skin, _
                    True))

    End Function

    ''' <summary>
    ''' Absence reasons are localised. The cached list for each culture holds that culture's texts.
    ''' </summary>
    Public Shared Function GetAbsenceReason() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetAbsenceReason_Reader, _
                                  ReferenceCacheKey.AbsenceReason, _
                                  True))

    End Function

    ''' <summary>
    ''' GetEditedPunchReasonText below reads text from this same cached list.
    ''' </summary>
    Public Shared Function GetEditedPunchReason() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetEditedPunchReason_Reader, _
                                  ReferenceCacheKey.EditedPunchReason, _
                                  True))

    End Function

    ''' <summary>
    ''' Loads, or reuses from cache, the full order class list, then scans it. The Integer id is
    ''' widened to Long for the comparison. An unknown id returns an empty string.
    ''' </summary>
    Public Shared Function GetOrderClassText(ByVal orderClassID As Integer) As String
        Return GetTextFromValue(GetOrderClass, orderClassID)
    End Function

    ''' <summary>
    ''' Returns the localised text of one adjustment reason, or an empty string if the id is not in
    ''' the list or the list failed to load.
    ''' </summary>
    Public Shared Function GetAdjustmentReasonText(ByVal adjustmentReasonID As Integer) As String
        Return GetTextFromValue(GetAdjustmentReasons, adjustmentReasonID)
    End Function

    ''' <summary>
    ''' Vendor texts are localised too (GetVendor passes True), so the name returned depends on the
    ''' calling thread's UI culture.
    ''' </summary>
    Public Shared Function GetVendorName(ByVal vendorID As Long) As String
        Return GetTextFromValue(GetVendor, vendorID)
    End Function


    ''' <summary>
    ''' Gets the sales item break type.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetSalesItemBreakType() As ReferenceDataList

        ' Break types are localised and are reachable through GetReferenceDataSource with
        ' SalesItemBreakType.
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetSalesItemBreakType_Reader, _
                ReferenceCacheKey.SalesItemBreakType, _
                True))

    End Function

    ''' <summary>
    ''' Gets the entities.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetEntity() As ReferenceDataList

        ' Entity texts are localised, under the translation category "Entity".
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetEntity_Reader, _
                ReferenceCacheKey.Entity, _
                True))

    End Function

    ''' <summary>
    ''' Gets the unit of measure.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetUnitOfMeasure() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetUnitOfMeasure_Reader, _
                ReferenceCacheKey.UnitOfMeasure, _
                True))


    End Function

    ''' <summary>
    ''' Gets the item groups.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetItemGroup() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetItemGroup_Reader, _
                ReferenceCacheKey.ItemGroup, _
                True))


    End Function

    ''' <summary>
    ''' Gets the item classes.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetItemClass() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetItemClass_Reader, _
                ReferenceCacheKey.ItemClass, _
                True))

    End Function

    ''' <summary>
    ''' Gets the Manufactuerer
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetManufacturer() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetManufacturer_Reader, _
                ReferenceCacheKey.Manufacturer, _
                True))

    End Function

    ''' <summary>
    ''' Gets the item sales categories.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetItemSalesCategory() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetItemSalesCategory_Reader, _
                ReferenceCacheKey.ItemSalesCategory, _
                True))

    End Function

    ''' <summary>
    ''' Gets the item royalty groups.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetItemRoyaltyGroup() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetItemRoyaltyGroup_Reader, _
                ReferenceCacheKey.ItemRoyaltyGroup, _
                True))


    End Function

    ''' <summary>
    ''' Gets the stocktake groups.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetStocktakeGroup() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetStocktakeGroup_Reader, _
                ReferenceCacheKey.StocktakeGroup, _
                True))


    End Function

    ''' <summary>
    ''' Gets the items
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetItem() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetItem_Reader, _
                ReferenceCacheKey.Item, _
                True))


    End Function


    ''' <summary>
    ''' Same lookup as GetOrderClassText, against the edited punch reason list. The text is in the
    ''' caller's UI language because that list is translated.
    ''' </summary>
    Public Shared Function GetEditedPunchReasonText(editedPunchReasonID As Integer) As String
        Return GetTextFromValue(GetEditedPunchReason, editedPunchReasonID)
    End Function

    ''' <summary>
    ''' Gets the labour age categories.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetLabourAgeCategory() As ReferenceDataList

        ' False keeps the database text as read. The list is still cached per culture because the
        ' key always includes the culture name.
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetLabourAgeCategory_Reader, _
                ReferenceCacheKey.LabourAgeCategory, _
                False))

    End Function

    ''' <summary>
    ''' Gets the action items.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetActionItem() As ReferenceDataList

        ' Action items keep their database text (translate False).
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetActionItem_Reader, _
                ReferenceCacheKey.ActionItem, _
                False))


    End Function

    ''' <summary>
    ''' Gets the jobs.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetJob() As ReferenceDataList

        ' Job texts are localised.
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetJob_Reader, _
                ReferenceCacheKey.Job, _
                True))


    End Function

    ''' <summary>
    ''' Gets the sales item types.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetSalesItemType() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetSalesItemType_Reader, _
                ReferenceCacheKey.SalesItemType, _
                True))


    End Function

    ''' <summary>
    ''' Gets the sales item groups.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetSalesItemGroup() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetSalesItemGroup_Reader, _
                ReferenceCacheKey.SalesItemGroup, _
                True))

    End Function

    ''' <summary>
    ''' Gets the breaksalesitems.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetBreakSalesItems() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetBreakSalesItems_Reader, _
                ReferenceCacheKey.BreakSalesItems, _
                True))


    End Function

    Public Shared Function GetDataImportTasks() As ReferenceDataList

        ' Data import task texts are localised, under the category "DataImportTasks".
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetDataImportTasks_Reader, _
                ReferenceCacheKey.DataImportTasks, _
                True))

    End Function

    Public Shared Function GetForecastingRules() As ReferenceDataList

        ' Stored under the ForecastRules key, although the getter and reader names say
        ' ForecastingRules.
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetForecastingRules_Reader, _
                ReferenceCacheKey.ForecastRules, _
                True))


    End Function


    ''' <summary>
    ''' Gets the fee apply object.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetFeeApplyObjects() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetFeeApplyObject_Reader, _
                ReferenceCacheKey.FeeApplyObject, _
                True))

    End Function

    ''' <summary>
    ''' Gets the fee types.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetFeeTypes() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetFeeType_Reader, _
                ReferenceCacheKey.FeeType, _
                True))

    End Function

    ''' <summary>
    ''' Gets the fees.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetFees() As ReferenceDataList

        ' Fees are not translated, unlike fee types and fee apply objects above, which are.
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetFee_Reader, _
                ReferenceCacheKey.Fee, _
                False))

    End Function


    ''' <summary>
    ''' Gets the number ranges.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetNumberRanges() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetNumberRange_Reader, _
                ReferenceCacheKey.NumberRange, _
                True))

    End Function

    ''' <summary>
    ''' Gets the number range types.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetNumberRangeTypes() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetNumberRangeType_Reader, _
                ReferenceCacheKey.NumberRangeType, _
                True))
    End Function

    ''' <summary>
    ''' Gets the adjustment reasons.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetAdjustmentReasons() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetAdjustmentReason_Reader, _
                ReferenceCacheKey.AdjustmentReason, _
                True))

    End Function

    ''' <summary>
    ''' Gets the class codes.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetClassCodes() As ReferenceDataList

        ' Class codes keep their stored text; GetReferenceDataValue on this list matches the raw
        ' database text.
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetClassCode_Reader, _
                ReferenceCacheKey.ClassCode, _
                False))


    End Function

    Public Shared Function GetUsers() As ReferenceDataList

        ' User names are left untranslated and are cached under the User key.
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetUsers_Reader, _
                ReferenceCacheKey.User, _
                False))

    End Function

    ''' <summary>
    ''' Gets the import sources.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetImportSources() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetImportSources_Reader, _
                ReferenceCacheKey.ImportSource, _
                False))


    End Function

    ''' <summary>
    ''' Gets the order categories.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetOrderCategory() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetOrderCategory_Reader, _
                ReferenceCacheKey.OrderCategory, _
                False))


    End Function

    ''' <summary>
    ''' Gets the checked list detail category.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetCheckedListDetailCategory() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetCheckedListDetailCategory_Reader, _
                ReferenceCacheKey.CheckedListDetailCategory, _
                True))


    End Function

    ''' <summary>
    ''' Gets the checked list detail sub category.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetCheckedListDetailSubCategory() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetCheckedListDetailSubCategory_Reader, _
                ReferenceCacheKey.CheckedListDetailSubCategory, _
                True))

    End Function

    ''' <summary>
    ''' Gets the checked list corrective action.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetCheckedListCorrectiveAction() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetCheckedListCorrectiveAction_Reader, _
                ReferenceCacheKey.CheckedListCorrectiveAction, _
                False))

    End Function

    ''' <summary>
    ''' Gets the labour zone types.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetLabourZoneTypes() As ReferenceDataList

        ' The labour zone reader needs a zone type argument, which the parameterless
        ' ReferenceDataReader delegate cannot carry. GetLabourReferenceData supplies it, so this
        ' list holds only the "Labour" zone types.
        Return (GetReferenceData(AddressOf GetLabourReferenceData, _
                ReferenceCacheKey.LabourZoneType, _
                False))

    End Function

    Public Shared Function GetTaxTypes() As ReferenceDataList

        ' Tax types are untranslated, while tax codes (GetTaxCode) are translated.
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetTaxType_Reader, _
                ReferenceCacheKey.TaxType, _
                False))

    End Function


    ''' <summary>
    ''' Gets the control info.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetControlInfo() As ReferenceDataList

        ' Control info is kept as read from the database (translate False).
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetControlInfo_Reader, _
                ReferenceCacheKey.ControlInfo, _
                False))


    End Function

    ''' <summary>
    ''' Gets the traffic counter.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetTrafficCounters() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetTrafficCounter_Reader, _
                ReferenceCacheKey.TrafficCounter, _
                False))


    End Function

    ''' <summary>
    ''' Gets the preparation groups.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetPreparationGroups() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetPreparationGroup_Reader, _
                ReferenceCacheKey.PreparationGroup, _
                False))


    End Function

    ''' <summary>
    ''' Gets the preparation thaw groups.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetPreparationThawGroups() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetPreparationThawGroup_Reader, _
                ReferenceCacheKey.PreparationThawGroup, _
                False))

    End Function


    ''' <summary>
    ''' Gets the mp config types.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetMpcConfigTypes() As ReferenceDataList

        ' Stored under MpcConfigType, while the reader method is named MpConfigType.
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetMpConfigType_Reader, _
                ReferenceCacheKey.MpcConfigType, _
                False))

    End Function

    ''' <summary>
    ''' Gets the mp config times.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetMpcTimes() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetMpcTime_Reader, _
                ReferenceCacheKey.MpcTime, _
                False))


    End Function

    ''' <summary>
    ''' Gets the day segments.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetDaySegments() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetDaySegments_Reader, _
                ReferenceCacheKey.DaySegments, _
                False))


    End Function

    ''' <summary>
    ''' Gets the labour employees.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetLabourEmployees() As ReferenceDataList

        ' Labour employees keep their database text and are reachable through
        ' GetReferenceDataSource with LabourEmployee.
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetLabourEmployee_Reader, _
                ReferenceCacheKey.LabourEmployee, _
                False))

    End Function

    ''' <summary>
    ''' Gets the labour job types.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetLabourJobTypes() As ReferenceDataList

        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetLabourJobType_Reader, _
                ReferenceCacheKey.LabourJobType, _
                False))


    End Function

    ''' <summary>
    ''' GetBrands below uses the same reader and key, so whichever is called first fills the shared
    ''' cached entry for that culture.
    ''' </summary>
    Public Shared Function GetAllBrands() As ReferenceDataList
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetAllBrands_Reader, _
                ReferenceCacheKey.Brand, _
                False))
    End Function

    ''' <summary>
    ''' Shares its reader and key with GetOrderChannels, so both methods return the same cached list
    ''' instance.
    ''' </summary>
    Public Shared Function GetPricingTemplateOrderChannels() As ReferenceDataList
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetPriceTemplateOrderChannels_Reader, _
                                 ReferenceCacheKey.PricingTemplateOrderChannel, _
                                 False))
    End Function

    ''' <summary>
    ''' Shares its reader and key with GetDeliveryTypes, so both methods return the same cached list
    ''' instance.
    ''' </summary>
    Public Shared Function GetPricingTemplateDeliveryChannels() As ReferenceDataList
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetPriceTemplateDeliveryChannels_Reader, _
                                 ReferenceCacheKey.PricingTemplateDeliveryChannel, _
                                 False))
    End Function

    ''' <summary>
    ''' RewardsScheme is cached untranslated and has no case in GetReferenceDataSource.
    ''' </summary>
    Public Shared Function GetRewardsScheme() As ReferenceDataList
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetRewardScheme_Reader, _
                                 ReferenceCacheKey.RewardsScheme, _
                                 False))
    End Function

    ''' <summary>
    ''' Same reader and PricingTemplateOrderChannel key as GetPricingTemplateOrderChannels, so both
    ''' methods return one cached object per culture.
    ''' </summary>
    Public Shared Function GetOrderChannels() As ReferenceDataList
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetPriceTemplateOrderChannels_Reader, _
                                 ReferenceCacheKey.PricingTemplateOrderChannel, _
                                 False))
    End Function

    ''' <summary>
    ''' Same reader and PricingTemplateDeliveryChannel key as GetPricingTemplateDeliveryChannels.
    ''' </summary>
    Public Shared Function GetDeliveryTypes() As ReferenceDataList
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetPriceTemplateDeliveryChannels_Reader, _
                                 ReferenceCacheKey.PricingTemplateDeliveryChannel, _
                                 False))
    End Function

    ''' <summary>
    ''' Same reader and key as GetAllBrands.
    ''' </summary>
    Public Shared Function GetBrands() As ReferenceDataList
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetAllBrands_Reader, _
                                 ReferenceCacheKey.Brand, _
                                 False))
    End Function
    ''' <summary>
    ''' Language names are cached as read from the database, without translation.
    ''' </summary>
    Public Shared Function GetAllLanguages() As ReferenceDataList
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetAllLanguages_Reader, _
                                 ReferenceCacheKey.Language, _
                                 False))
    End Function

    ''' <summary>
    ''' Petty cash types are untranslated and are only reachable through this getter.
    ''' </summary>
    Public Shared Function GetPettyCashTypes() As ReferenceDataList
        Return (GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetPettyCashType_Reader, _
                                 ReferenceCacheKey.PettyCashType, _
                                 False))
    End Function

    ''' <summary>
    ''' Uses a reader from a different query family than the other getters, but goes through the
    ''' same caching path under the LoyaltyScheme key.
    ''' </summary>
    Public Shared Function GetLoyaltySchemes() As ReferenceDataList
        Return (GetReferenceData(AddressOf ReferenceDataData.qryMSSReference_GetLoyaltySchemes_Reader, _
                                 ReferenceCacheKey.LoyaltyScheme, _
                                 False))
    End Function

#End Region ' Reference Data

#End Region ' Public Methods

#Region " Private Methods "

    ''' <summary>
    ''' Adapts the parameterised zone type reader to the parameterless ReferenceDataReader delegate
    ''' by binding the argument here.
    ''' </summary>
    Private Shared Function GetLabourReferenceData() As IDataReader
        ' The zone type filter for this adapter. Changing it changes what GetLabourZoneTypes
        ' caches under LabourZoneType.
        Dim zoneType As String = "Labour"
        Return (ReferenceDataData.qryRENVATECReference_GetLabourZoneType_Reader(zoneType))
    End Function

    ''' <summary>
    ''' Public despite sitting in the private region. The texts are localised under the category
    ''' TrainingQualification.
    ''' </summary>
    Public Shared Function GetTrainingQualifications() As ReferenceDataList
        Return GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetTrainingQualification_Reader, _
                                ReferenceCacheKey.TrainingQualification, True)
    End Function


    ''' <summary>
    ''' Cached and translated under the Course key; not reachable through GetReferenceDataSource.
    ''' </summary>
    Public Shared Function GetCourses() As ReferenceDataList
        Return GetReferenceData(AddressOf ReferenceDataData.qryRENVATECReference_GetCourse_Reader, _
                                ReferenceCacheKey.Course, True)
    End Function

    ''' <summary>
    ''' Used by the Get…Text and GetVendorName helpers. Unlike GetReferenceDataText, it accepts a
    ''' Nothing list, which GetReferenceData returns after a load failure that was not rethrown.
    ''' </summary>
    Private Shared Function GetTextFromValue(ByVal list As ReferenceDataList, ByVal value As Long) As String

        ' A Nothing list, as after a failed load, yields an empty string instead of an exception.
        If list Is Nothing Then Return (String.Empty)

        ' First match wins, the same as GetReferenceDataText.
        For Each rd As ReferenceData In list
            If (rd.Value = value) Then
                Return (rd.Text)
            End If
        Next

        ' No match also yields an empty string, so a Nothing list and an unknown id look the same
        ' to callers.
        Return (String.Empty)

    End Function

    ''' <summary>
    ''' Builds the dictionary key from the enum name and the current thread's UI culture name.
    ''' </summary>
    Private Shared Function CacheKey(ByVal key As ReferenceCacheKey) As String
        ' For example, ReferenceCacheKey.Currency on a thread with UI culture "fr-FR" gives
        ' "Currency#fr-FR". The invariant culture has an empty name and gives "Currency#".
        ' Including the culture keeps translated lists for different languages apart.
        Return (String.Format("{0}#{1}", key, Thread.CurrentThread.CurrentUICulture.Name))
    End Function

    ''' <summary>
    ''' Parameterless factory for a data reader. GetReferenceData calls it only on a cache miss and
    ''' disposes the reader it returns.
    ''' </summary>
    Public Delegate Function ReferenceDataReader() As IDataReader
    ''' <summary>
    ''' A working reference to the dictionary kept in ServiceCache. It is reassigned from
    ''' ServiceCache on every locked access, so it is only meaningful inside the lock.
    ''' </summary>
    Private Shared _cache As Dictionary(Of String, ReferenceDataList)
    ''' <summary>
    ''' Guards every read and write of _cache in both GetReferenceData and ClearCache.
    ''' </summary>
    Private Shared ReadOnly _cacheLock As New Object

    ''' <summary>
    ''' The single loading and caching path behind every getter. It returns the cached list for key
    ''' and culture, or loads, optionally translates and caches it on first use.
    ''' </summary>
    Private Shared Function GetReferenceData(ByVal dataFunction As ReferenceDataReader, _
                                            ByVal key As ReferenceCacheKey, _
                                            ByVal translate As Boolean) As ReferenceDataList

        ' Stays Nothing if loading fails before the list is built and the exception policy does
        ' not rethrow.
        Dim referenceDataList As ReferenceDataList = Nothing

        ' The whole check-load-store sequence, including the database read, runs inside one lock.
        ' Concurrent callers for any key wait, and two threads never load and add the same entry.
        SyncLock _cacheLock
        ' Re-fetched each time so that expiry of the host cache entry is noticed and a fresh
        ' dictionary is started.
        _cache = ServiceCache.GetReferenceData("")
        If _cache Is Nothing Then
            _cache = New Dictionary(Of String, ReferenceDataList)
            ' Registers the new dictionary with an absolute expiry one hour from now, no sliding
            ' expiration and normal priority. After expiry, the next call creates an empty
            ' dictionary, so every list reloads lazily.
            ServiceCache.AddReferenceData(_cache, _
                                Nothing, _
                                DateTime.Now.AddHours(1), _
                                Cache.NoSlidingExpiration, _
                                CacheItemPriority.Normal, _
                                Nothing, _
                                "" _
                                )
        End If

        'Variables
        Dim name As String = CacheKey(key)

        ' A hit returns the same list instance that earlier callers received, so any change a
        ' caller makes to it is seen by later callers until the entry is cleared or expires.
        If _cache.ContainsKey(name) Then
            referenceDataList = _cache.Item(name)
        Else
            ' Only the miss path can fail. Reader creation, list building, translation and the Add
            ' are all covered by the handler below.
            Try
                'Retrieve resource data
                Using reader As IDataReader = dataFunction.Invoke()
                    ' The list is built from the reader while it is still open. The reader is
                    ' disposed when the Using block ends, so it must be fully consumed here.
                    referenceDataList = New ReferenceDataList(reader)
                    ' Translation changes the items before they are cached, so the cached entry
                    ' holds texts for the current UI culture only. This is why the cache key
                    ' carries the culture name.
                    If translate Then
                        TranslateList(referenceDataList, key)
                    End If
                    ' Add would throw on a duplicate key, but the ContainsKey check under the same
                    ' lock rules that out. If an earlier step throws, nothing is stored and the
                    ' next call retries the load.
                    _cache.Add(name, referenceDataList)
                End Using
            Catch ex As Exception
                ' The Enterprise Library policy named "Service Policy" decides the outcome: True
                ' rethrows the original exception; otherwise the method returns whatever
                ' referenceDataList holds, which is Nothing if the reader failed, or the uncached
                ' list if translation failed.
                If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                    Throw
                End If
            End Try
        End If

        End SyncLock

        'Outta here
        Return (referenceDataList)

    End Function

    ''' <summary>
    ''' Changes the supplied list's items in place rather than returning a new list, so the caller's
    ''' referenceDataList holds the translated texts afterwards.
    ''' </summary>
    Private Shared Sub TranslateList(ByVal referenceDataList As ReferenceDataList, _
                                     ByVal key As ReferenceCacheKey)

        'Declarations
        Dim result As New ReferenceDataList

        ' For each item, asks LocalisationService for a translation using the current UI culture,
        ' the enum name as category, the item value as text, the fixed argument 11 and the current
        ' text as the last argument. For example, Currency item 3 under "de-DE" is looked up as
        ' ("de-DE", "Currency", "3", 11, its stored text).
        For Each rd As ReferenceData In referenceDataList
            'Translate the item
            rd.Text = LocalisationService.GetTranslationSpecialWithDefault(Thread.CurrentThread.CurrentUICulture.Name, key.ToString, _
                                             rd.Value.ToString, 11, rd.Text)

        Next

    End Sub

#End Region ' Private Methods

End Class
