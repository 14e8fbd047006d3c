' Models one customisable behaviour: a CustomisationFunction value naming the behaviour, a default
' MxCustomisationElement, a dictionary of per-entity MxCustomisationElement values keyed by 64-bit
' entity id, and a list of entity ids (EntitiesChecked). The class holds this state but performs
' no lookup itself. Callers fill and read the dictionary and list through the read-only
' properties, which hand out the very collection instances the object owns. The nested
' CustomisationFunction enum gives each behaviour a fixed Long number, and those numbers are not
' contiguous.
Imports Brinofen.Configuration

Public Class MxCustomisation

#Region "Constructors"
    ''' <summary>
    ''' Chains to the parameterless constructor first, so the two collections are created by their
    ''' field initializers, then records the function and default. Neither argument is validated: a
    ''' Nothing default or an unnamed function number such as 140 is stored as given and shows up
    ''' only when a caller reads the property.
    ''' </summary>
    Public Sub New(functionId As CustomisationFunction, defaultElement As MxCustomisationElement)
        ' Me.New must be the first statement in a VB constructor. Calling it here keeps one
        ' construction path, so any setup later added to the parameterless constructor also runs
        ' for this overload.
        Me.New()
        _functionId = functionId
        _defaultElement = defaultElement
    End Sub

    ''' <summary>
    ''' Leaves FunctionId at 0, which names no CustomisationFunction member because numbering starts
    ''' at 1, and leaves DefaultElement as Nothing; the dictionary and list are still created empty.
    ''' Since the properties are read-only, such an instance keeps those values unless code inside
    ''' the class assigns the fields.
    ''' </summary>
    Public Sub New()
    End Sub
#End Region

#Region "Private Variables"
    ''' <summary>
    ''' Assigned here only by the two-argument constructor. Its default of 0 is an unnamed value, so
    ''' code comparing FunctionId against enum members will match nothing for a parameterless
    ''' instance.
    ''' </summary>
    Private _functionId As CustomisationFunction

    ''' <summary>
    ''' Element not tied to any entity key; it is Nothing when the parameterless constructor was
    ''' used, so readers should test it before use.
    ''' </summary>
    Private _defaultElement As MxCustomisationElement
    ''' <summary>
    ''' Per-entity elements keyed by Int64 id, created empty for every instance. Dictionary rules
    ''' apply: Add with a key already present throws ArgumentException, assigning through the
    ''' indexer replaces the earlier element, and reading a missing key through the indexer throws
    ''' KeyNotFoundException, so TryGetValue or ContainsKey is the way to probe.
    ''' </summary>
    Private _entityElements As IDictionary(Of Int64, MxCustomisationElement) = New Dictionary(Of Int64, MxCustomisationElement)
    ''' <summary>
    ''' Entity ids kept in a List, which accepts duplicates and searches linearly with Contains.
    ''' Nothing here prevents an id being added twice, so callers wanting set behaviour must check
    ''' Contains before Add.
    ''' </summary>
    Private _entitiesChecked As IList(Of Int64) = New List(Of Int64)
#End Region

#Region "Properties"
    ''' <summary>
    ''' Returns the value fixed at construction; it is 0 rather than a named member when the
    ''' parameterless constructor built the object.
    ''' </summary>
    Public ReadOnly Property FunctionId As CustomisationFunction
        Get
            Return _functionId
        End Get
    End Property

    ''' <summary>
    ''' Returns the stored default as it is, which may be Nothing.
    ''' </summary>
    Public ReadOnly Property DefaultElement As MxCustomisationElement
        Get
            Return _defaultElement
        End Get
    End Property

    ''' <summary>
    ''' ReadOnly guards only the reference: the getter returns the owned dictionary itself. Add,
    ''' Remove and indexer writes made by a caller therefore change this object's state and are seen
    ''' by every other holder of the same instance.
    ''' </summary>
    Public ReadOnly Property EntityElements As IDictionary(Of Int64, MxCustomisationElement)
        Get
            Return _entityElements
        End Get
    End Property


    ''' <summary>
    ''' Like EntityElements, this returns the owned list rather than a copy, so ids appended by one
    ''' caller are visible to all. Replacing the list object itself is not possible from outside.
    ''' </summary>
    Public ReadOnly Property EntitiesChecked As IList(Of Int64)
        Get
            Return _entitiesChecked
        End Get
    End Property
#End Region


    ''' <summary>
    ''' Numbers each customisable behaviour with an explicit value, so a member's number does not
    ''' depend on its position. Reordering or grouping members is harmless, but changing a value
    ''' changes which name a given number maps to. The sequence has holes (140, 144, 200, 307 to
    ''' 309, 320 and 328 to 346 are unused), so code must not loop from 1 to the highest value
    ''' assuming each number is named. Backing by Long lets values convert to and from Int64 without
    ''' narrowing.
    ''' </summary>
    Public Enum CustomisationFunction As Long
        ''' <summary>
        ''' Numbering starts at 1, leaving 0, the default of the type, without a name.
        ''' </summary>
        WeeklyReturn_SubmitStatus_Stocktake = 1
        WeeklyReturn_SubmitStatus_Variance = 2
        WeeklyReturn_SubmitStatus_CategorySales = 3
        WeeklyReturn_SubmitStatus_Remittance = 4
        WeeklyReturn_SubmitStatus_SummarySales = 5

        StoreOrder_CheckStockLevel = 6
        StoreOrder_MinimumOrderLevel = 7

        Stoctake_AutoUpdate = 8

        SalesSummary_Cards = 9
        CashDeposit_Cards = 10

        IncludeShiftCloseInBanked = 11

        UpdateCashDeposit_WithEFTPOS = 12
        UpdateCashDeposit_WithVISA = 13
        UpdateCashDeposit_WithMasterCard = 14
        UpdateCashDeposit_WithDiners = 15
        UpdateCashDeposit_WithAmex = 16
        UpdateCashDeposit_WithCheque = 17

        Optimizer_UseSameWeekday = 18
        Optimizer_NumberOfPreviousDays = 19
        Optimizer_ShortAveragePlus = 20
        Optimizer_VeryShortAveragePlus = 21
        Optimizer_BatchCount = 22

        PurchaseJournal_Accounting = 23
        ShowLimitedWeeklyReturnOptions = 24

        UpdateCashDeposit_WithPaidOut = 25
        UpdateCashDeposit_WithOtherUnPaid = 26

        DailyBudget = 27
        ShowBankingReport = 28
        UpdateCashDeposit_WithOtherCard = 29

        ShowAuthorisationInOnlineOrder = 30
        ClearBackOrderInPurchasing = 31

        InventoryCostingType = 32
        UpdateInventoryUnitCostWithInventoryCostingType = 33

        UseCoversForCustomerCount = 34

        UpdateCashDeposit_WithJCB = 35
        UpdateCashDeposit_WithBankcard = 36

        ONLINE_ORDER_Allow_Local_Purchasing = 37
        ONLINE_ORDER_Auto_Submit_Checked = 38
        ONLINE_ORDER_Auto_Authorise_Checked = 39
        ONLINE_ORDER_Auto_EMail_Checked = 40
        ONLINE_ORDER_Auto_Receive_Checked = 41
        ONLINE_ORDER_EMail_Checked = 42
        ONLINE_Zero_Quantities_Checked = 43
        CashDeposit_ShowCheckList = 44
        CashDeposit_ShowExplanation = 45
        CashDeposit_ShowQuickFloat = 46

        UseStockCountForStockTake = 47

        UseOnlineOrders = 48
        UpdateCashDeposit_WithDISCOVER = 49
        ShowGSTInPurchaseOrders = 50
        SalesPriceExcludesGSTOnPriceBook = 51
        ShowTransferAutoReceive = 52
        NoTaxOnFeesAndRoyalties = 53

        WeeklyReturn_HideStockTake = 54
        WeeklyReturn_HideUsageVariance = 55
        WeeklyReturn_HideCategorySales = 56
        WeeklyReturn_HideSalesSummary = 57
        WeeklyReturn_HideRemittance = 58

        StockCount_SetApplyDate_SecondsOffset = 59

        AttendanceManager_ShiftTime = 60

        CreateNewDayCloseOnCashupFromPOSOnly = 61
        CreateNewShiftCloseOnCashupFromPOSOnly = 62

        PettyCashInCashupPopulatedFromPettyCashBook = 63
        PettyCashInCashupIncludesDMR = 64

        UseLabourManagmentSystem = 65
        UseOriginalWasteSystem = 66

        UseCOGS_SalesSummary = 67
        DisplayMenuWorkFlowTabs = 68

        PurchaseOrderAddressing = 69
        CashUpLockDown_CashControl = 70

        StockCount_AdvancedFiltering = 71

        UpdateCashDeposit_WithDrawerPull = 72
        UseCashupSummaryReportOnCashupScreen = 73
        UpdateCashDeposit_AutoUpdateKPIs = 74

        StockCount_DefaultToFirstGroup = 75
        StockAdjustment_ProcessFilter = 76

        Transfer_AllowIfNoStockOnHand = 77

        PriceBook_LimitSelectionCriteria = 78

        ReportDefaultToPDF = 79

        Waste_WorkSheet_Daily = 80
        OnlineOrderMustHaveInvoiceNumber = 81

        PriceBook_HideOptionsForStoresOnly = 82
        CashUpLockDown_CashControl_DayClose = 83
        SetInUseForItems = 84
        SetInUseForSalesItems = 85
        ShowSkimsOnEasyCashUp = 86
        MultiStoreExportCheckBox = 87
        ShowRefreshSalesButton = 88

        OnLineOrder_HideHowToButton = 89
        SalesSummaryJumpToCurrentPeriod = 90
        OnlineOrder_ShowExpectedDeliveryDate = 91
        SetYesterdayAsDefaultDateForReports = 92
        AddRecordIntoTbEntitySalesItemTaxCode = 93
        AttendanceManager_HideActual = 94
        ShowDisclaimers = 95

        UseSpeedOfServicePerTransaction = 96

        AttendanceManagerHideBreaksTab = 97
        AttendanceManagerDisallowAuthoriseWithoutPay = 98

        SalesSummary_HideDetails = 99
        EmployeeNameFormat = 100
        AccountsLink_AllowMultipleLinksPerEntity = 101
        CashUp_HideLabel_NewCashup = 102
        AttendanceManager_ShowPayRate = 103
        AttendanceManager_EditPayRate = 104
        OnlineOrder_CurrentInventory_Checked = 105
        OnlineOrder_PopulateReceiveApplyDate = 106
        Library_ViewMode = 107
        PurchaseJournal_AllowAddItems = 108
        AttendanceManager_HideRosterColumns = 109

        AttendanceManager_Format12HrTime = 110
        ONLINE_ORDER_Auto_Submit_Disabled = 111
        ONLINE_ORDER_Auto_Authorise_Disabled = 112
        PettyCash_InputByCashier = 113
        SalesSummary_ShowAcknowledgeBox = 114
        PettyCash_ShowAccountName = 115
        CashOverUnder_Adjust = 116
        StockCount_DefaultSortOrder = 117

        PollingQueue_InventoryQueueNumber = 118

        PollingQueue_PriorityAdjust = 119

        ONLINE_ORDER_HideAutoEMailOnOrderScreen = 120
        BOMItem_WorkSheet_Daily = 121

        WeeklySubmit_RecreateOnlineOrdersInPurchaseJournal = 122
        SalesSummary_HideAuthoriseForm = 123

        PollingQueue_MaxRunTime = 124
        ONLINE_ORDER_UseOrderClass = 125
        AttendanceManager_HideSPHColumn = 126

        ONLINE_ORDER_InvoiceNumberUnique = 127
        EmployeeManagement_HidePosSetup = 128

        UpdateCashDeposit_WithGiftCertificateSold = 129
        UpdateCashDeposit_WithGiftCertificateRedeemed = 130

        ShowCashDeposit_GiftCertificateSold = 131
        ShowCashDeposit_GiftCertificateRedeemed = 132
        ShowCashDeposit_OtherUnPaid = 133
        ShowCashDeposit_BankingEnvelope = 134
        ShowCashDeposit_GetShiftsButton = 135
        UpdateCashDeposit_FloatFromGetShiftsButton = 136
        UpdateCashDeposit_PaidOutFromGetShiftsButton = 137
        ShowCashDeposit_ShowCheques = 138
        ShowCashDeposit_ShowCheckList = 139

        ''' <summary>
        ''' 139 is followed by 141. Converting 140 to this enum succeeds in VB but yields an unnamed
        ''' value, and [Enum].IsDefined returns False for it.
        ''' </summary>
        ProductionOptimiser_Enable = 141
        StockCount_InnerBoxInteger = 142
        StockCount_AllItemsCountedToApply = 143
        ''' <summary>
        ''' 144 is skipped, so the next number after the last one in a block is not necessarily free
        ''' or unused; check the whole enum before choosing a value.
        ''' </summary>
        ONLINE_ORDER_AlwaysShowOrderGuide = 145

        SalesSummary_HideAdjustments = 146
        StockCount_ShowReports = 147
        StockCount_CheckOrdersReceieved = 148

        ShowCashDeposit_SkimsGetShiftsButton = 149
        ShowCashDeposit_OverwriteEFTPOS = 150

        OnlineOrder_ShowTaxOverrideCheckBox = 151
        OnlineOrder_EnableTaxOverrideItems = 152
        StockCount_ReportShowByApplyDate = 153
        Transfer_UseLastPurchasePrice = 154
        Transfer_AutoGenerateTransferDocket = 155
        StaffRosterDeductBreaks = 156
        AttendanceManager_HideExportTabs = 157
        HideInventoryCostsInApplication = 158

        Employees_AllowOnlyIntegersInEmployeeNumber = 159
        Transfer_ShowReturnTransfer = 160
        Offline_UseOfflineCashup = 161
        XSLTExport_UseManagerFrequencyDefault = 162
        Scheduled_Order = 163
        FloatCount_AbsMinutesStartToEndFor24HourEntity = 164
        WorkFlow_ShowOnLogin = 165
        DateRangePicker_CalendarType = 166
        DefaultTransferAutoReceive = 167
        PerformWorkFlowPendingTasksCheck = 168
        UpdateInventoryUnitCostWithVendorPurchasePrice = 169
        AttendanceManager_InsertUsingEntityOpenTime = 170
        EmployeeJob_AutoSetPrimaryJobForFirstJob = 171
        AttendanceManager_AutoDeductBreaksFromPay = 172
        ONLINE_ORDER_ShowAddNewItemFromReceivePanel = 173
        AttendanceManager_FilterByPayTime = 174
        EmployeeManagement_PosIDIntegerOnly = 175
        EmployeeManagement_PosIDUnique = 176
        Calendar_ActionTypes = 177
        FourWeekAnalysisRpt_Add7DaysToPrevEndDate1 = 178
        StockCount_ApplyToCurrentStoreTime = 179
        Reporting_ShowLikeStoresInReports = 180
        Projection_DaysToGenerate = 181
        Reports_ShowAllStoresIn4WeeklySalesReport = 182
        Projection_Require_OverrideReason = 183
        ItemSelector_DisplayItemCodeFirst = 184
        Reporting_StocktakeWorksheetSplitOverCategories = 185
        AttendanceManager_ShowAbsence = 186
        StocktakeLocation_DeleteItemOnlyIfOnhandQtyIsZero = 187
        StockCount_DefaultWeeklySelectionToLastWeek = 188
        SalesItems_ShowCostsTo4DecimalPlaces = 189
        AttendanceManager_HideEditedPunchReasonColumn = 190
        AdminEntity_Classfication_VendorFulfillment = 191
        AttendanceManager_ShowEmployeePunchesReport = 192
        EmployeeManagement_ShowSecurityOptions = 193
        AttendanceManager_HideBreakPayColumns = 194
        EmployeeManagement_ShowPayAllBreaks = 195
        AttendanceManager_HideAddBreaksFromShift = 196
        RecipeManager_ShowBreaks = 197
        Attendance_VicinityMinutes = 198
        MPC_RestrictHistoricalWeeksData = 199
        ''' <summary>
        ''' 200 is skipped between this member and the one before it.
        ''' </summary>
        PettyCash_DisallowEditWhenDailyBankingRecordAuthorised = 201
        PurchaseOrderSetup_AllowStateAndEntityConfiguration = 202
        StockCount_CheckOpenTransfers = 203
        ONLINE_ORDER_OverwritePurchaseReturnDate = 204
        ScheduledOrders_DateOffSetInDays = 205
        MPC_NumberItemsPerPageInReport = 206
        FranchiseFees_AllowTieredFees = 207
        AccoutingExport_FinanceOneCheckAllReconsConfirmedBeforeExport = 208
        Attendance_ShowUserInterfacetoStartOrEndPosShift = 209
        InvoiceReconciliation_UseSelectedDatesForSystemMatching = 210
        UserAllowTemporaryAccess = 211
        PettyCash_SetDateToAfterShiftOpenWhenNoCashDepositRecord = 212
        ONLINE_ORDER_HideSecondInstanceOfMultiOrderQuantityInTemplate = 213
        ONLINE_ORDER_ShowOriginalQtyOnTemplate = 214
        ONLINE_ORDER_ShowQuickReceiveOption = 215

        StockCount_UseAuthoriserControlForStockCountAuthorisation = 216
        Reporting_InventorySpecialEvent_OrderOfColumns = 217
        SalesSummary_VisibleColumns = 218
        ScheduledOrders_CancellationCuttOffHours = 219
        ONLINE_ORDER_Disable_IncludeZeroQuantities_CheckBox = 220
        ONLINE_ORDER_Disable_AutoReceive_CheckBox = 221
        ONLINE_ORDER_AddItem_Disable_Tax = 222
        ONLINE_ORDER_AddItem_Disable_PurchaseUnit = 223
        Employees_ShowEmployeeCard = 224
        ONLINE_ORDER_UseCubeDataForForecast = 225
        StockCount_ConfirmCountVarianceColumnsToDisplay = 226
        StockCount_ConfirmCountVariancePercentAcceptableTolerance = 227
        MPC_UseCubeProjection = 228
        Forecasting_UseNetSalesAfterDiscounts = 229
        ONLINE_ORDER_HideReturnColumnOnReceive = 230
        ONLINE_ORDER_HideCreditNoteButtonsInOrdering = 231
        SalesItem_ShowCharacteristics = 232
        ONLINE_ORDER_GenerateCreditNoteOnReturn = 233
        BAReports_ShowCheckBoxToExportReportsToDownloadManager = 234
        ONLINE_ORDER_RequiredTodayInSelector = 235
        PettyCashRecon_UpdateTransactionPettyCash = 236
        PettyCashRecon_HideReconFields = 237
        ONLINE_ORDER_ChangeApplyDateToMatchStockCountCloseOffset = 238
        ONLINE_ORDER_ScheduledOrderMaxPriorDaysToShow = 239

        ''' <summary>
        ''' This name still occupies 240. VB accepts duplicate enum values without error, so giving
        ''' 240 to a new member would compile silently and make the two names compare equal.
        ''' </summary>
        OBSOLETE = 240
        ONLINE_ORDER_ScheduledOrderMaxDeliveryAcceptCutOffHours = 241
        Forecasting_ExportDayType = 242
        StockValueFunction_UsePastCountsOnly = 243
        PriceTemplate_ShowTargetPos = 244
        PriceTemplate_ShowTargetCallCentre = 245
        PriceTemplate_ShowTargetOnline = 246
        PriceTemplate_ShowTargetSms = 247
        PriceTemplate_ShowTargetDineIn = 248
        PriceTemplate_ShowTargetDriveThrough = 249
        PriceTemplate_ShowTargetPromotion = 250
        PriceTemplate_ShowTargetDelivery = 251
        ONLINE_ORDER_ScheduledOrderShowDeliveries = 252

        ONLINE_ORDER_UseOrderCategory = 253
        EmployeeManagement_BadgeNoMustBeUnique = 254

        ONLINE_ORDER_DisablePurchasePrice = 255
        PollingQueue_ReportQueueNumber = 256
        AttendanceManager_DisableAttendanceProcessingFromPOS = 257

        ONLINE_ORDER_ShowUnprocessedButtonProperButton = 258
        Forecasting_ShowExportButtons = 259

        Forecasting_ExportAllButtonDates = 260
        AttendanceManager_IncludeAllJobsInDropdownOnShiftRecord = 261
        AttendanceManager_AbsenceShowHoursRateTotal = 262
        AttendanceManager_ShowBreakDefaults = 263
        PriceTemplate_StoreTemplateUseDefaultSendtoIPOS = 264
        Reporting_PeriodSelectorDefaultToCurrentWeekOffset = 265
        Reporting_DateSelectorDefaultedToYesterday = 266
        Scheduling_LabourControlReport_ExcludedJobs = 267
        Reporting_InventorySpecialEvent_InventoryOrPurchaseUnit = 268
        CashUp_UseManualIncrementalCashup = 269
        PriceTemplate_TemplateRemovalGracePeriod = 270
        EmployeeImport_AllowPrimaryEntityUpdate = 271
        ManagerScoredCardReport_KPIsInUse = 272
        ReportViewer_DefaultZoomMode = 273
        ReportViewer_HidePrintButton = 274

        ONLINE_ORDER_HideLotNumberColumnOnReceive = 275
        STOCK_ADJUST_EnablePriceColumn = 276
        Employees_ShowBadgeNumber = 277

        Pos_AutoSendToPos = 278
        EasyClock_UsePOSPswdFieldNotUserPassword = 279

        Employees_ShowAssignNewPosIdButton = 280
        Employees_ShowPosPasswordInPasswordMode = 281

        ONLINE_ORDER_ShowBlanketOrder = 282
        LocalVendorWizard_AutoAddItemToAllLocalStores = 283

        Employees_AutoGenerateEmployeeNumber = 284
        Employees_DefaultUserNameToFirstNamePosID = 285
        StockCountWorksheet_SortOrder = 286
        ONLINE_ORDER_ShowUnprocessedOrderReportButton = 287
        MultiItemSelector_Disable = 288
        LocalVendor_LimitToLocalOrderItem = 289
        InventoryItem_UseRetrictedOrderFlag = 290

        Import_ImportTypeInUse = 291
        Employees_LimitPosIdToShortNumber = 292
        AttendanceManager_EnableMultiStoreEmployees = 293
        ScheduledOrders_DisableLinkToReceivedOrder = 294
        EmployeeImport_IfTerminatedEmployeeThenAddAsNew = 295
        ONLINE_ORDER_ShowOrderDetailMinMaxOrderQty = 296
        ONLINE_ORDER_HideOrderDetailOptionCheckBoxes = 297
        ONLINE_ORDER_UseSimpleOrderCreating = 298
        ONLINE_ORDER_UseSimpleOrderReceiving = 299

        ONLINE_ORDER_RemoveFromReceiveLogOnApplyDateChange = 300
        TradingDays_NumberOfDaysToRegenerate = 301
        ClosingStock_NumberOfDaysToRegenerate = 302
        ItemTransferImport_DefaultTransferEntityID = 303
        ONLINE_ORDER_ScheduledOrderUseOrderCutoff = 304
        Attendance_UpdateEmployeJobRateFromPOS = 305
        Transfer_AutoCutoff = 306
        ''' <summary>
        ''' Values 307 to 309 are unused; numbering resumes at 310.
        ''' </summary>
        StockCount_ShowApplyAllCheckBox = 310
        StockCount_ShowPrev24Hour = 311
        StockCount_OnlyShowOpenCounts = 312
        StockCount_DisableDropDowns = 313
        Transfer_LockTransferDate = 314
        Transfer_RestrictReceives = 315
        Transfer_ExtraTransferReceive = 316
        Show_AlternativeDescriptionField = 317
        ONLINE_ORDER_NewOrderShowReceiveDateCloseDateCutOffTime = 318
        ONLINE_ORDER_NewOrderShowOrderNote = 319
        ''' <summary>
        ''' 320 is skipped between this member and the one before it.
        ''' </summary>
        PollingQueue_ForecastQueueNumber = 321
        ONLINE_ORDER_ConfirmBeforeCreatingAndReceiving = 322
        ONLINE_ORDER_ShowSupplyOrderNoteOnReceiveTab = 323
        OnlineOrder_UseItemDescription = 324
        OnlineOrder_SortAlphabetically = 325
        ONLINE_ORDER_PendingScheduledReceiveDateByHours = 326
        Waste_ShowItemSelector = 327
        ''' <summary>
        ''' This marks the largest gap in the enum: 328 to 346 are not defined, so any number in
        ''' that range converts to an unnamed value.
        ''' </summary>
        StockCount_MinVariancePercent = 347
        Transfer_EnableComments = 348
        StockCount_Variance_OnlyShowItemColumn = 349
        OnlineOrder_UseIntegerAmounts = 350
        AttendanceManager_HideReportsTabs = 351
        AttendanceManager_HideAuthoriseAllPanel = 352
        Forecasting_PastAdjustmentsToReverse = 353
        StockAdjustment_ConfirmApply = 354
        StockCount_ApplyStockCountOnce = 355
        LocalVendor_EnableSharing = 356
        StockCount_UnitInteger = 357
        Waste_UseInteger = 358

        ZoneType_TypeToDisplay = 359
        ZoneSelector_AllowHideAllStoresInZoneForStoreUsers = 360
        FulfillmentCentre_SiteUsesFulfillmentCentre = 361

        Transfer_IntegerQty = 362
        StockAdjustment_DisableApplyTime = 363
        VendorEntityItem_AllowReinstate = 364
        MultiSelector_ShowAutoClear = 365
        MultiSelector_ShowClearAll = 366
        OnlineOrder_DisableUpdateButtonsForNonOpenOrders = 367
        RemoveUnusedItems_EvaluateDays = 368
        ScheduledOrders_AllowDateChange = 369
        RemoveUnusedItems_StockCountSpecificChecks = 370
        DisallowNegativeNumbersOnStockTake = 371
        InventoryMangePerEntity_ShowAllButtons = 372
        EnterpriseOrdering_UseEnterpriseOrderInScheduledOrder = 373
        ScheduledOrders_DeliveryPreviousDaysToDisplay = 374
        TransactionSummaryConsolidatePOSTransactionID = 375
        EnterpriseOrdering_ExcludeZeroQuantities = 376
        EntityItem_AutoUpdateUPTNumDaysUsedInCalc = 377
        ONLINEORDER_AddItemToInvoicedOrderLimitByOrderClass = 378
        ONLINEORDER_HashColumnForItemAddedOnReceiveVisible = 379

        RecipeManager_UseNewSP = 380
        OnlineOrder_DisplayRunningTotalsOnReceiveTab = 381
        AttendanceManager_DisableActualTimeEditable = 382
        AttendanceManager_UpdateLastModifiedFieldsWhenAuthorised = 383
        EntityManager_ShowSalesPeakColumns = 384
        Inventory_ActivateFoodPreparationFunctionality = 385

        UseCustomerCountCalculation = 386
        ONLINE_ORDER_ShowHideAllClasses = 387
        WeeklySalesReport_ShowNetSales = 388
        EmployeeImport_NoEmployeeNumberIsNullOrEmptyValidation = 389
        PeriodClose_Enable = 390
        ScheduledOrders_NoOfDaysToDeletePreviousSchedulOrder = 391
        PeriodClose_ViewAuditLogs = 392
        ONLINE_ORDER_AutoZeroFreightAmountWhenEntireOrderIsReturned = 393

        StockAdjustment_DefaultWasteListCheckedToChecked = 394
        UpdateCashDeposit_WithPaidIn = 395
        ''' <summary>
        ''' The highest value is 396. A member appended after it needs a number not used above; a
        ''' clash would compile, and ToString on that number would return only one of the two names.
        ''' </summary>
        Rostering_DontSetBreakStartTimesForRosteredBreaks = 396

    End Enum

End Class
