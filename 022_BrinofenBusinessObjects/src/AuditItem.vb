' Represents one audit record. Two Short-backed enumerations name the audit categories and audit
' events, and fifteen private fields hold the record's values. Each field is exposed through a
' property whose setter also throws away the cached Items dictionary. Instances come from four
' constructors: a parameterless one, a full-argument one, one that reads an IDataReader row and
' one that reads an IDictionary; the last two fill in fallback values for anything absent. Shared
' members supply a lazily created Empty instance, a FieldInformation array and reflected
' PropertyInfo objects, and all of these list the same fifteen names in the same order as Items,
' so a new field has to be added to every list.
Imports System.Collections.Generic
Imports Brinofen.BusinessObjects.FieldInformation
Imports RENVATEC.Utilities
Imports System.ComponentModel
Imports System.Xml.Serialization

''' <summary>
''' Serializable lets runtime serialization copy every instance field, including the cached _items
''' dictionary. XmlSerializer works through public read/write properties instead, and there Items is
''' kept out by its XmlIgnore attribute.
''' </summary>
<Serializable()> _
Public Class AuditItem
    Inherits MxBusinessObject

#Region " Audit Enumerations "

    ''' <summary>
    ''' AuditCategory holds the codes stored in AuditCategoryID, and its Short base type matches
    ''' that field. Values run from 1 to 30 with no member for 2, so a stored 2 casts to an unnamed
    ''' AuditCategory value. Each EnumDescription carries a display text and a second string. That
    ''' second string is AuditableItem for most members, but differs for Attendance, CashManagement,
    ''' Forecast, EntitySalesItem, Vendor and OfflineClient.
    ''' </summary>
    Public Enum AuditCategory As Short
        <EnumDescription("Attendance", "AuditableItemAttendance")>
        Attendance = 1
        ''' <summary>
        ''' Category 3 is the first value after Attendance, because 2 is not used by any member.
        ''' </summary>
        <EnumDescription("Data Import", "AuditableItem")>
        DataImport = 3
        <EnumDescription("System Administration", "AuditableItem")>
        SystemAdmin = 4
        <EnumDescription("Fulfillment", "AuditableItem")>
        Fulfillment = 5
        <EnumDescription("Production", "AuditableItem")>
        Production = 6
        <EnumDescription("Petty Cash", "AuditableItem")>
        PettyCash = 7
        <EnumDescription("Ordering", "AuditableItem")>
        Ordering = 8
        <EnumDescription("Fee Management", "AuditableItem")>
        FeeManagement = 9
        <EnumDescription("Inventory", "AuditableItem")>
        Inventory = 10
        ''' <summary>
        ''' CashManagement is one of the few categories whose second description string is not the
        ''' plain AuditableItem; here it is AuditableItemCashDeposit.
        ''' </summary>
        <EnumDescription("Cash Management", "AuditableItemCashDeposit")>
        CashManagement = 11
        <EnumDescription("Sales Item", "AuditableItem")>
        SalesItem = 12
        <EnumDescription("Generic Cost", "AuditableItem")>
        GenericCost = 13
        <EnumDescription("LiveLink", "AuditableItem")>
        LiveLink = 14
        <EnumDescription("Dashboard", "AuditableItem")>
        Dashboard = 15
        <EnumDescription("Configuration Manager", "AuditableItem")>
        ConfigurationManager = 16
        <EnumDescription("Workflow", "AuditableItem")>
        Workflow = 17
        <EnumDescription("Loyalty", "AuditableItem")>
        Loyalty = 18
        <EnumDescription("Period Close", "AuditableItem")>
        PeriodClose = 19
        <EnumDescription("System Rule", "AuditableItem")>
        SystemRule = 20
        <EnumDescription("Sales Adjustment", "AuditableItem")>
        SalesAdjustment = 21
        <EnumDescription("Fuel Management", "AuditableItem")>
        FuelManagement = 22
        <EnumDescription("Web Service Calls", "AuditableItem")>
        WebServiceCalls = 23
        ''' <summary>
        ''' Forecast pairs its display text with AuditableItemForecastAdjustment rather than the
        ''' shared AuditableItem string.
        ''' </summary>
        <EnumDescription("Forecast", "AuditableItemForecastAdjustment")>
        Forecast = 24
        <EnumDescription("Calendar", "AuditableItem")>
        Calendar = 25
        <EnumDescription("InvoiceReconciliation", "AuditableItem")>
        InvoiceReconciliation = 26
        <EnumDescription("Credit Memo", "AuditableItem")>
        CreditMemo = 27
        ''' <summary>
        ''' From EntitySalesItem (28) onward, the second description string no longer carries the
        ''' AuditableItem prefix; it repeats the member name instead.
        ''' </summary>
        <EnumDescription("Entity Sales Item", "EntitySalesItem")>
        EntitySalesItem = 28
        <EnumDescription("Vendor", "Vendor")>
        Vendor = 29
        <EnumDescription("Offline Client", "OfflineClient")>
        OfflineClient = 30
    End Enum

    ''' <summary>
    ''' AuditEvent holds the codes stored in AuditEventID. Values are not contiguous and are not
    ''' ordered by group. Members sit under the group comment above them, but a group's values can
    ''' be spread widely: inventory uses 79, 91, 100, 101, 122, 123, 158 to 166, 200, 201, 205, 206,
    ''' 209, 223 and 225. A new member therefore needs a value checked against the whole list, not
    ''' just the next number in its group. The highest value here is 235, well inside Short's range.
    ''' </summary>
    Public Enum AuditEvent As Short
        ' 1 - 13 are Attendance Events
        <EnumDescription("Attendance Record Created")>
        AttendanceCreated = 1
        <EnumDescription("Attendance Record Updated")>
        AttendanceUpdated = 2
        <EnumDescription("Attendance Record Deleted")>
        AttendanceDeleted = 3
        <EnumDescription("Attendance Record Authorised")>
        AttendanceAuthorised = 4
        <EnumDescription("Attendance Record Unauthorised")>
        AttendanceUnauthorised = 5
        <EnumDescription("Attendance Shift Started")>
        AttendanceShiftStarted = 6
        <EnumDescription("Attendance Shift Ended")>
        AttendanceShiftEnded = 7
        <EnumDescription("Attendance Break Started")>
        AttendanceBreakStarted = 8
        <EnumDescription("Attendance Break Ended")>
        AttendanceBreakEnded = 9
        <EnumDescription("Attendance Break Inserted")>
        AttendanceBreakInserted = 10
        <EnumDescription("Attendance Break Deleted")>
        AttendanceBreakDeleted = 11
        <EnumDescription("Attendance Break Updated")>
        AttendanceBreakUpdated = 12
        ''' <summary>
        ''' AttendanceProcessing (13) closes the attendance block. No member uses 14 to 25, so
        ''' stored codes in that range cast to unnamed AuditEvent values.
        ''' </summary>
        <EnumDescription("Attendance Processing Error")>
        AttendanceProcessing = 13

        ' 26 - 28 Data Import Events
        <EnumDescription("Data Import Event")>
        DataImportEvent = 26
        <EnumDescription("Data Import Error")>
        DataImportError = 27
        <EnumDescription("Data Import Warning")>
        DataImportWarning = 28

        ' 29 - 34 System Administration Zone Events
        <EnumDescription("Zone Added")>
        SystemAdminZoneAdded = 29
        <EnumDescription("Zone Updated")>
        SystemAdminZoneUpdated = 30
        <EnumDescription("Zone Deleted")>
        SystemAdminZoneDeleted = 31
        <EnumDescription("Entity Zone Added")>
        SystemAdminEntityZoneAdded = 32
        <EnumDescription("Entity Zone Updated")>
        SystemAdminEntityZoneUpdated = 33
        <EnumDescription("Entity Zone Deleted")>
        SystemAdminEntityZoneDeleted = 34

        ' Systems Administration Sales Injection Events
        <EnumDescription("Sales Injected")>
        SystemAdminSalesInjected = 61
        ''' <summary>
        ''' The sales injection pair takes 61 and 62, right after PurchaseOrderTransmission (60) and
        ''' before the acknowledgement event at 63.
        ''' </summary>
        <EnumDescription("Sales Deleted For Sales Injection")>
        SystemAdminDeletedForSalesInjection = 62

        ' Systems Administration Acknowledgement
        <EnumDescription("System Administration Page Acknowledgement")>
        SystemAdministrationPageAcknowledgement = 63

        ' Systems Administration User Events
        <EnumDescription("User Password Updated")>
        SystemUserPasswordUpdated = 64
        ''' <summary>
        ''' The user events take 64 and 65. The employee events that follow jump to 80, because 66
        ''' to 79 belong to scheduled order, fee and stock count members further down.
        ''' </summary>
        <EnumDescription("Username Updated")>
        SystemUsernameUpdated = 65

        ' Systems Administration Employee Events
        <EnumDescription("Employee Card Number Updated")>
        SystemEmployeeCardNumberUpdated = 80
        <EnumDescription("Employee Card Number Inserted")>
        SystemEmployeeCardNumberInserted = 81
        <EnumDescription("Security Group Hierarchy Updated")>
        SystemSecurityGroupHierarchyUpdated = 82
        <EnumDescription("Employee Terminated")>
        SystemEmployeeTerminated = 83
        <EnumDescription("Employee Inserted")>
        SystemEmployeeInserted = 84
        <EnumDescription("Employee Security Group Inserted")>
        SystemEmployeeSecurityGroupInserted = 85
        <EnumDescription("Employee Security Group Deleted")>
        SystemEmployeeSecurityGroupDeleted = 86
        <EnumDescription("Employee Job Inserted")>
        SystemEmployeeJobInserted = 87
        <EnumDescription("Employee Job Deleted")>
        SystemEmployeeJobDeleted = 88
        <EnumDescription("Employee Job Updated")>
        SystemEmployeeJobUpdated = 89
        <EnumDescription("Employee Updated")>
        SystemEmployeeUpdated = 90
        ''' <summary>
        ''' The employee block skips 91, which InventoryEntityItemUpdated uses further down;
        ''' SystemSalesDataDeleted therefore takes 92.
        ''' </summary>
        <EnumDescription("Sales Data Deleted")>
        SystemSalesDataDeleted = 92
        <EnumDescription("Trading Days Generated")>
        TradingDaysGenerated = 93

        ' 114 System Administration Period Close Events
        <EnumDescription("Period Close Completed")>
        PeriodCloseCompleted = 114

        ' 40 - 43 Fulfillment Events
        ' 50 - 55 Production Events
        ' 60 Ordering Events
        ' 70 - 78 Fees Events
        ' 79 - 9X Systems Administration Events

        ' 40,41,42 Fulfillment Order Events
        <EnumDescription("Fulfillment Order Created")>
        FulfillmentOrderCreated = 40
        <EnumDescription("Fulfillment Order Updated")>
        FulfillmentOrderUpdated = 41
        <EnumDescription("Fulfillment Order Item Updated")>
        FulfillmentOrderItemUpdated = 42

        ' 43 Fulfillment Allocation Events
        <EnumDescription("Fulfillment Allocation")>
        FulfillmentAllocation = 43

        ' 50,51 (54) Production Order Events
        <EnumDescription("Production Order Created")>
        ProductionOrderCreated = 50
        <EnumDescription("Production Order Updated")>
        ProductionOrderUpdated = 51
        <EnumDescription("Production Entry Applied")>
        ProductionEntryApplied = 55

        ' 52 - 54 Petty Cash Events
        <EnumDescription("Petty Cash Created")>
        PettyCashCreated = 52
        <EnumDescription("Petty Cash Updated")>
        PettyCashUpdated = 53
        <EnumDescription("Petty Cash Deleted")>
        PettyCashDeleted = 54

        ' 60 Ordering Events
        <EnumDescription("Purchase Order Transmission")>
        PurchaseOrderTransmission = 60

        ''' <summary>
        ''' PurchaseOrderTransmissionFailure uses 115, far from the transmission event at 60. The
        ''' number falls between PeriodCloseCompleted (114) and CashUpAuthorisationFailed (116).
        ''' </summary>
        <EnumDescription("Purchase Order Transmission Failure")>
        PurchaseOrderTransmissionFailure = 115

        ' 70 - 78 Fees Events
        <EnumDescription("Scheduled Order Deletion")>
        ScheduledOrderDeletion = 66
        ''' <summary>
        ''' ScheduledOrderDeletion (66) and the two scheduled-order members here (94, 95) sit under
        ''' the fees comment, although their values lie outside 70 to 78.
        ''' </summary>
        <EnumDescription("Scheduled Order Auto Created")>
        ScheduledOrderAutoCreated = 94

        <EnumDescription("Scheduled Order Auto Received")>
        ScheduledOrderAutoReceived = 95

        <EnumDescription("Fee Created")>
        FeeCreated = 70
        <EnumDescription("Fee Updated")>
        FeeUpdated = 71
        <EnumDescription("Fee Deleted")>
        FeeDeleted = 72
        <EnumDescription("Store Fee Created")>
        StoreFeeCreated = 73
        <EnumDescription("Store Fee Updated")>
        StoreFeeUpdated = 74
        <EnumDescription("Store Fee Deleted")>
        StoreFeeDeleted = 75
        <EnumDescription("Store Concession Created")>
        StoreConcessionCreated = 76
        <EnumDescription("Store Concession Updated")>
        StoreConcessionUpdated = 77
        <EnumDescription("Store Concession Deleted")>
        StoreConcessionDeleted = 78

        ' Inventory
        <EnumDescription("Stock Count Authorised")>
        InventoryStockCountAuthorised = 79

        ''' <summary>
        ''' Stock count events use 79, 200 and 201. A numeric filter for stock-count audits
        ''' therefore has to cover both 79 and the 200 to 201 pair.
        ''' </summary>
        <EnumDescription("Stock Count Modified")>
        InventoryStockCountModified = 200

        <EnumDescription("Stock Count Deleted")>
        InventoryStockCountDeleted = 201

        ''' <summary>
        ''' Entity item updates use 91, while creation and cloning use 223 and 225. Code that groups
        ''' these events by value must list each one.
        ''' </summary>
        <EnumDescription("Entity Item Updated")>
        InventoryEntityItemUpdated = 91

        <EnumDescription("Entity Item Created")>
        InventoryEntityItemCreated = 223

        <EnumDescription("Entity Item Cloned")>
        InventoryEntityItemCloned = 225

        ''' <summary>
        ''' Vendor entity item events are split between 100/101 and 122/123, with the price update
        ''' further on at 209.
        ''' </summary>
        <EnumDescription("Vendor Entity Item Deleted")>
        VendorEntityItemDeleted = 100

        <EnumDescription("Vendor Entity Item Cloned")>
        VendorEntityItemCloned = 101

        <EnumDescription("Vendor Entity Item Reinstated")>
        VendorEntityItemReinstated = 122

        <EnumDescription("Vendor Entity Item In Use Updated")>
        VendorEntityItemInUseUpdated = 123

        <EnumDescription("Entity Location Added")>
        EntityLocationAdded = 158

        <EnumDescription("Entity Location Moved")>
        EntityLocationMoved = 159

        <EnumDescription("Entity Location Deleted")>
        EntityLocationDeleted = 160

        <EnumDescription("Entity Location Renamed")>
        EntityLocationRenamed = 161

        <EnumDescription("Entity Location Status Changed")>
        EntityLocationStatusChanged = 162

        <EnumDescription("Entity Location Item Added")>
        EntityLocationItemAdded = 163

        <EnumDescription("Entity Location Item Moved")>
        EntityLocationItemMoved = 164

        <EnumDescription("Entity Location Item Deleted")>
        EntityLocationItemDeleted = 165

        <EnumDescription("Inventory Travel Path Cloned")>
        InventoryTravelPathCloned = 166

        ''' <summary>
        ''' The three members that follow (205, 206, 209) continue the inventory group above, but
        ''' their values are interleaved with invoice reconciliation (202 to 204) and banking (207,
        ''' 208).
        ''' </summary>
        <EnumDescription("Store Inventory Cost Updated")>
        StoreInventoryCostUpdated = 205

        <EnumDescription("Write Off Stock Authorised")>
        WriteOffStockAuthorised = 206

        <EnumDescription("Vendor Entity Item Price Update")>
        VendorEntityItemPriceUpdate = 209

        ' 96,108,109 Cash Management
        <EnumDescription("Banking Deposit Dispatched")>
        BankingDepositDispatched = 96
        <EnumDescription("CashUp Created")>
        CashUpCreated = 107
        <EnumDescription("CashUp Deleted")>
        CashUpDeleted = 108
        <EnumDescription("CashUp Updated")>
        CashUpUpdated = 109
        <EnumDescription("CashUp Authorisation Failed")>
        CashUpAuthorisationFailed = 116
        <EnumDescription("CashUp Authorisation Succeeded")>
        CashUpAuthorisationSucceeded = 117
        <EnumDescription("Starting Float Authorisation Failed")>
        StartingFloatAuthorisationFailed = 118
        <EnumDescription("Starting Float Authorisation Succeeded")>
        StartingFloatAuthorisationSucceeded = 119
        <EnumDescription("CashUp Authorisation Override")>
        CashUpAuthorisationOverride = 152
        <EnumDescription("CashUp Released")>
        CashUpReleased = 153
        <EnumDescription("Banking Unauthorise")>
        BankingUnauthorised = 154

        ' 187,188 Offline Cash Manager Float Events
        <EnumDescription("Cashup Add Store Float")>
        CashupAddStoreFloat = 187
        ''' <summary>
        ''' The float pair 187 and 188 sits numerically between the fuel codes ending at 186 and
        ''' SyncOnOrderQty at 189.
        ''' </summary>
        <EnumDescription("Cashup Remove Store Float")>
        CashupRemoveStoreFloat = 188

        <EnumDescription("Banking Updated")>
        BankingUpdated = 196

        <EnumDescription("Banking Deposit Variance")>
        BankingDepositVariance = 207

        <EnumDescription("Banking Witness")>
        BankingWitness = 208

        ' 97,98,99 Sales Item & Generic Costs
        <EnumDescription("Sales Item Inserted")>
        SalesItemInserted = 97

        <EnumDescription("Sales Item Updated")>
        SalesItemUpdated = 98

        <EnumDescription("Generic Cost Updated")>
        GenericCostUpdated = 99

        ' 102,103 Live Link
        <EnumDescription("Closing Stock Generated")>
        ClosingStockGenerated = 102
        <EnumDescription("Closing Stock Generation Error")>
        ClosingStockGeneratedError = 103

        ' 104,105,106 Order Events
        <EnumDescription("Process Shipping Note")>
        ProcessShippingNote = 104

        <EnumDescription("Simple Order Receive")>
        SimpleOrderReceive = 105

        ''' <summary>
        ''' The description text says receiving date, while the member name reads
        ''' ScheduledReceiveDate. Stored data holds only the number 106, so either wording maps to
        ''' the same code.
        ''' </summary>
        <EnumDescription("Scheduled Order Receiving Date Extended")>
        OrderScheduledReceiveDateExtended = 106


        ' 112,113 Live Link Activation Events
        <EnumDescription("LiveLink Activation Information")>
        LiveLinkActivationInformation = 112
        <EnumDescription("LiveLink Activation Error")>
        LiveLinkActivationError = 113

        ' 120,121 Deleted Dashboard Events (Unused)
        <EnumDescription("Dashboard Deleted")>
        DashboardDeleted = 120
        <EnumDescription("Dashboard Created")>
        DashboardCreated = 121

        ' 125-130 Configuration Manager
        <EnumDescription("Template Added")>
        Configuration_TemplateAdded = 125
        <EnumDescription("Setting Added to Template")>
        Configuration_SettingAddedToTemplate = 126
        <EnumDescription("Setting Removed from Template")>
        Configuration_SettingRemovedFromTemplate = 127
        <EnumDescription("Setting Value Changed")>
        Configuration_SettingValueChanged = 128
        <EnumDescription("Setting Template Assigned to Store")>
        Configuration_SettingTemplateAssignedToStore = 129
        <EnumDescription("Setting Template Removed from Store")>
        Configuration_SettingTemplateRemovedFromStore = 130
        <EnumDescription("Setting Default Value Changed")>
        Configuration_SettingDefaultValueChanged = 173

        ' Remove Unused Items
        <EnumDescription("Remove Unused Items Task")>
        RemoveUnusedItems = 110
        <EnumDescription("Remove Unused Items Task Error")>
        RemoveUnusedItemsError = 111
        <EnumDescription("Remove Unused Items - Item Inactive ")>
        RemoveUnusedItems_ItemInactive = 131
        <EnumDescription("Remove Unused Items - VendorCode Discontinued ")>
        RemoveUnusedItems_VendorCodeDiscontinued = 132

        ' Ordering
        <EnumDescription("Item Added To Invoiced Order")>
        Ordering_ItemAddedToInvoicedOrder = 133
        <EnumDescription("Purchase Order Created")>
        Ordering_PurchaseOrderCreated = 134
        <EnumDescription("Purchase Order Authorised")>
        Ordering_PurchaseOrderAuthorised = 135
        <EnumDescription("Purchase Order Cancelled")>
        Ordering_PurchaseOrderCancelled = 136
        <EnumDescription("Purchase Order Add New Item Update")>
        Ordering_PurchaseOrderAddNewItemUpdate = 137
        <EnumDescription("Purchase Order Change The Apply Date")>
        Ordering_PurchaseOrderChangeTheApplyDate = 138
        <EnumDescription("Purchase Order Return")>
        Ordering_PurchaseOrderReturn = 139
        <EnumDescription("Purchase Order Received")>
        Ordering_PurchaseOrderReceived = 140
        <EnumDescription("Purchase Order EMailed To Vendor")>
        Ordering_PurchaseOrderEMailedToVendor = 141
        <EnumDescription("Purchase Order Electronically Transmitted To Vendor")>
        Ordering_PurchaseOrderElectronicallyTransmittedToVendor = 142
        <EnumDescription("Purchase Order Correct Receive For Invoiced Order")>
        Ordering_CorrectReceiveForInvoicedOrder = 143
        ''' <summary>
        ''' SyncOnOrderQty has no Ordering_ prefix, unlike its neighbours, and takes 189 rather than
        ''' a value in the 133 to 143 range used by the other ordering members here.
        ''' </summary>
        <EnumDescription("Purchase Order Sync On Order Quantity")>
        SyncOnOrderQty = 189

        ' Workflow
        <EnumDescription("Workflow Started")>
        Workflow_WorkflowStarted = 144
        <EnumDescription("Task Started")>
        Workflow_TaskStarted = 145
        <EnumDescription("Task Completed")>
        Workflow_TaskCompleted = 146
        <EnumDescription("Workflow Completed")>
        Workflow_WorkflowCompleted = 147
        <EnumDescription("Task Override")>
        Workflow_TaskOverride = 148
        <EnumDescription("Task Rollback")>
        Workflow_TaskRollback = 149
        <EnumDescription("Task Mark As Complete")>
        Workflow_TaskMarkAsComplete = 150
        <EnumDescription("Task Error")>
        Workflow_TaskError = 151
        <EnumDescription("Workflow Rollback")>
        Workflow_Rollback = 152

        ' 155 Budget Maintenance Events
        <EnumDescription("Delete Budget")>
        BudgetMaintenance_DeleteBudget = 155

        <EnumDescription("import Budget")>
        BudgetMaintenance_ImportBudget = 156

        <EnumDescription("Transfer Budget")>
        BudgetMaintenance_TransferBudget = 157

        ' Loyalty
        <EnumDescription("Adjust Loyalty Points")>
        Loyalty_AdjustLoyaltyPoints = 167

        <EnumDescription("Add Loyalty Benefits")>
        Loyalty_AddLoyaltyBenefits = 190

        <EnumDescription("Batch Cards Activations")>
        Loyalty_BatchCardsActivations = 195

        <EnumDescription("Loyalty Benefit Redemption")>
        Loyalty_BenefitRedemption = 210

        <EnumDescription("Loyalty Process Stored Value")>
        Loyalty_ProcessStoredValue = 227

        ' Period Close 
        <EnumDescription("Period Close Event")>
        PeriodCloseEvent = 168

        <EnumDescription("Period Close Error")>
        PeriodCloseError = 169

        <EnumDescription("Period Close Warning")>
        PeriodCloseWarning = 170

        <EnumDescription("Period Close Validation Status Updated")>
        PeriodCloseValidationStatusUpdated = 228

        ' System Rule
        <EnumDescription("Rule Created")>
        SystemRule_RuleCreated = 171

        <EnumDescription("Rule Updated")>
        SystemRule_RuleUpdated = 172

        ' Sales Adjustment
        <EnumDescription("Adjustment Added")>
        SalesAdjustmentCreated = 174

        <EnumDescription("Adjustment Updated")>
        SalesAdjustmentUpdated = 175

        <EnumDescription("Adjustment Deleted")>
        SalesAdjustmentDeleted = 176

        ' 177 - 186 Fuel Manager
        <EnumDescription("Fuel Event Added")>
        FuelEventAdded = 177
        <EnumDescription("Fuel Event Updated")>
        FuelEventUpdated = 178
        <EnumDescription("Fuel Event Deleted")>
        FuelEventDeleted = 179
        <EnumDescription("Fuel Config Added")>
        FuelConfigAdded = 180
        <EnumDescription("Fuel Cofnig Updated")>
        FuelConfigUpdated = 181
        <EnumDescription("Fuel Config Deleted")>
        FuelConfigDeleted = 182
        <EnumDescription("Fuel Tank Recon Authorized")>
        FuelTankReconAuthorized = 183
        <EnumDescription("Fuel Tank Recon Un-Authorized")>
        FuelTankReconUnAuthorized = 184
        <EnumDescription("Fuel Meter Recon Authorized")>
        FuelMeterReconAuthorized = 185
        <EnumDescription("Fuel Meter Recon Un-Authorized")>
        FuelMeterReconUnAuthorized = 186

        'Web Service Calls
        <EnumDescription("Web Service Called")>
        WebServiceCalled = 191

        'Fore Cast
        <EnumDescription("Forecast Adjustment Created")>
        ForecastAdjustmentCreated = 192
        <EnumDescription("Forecast Adjustment Updated")>
        ForecastAdjustmentUpdated = 193
        <EnumDescription("Forecast Adjustment Deleted")>
        ForecastAdjustmentDeleted = 194

        'Calender
        <EnumDescription("Calendar Item Inserted")>
        CalendarItemInserted = 197
        <EnumDescription("Calendar Item Edited")>
        CalendarItemEdited = 198
        <EnumDescription("Calendar Item Deleted")>
        CalendarItemDeleted = 199

        ' Invoice Reconciliation.  TFS 19060
        <EnumDescription("Invoice Reconciliation Inserted")>
        InvoiceReconciliationInserted = 202
        <EnumDescription("Invoice Reconciliation Updated")>
        InvoiceReconciliationUpdated = 203
        <EnumDescription("Invoice Reconciliation Deleted")>
        InvoiceReconciliationDeleted = 204

        'Credit Memo
        <EnumDescription("Credit Memo Inserted")>
        CreditMemoInserted = 211
        <EnumDescription("Credit Memo Updated")>
        CreditMemoUpdated = 212
        <EnumDescription("Credit Memo Deleted")>
        CreditMemoDeleted = 213
        <EnumDescription("Credit Memo Detail Inserted")>
        CreditMemoDetailInserted = 214
        <EnumDescription("Credit Memo Detail Updated")>
        CreditMemoDetailUpdated = 215
        <EnumDescription("Credit Memo Detail Deleted")>
        CreditMemoDetailDeleted = 216
        <EnumDescription("Credit Memo Communication Inserted")>
        CreditMemoCommunicationInserted = 217
        <EnumDescription("Credit Memo Communication Updated")>
        CreditMemoCommunicationUpdated = 218
        <EnumDescription("Credit Memo Communication Deleted")>
        CreditMemoCommunicationDeleted = 219
        <EnumDescription("Credit Memo Type Inserted")>
        CreditMemoTypeInserted = 220
        <EnumDescription("Credit Memo Type Updated")>
        CreditMemoTypeUpdated = 221
        <EnumDescription("Credit Memo Type Deleted")>
        CreditMemoTypeDeleted = 222

        ' Entity Sales Item
        <EnumDescription("Entity Sales Item Cloned")>
        EntitySalesItemCloned = 224

        ' Vendor
        <EnumDescription("Vendor Entity Cloned")>
        VendorEntityCloned = 226

        ' Offline Client
        <EnumDescription("LiveLink Connection Available")>
        LiveLinkConnectionAvailable = 229
        <EnumDescription("LiveLink Connection Unavailable")>
        LiveLinkConnectionUnavailable = 230

        ' Offline Cash Manager
        <EnumDescription("Offline Cash Manager Launched")>
        OfflineCashManagerLaunched = 231
        <EnumDescription("Offline Cash Manager Forced Offline")>
        OfflineCashManagerForcedOffline = 232
        <EnumDescription("Offline Cash Manager Offline Session Extended")>
        OfflineCashManagerOfflineSessionExtended = 233
        <EnumDescription("Offline Cash Manager Available")>
        OfflineCashManagerAvailable = 234
        <EnumDescription("Offline Cash Manager Unavailable")>
        OfflineCashManagerUnavailable = 235
    End Enum


    ''' <summary>
    ''' Builds the event's display text on every read. It casts the stored Short to AuditEvent and
    ''' asks EnumUtils for that member's description. For example, AuditEventID 96 becomes
    ''' AuditEvent.BankingDepositDispatched, whose attribute text is Banking Deposit Dispatched. The
    ''' property has no setter, so XmlSerializer skips it. It is also absent from FieldInfo,
    ''' PropertyInformation and Items.
    ''' </summary>
    Public ReadOnly Property AuditEventType As String
        Get
            ' CType from Short to an enum does not check membership. A code with no member, such
            ' as the Short.MinValue held by Empty or a value in the unused 14 to 25 range, still
            ' reaches GetDescription as an unnamed value.
            Return EnumUtils(Of AuditEvent).GetDescription(CType(AuditEventID, AuditEvent))
        End Get
    End Property

    ''' <summary>
    ''' Works the same way as AuditEventType, but for the category code. For example,
    ''' AuditCategoryID 11 casts to AuditCategory.CashManagement, whose display text is Cash
    ''' Management.
    ''' </summary>
    Public ReadOnly Property AuditCategoryType As String
        Get
            Return EnumUtils(Of AuditCategory).GetDescription(CType(AuditCategoryID, AuditCategory))
        End Get
    End Property

#End Region

#Region "  AuditItem Constants "


#End Region

#Region "  AuditItem Members "

    ''' <summary>
    ''' DebuggerBrowsable Never hides each backing field from the debugger's variable windows, so
    ''' the debugger shows the matching public property without a duplicate field entry.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _auditID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _auditDateTime As DateTime
    ''' <summary>
    ''' Holds the raw category code. Nothing here checks it against AuditCategory, so any Short can
    ''' be stored, including values with no member.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _auditCategoryID As Short
    ''' <summary>
    ''' Holds the raw event code, also unchecked. Nothing here ties it to the category either, so an
    ''' item can carry an event code from a different group than its category.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _auditEventID As Short
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _auditTitle As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _auditDetails As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _userName As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _fullName As String
    ''' <summary>
    ''' Entity IDs use Integer.MinValue as their no-value marker in the reader constructor, the
    ''' dictionary constructor and Empty, while the parameterless constructor leaves them at 0.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _userEntityID As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _userEntity As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _eventEntityID As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _eventEntity As String
    ''' <summary>
    ''' This is a second timestamp, separate from _auditDateTime. Both fall back to
    ''' MxConstants.DATETIME_NULL when the source row or dictionary gives no value.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _eventEntityLocalDateTime As DateTime
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _sourceIP As String
    ''' <summary>
    ''' This is only a stored flag. Nothing in this class loads or counts child records; the value
    ''' comes from the HasChildren column or key, or from a setter.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _hasChildren as Boolean

    ''' <summary>
    ''' Backs the Empty property. It stays Nothing until Empty is first read and then keeps that one
    ''' instance for all later reads.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private Shared _empty As AuditItem = Nothing

    ''' <summary>
    ''' Holds the cached name-to-value snapshot built by Items. Every property setter resets it to
    ''' Nothing, and that is what stops Items from returning stale values. A new setter that skipped
    ''' this step would let Items keep reporting the old value.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

#End Region

#Region "  AuditItem Public Properties "

    ''' <summary>
    ''' Every setter in this region follows the same two steps: store the value, then drop the Items
    ''' cache so the next Items read rebuilds it.
    ''' </summary>
    Public Property AuditID() As Long
        Get
            Return _auditID
        End Get
        Set(ByVal value As Long)
            _auditID = value
            ' The cache is cleared even when the new value equals the old one, so any assignment
            ' leads to a full rebuild on the next Items read.
            _items = Nothing
        End Set
    End Property

    Public Property AuditDateTime() As DateTime
        Get
            Return _auditDateTime
        End Get
        Set(ByVal value As DateTime)
            _auditDateTime = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Accepts any Short. AuditCategoryType turns it into text later, so an out-of-range code is
    ''' only noticed when the description is requested.
    ''' </summary>
    Public Property AuditCategoryID() As Short
        Get
            Return _auditCategoryID
        End Get
        Set(ByVal value As Short)
            _auditCategoryID = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Accepts any Short, like AuditCategoryID. AuditEventType reads this value on every access, so
    ''' changing it also changes the event text returned afterwards.
    ''' </summary>
    Public Property AuditEventID() As Short
        Get
            Return _auditEventID
        End Get
        Set(ByVal value As Short)
            _auditEventID = value
            _items = Nothing
        End Set
    End Property

    Public Property AuditTitle() As String
        Get
            Return _auditTitle
        End Get
        Set(ByVal value As String)
            _auditTitle = value
            _items = Nothing
        End Set
    End Property

    Public Property AuditDetails() As String
        Get
            Return _auditDetails
        End Get
        Set(ByVal value As String)
            _auditDetails = value
            _items = Nothing
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return _userName
        End Get
        Set(ByVal value As String)
            _userName = value
            _items = Nothing
        End Set
    End Property

    Public Property FullName() As String
        Get
            Return _fullName
        End Get
        Set(ByVal value As String)
            _fullName = value
            _items = Nothing
        End Set
    End Property

    Public Property UserEntityID() As Integer
        Get
            Return _userEntityID
        End Get
        Set(ByVal value As Integer)
            _userEntityID = value
            _items = Nothing
        End Set
    End Property

    Public Property UserEntity() As String
        Get
            Return _userEntity
        End Get
        Set(ByVal value As String)
            _userEntity = value
            _items = Nothing
        End Set
    End Property

    Public Property EventEntityID() As Integer
        Get
            Return _eventEntityID
        End Get
        Set(ByVal value As Integer)
            _eventEntityID = value
            _items = Nothing
        End Set
    End Property

    Public Property EventEntity() As String
        Get
            Return _eventEntity
        End Get
        Set(ByVal value As String)
            _eventEntity = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' The setter's parameter is spelled Value rather than value. Visual Basic names are
    ''' case-insensitive, so this setter behaves exactly like the others.
    ''' </summary>
    Public Property EventEntityLocalDateTime() As DateTime
        Get
            Return _eventEntityLocalDateTime
        End Get
        Set(ByVal Value As DateTime)
            _eventEntityLocalDateTime = Value
            _items = Nothing
        End Set
    End Property

    Public Property SourceIP() As String
        Get
            Return _sourceIP
        End Get
        Set(ByVal value As String)
            _sourceIP = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Assigning HasChildren clears the Items cache like every other setter, even though the flag
    ''' is the last entry in the dictionary.
    ''' </summary>
    Public Property HasChildren() As Boolean
        Get
            Return _hasChildren
        End Get
        Set(ByVal value As Boolean)
            _hasChildren = value
            _items = Nothing
        End Set
    End Property

#End Region

#Region "  AuditItem Construction "

    ''' <summary>
    ''' Leaves every field at its language default (0, Nothing, False and the default DateTime), not
    ''' at the MinValue and DATETIME_NULL markers used elsewhere. Empty builds on this constructor
    ''' and then sets those markers through the properties.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Copies each argument straight into its field without going through the setters. _items is
    ''' still Nothing at this point, so there is no cache to clear. The base class's parameterless
    ''' constructor runs implicitly before these assignments.
    ''' </summary>
    Public Sub New( _
        ByVal auditID As Long, _
        ByVal auditDateTime As DateTime, _
        ByVal auditCategoryID As Short, _
        ByVal auditEventID As Short, _
        ByVal auditTitle As String, _
        ByVal auditDetails As String, _
        ByVal userName As String, _
        ByVal fullName As String, _
        ByVal userEntityID As Integer, _
        ByVal userEntity As String, _
        ByVal eventEntityID As Integer, _
        ByVal eventEntity As String, _
        ByVal eventEntityLocalDateTime As DateTime, _
        ByVal sourceIP As String, _
        ByVal hasChildren As Boolean _
        )

        _auditID = auditID
        _auditDateTime = auditDateTime
        _auditCategoryID = auditCategoryID
        _auditEventID = auditEventID
        _auditTitle = auditTitle
        _auditDetails = auditDetails
        _userName = userName
        _fullName = fullName
        _userEntityID = userEntityID
        _userEntity = userEntity
        _eventEntityID = eventEntityID
        _eventEntity = eventEntity
        _eventEntityLocalDateTime = eventEntityLocalDateTime
        _sourceIP = sourceIP
        _hasChildren = hasChildren
    End Sub

    ''' <summary>
    ''' Reads the reader's current row by column name through MxDataUtility.TryGetValueFromReader,
    ''' passing a fallback value for each column. The fallbacks are the MinValue of the numeric
    ''' type, MxConstants.DATETIME_NULL for dates, Nothing for strings and False for the flag. The
    ''' constructor never calls Read, so the caller must position the reader on a row first.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _auditID = MxDataUtility.TryGetValueFromReader(reader, "AuditID", Long.MinValue)
        _auditDateTime = MxDataUtility.TryGetValueFromReader(reader, "AuditDateTime", MxConstants.DATETIME_NULL)
        _auditCategoryID = MxDataUtility.TryGetValueFromReader(reader, "AuditCategoryID", Short.MinValue)
        _auditEventID = MxDataUtility.TryGetValueFromReader(reader, "AuditEventID", Short.MinValue)
        ' String fields name the type argument explicitly because a Nothing fallback gives the
        ' compiler no type to infer the result from.
        _auditTitle = MxDataUtility.TryGetValueFromReader(Of String)(reader, "AuditTitle", Nothing)
        _auditDetails = MxDataUtility.TryGetValueFromReader(Of String)(reader, "AuditDetails", Nothing)
        _userName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "UserName", Nothing)
        _fullName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "FullName", Nothing)
        _userEntityID = MxDataUtility.TryGetValueFromReader(reader, "UserEntityID", Integer.MinValue)
        _userEntity = MxDataUtility.TryGetValueFromReader(Of String)(reader, "UserEntity", Nothing)
        _eventEntityID = MxDataUtility.TryGetValueFromReader(reader, "EventEntityID", Integer.MinValue)
        _eventEntity = MxDataUtility.TryGetValueFromReader(Of String)(reader, "EventEntity", Nothing)
        _eventEntityLocalDateTime = MxDataUtility.TryGetValueFromReader(reader, "EventEntityLocalDateTime", MxConstants.DATETIME_NULL)
        _sourceIP = MxDataUtility.TryGetValueFromReader(Of String)(reader, "SourceIP", Nothing)
        _hasChildren = MxDataUtility.TryGetValueFromReader(reader, "HasChildren", False)

        ' With the default True, the reader is closed after this one row. Code that builds one
        ' AuditItem per row in a loop must pass False and close the reader itself once the loop
        ' ends.
        If closeAfterRead = True Then
            reader.Close()
        End If

    End Sub

    ''' <summary>
    ''' Uses the same fifteen keys as the reader constructor and the same numeric and date
    ''' fallbacks. Missing strings, however, become String.Empty instead of Nothing, so an item
    ''' built from a dictionary and one built from a reader can differ for the same absent value.
    ''' Code that tests these strings must allow for both.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        ' The key names match the ones Items produces, and Items returns a Dictionary(Of String,
        ' Object), which implements IDictionary. Another item's Items result can therefore be
        ' passed straight to this constructor.
        _auditID = MxDataUtility.TryGetValueFromDictionary(dictionary, "AuditID", Long.MinValue)
        _auditDateTime = MxDataUtility.TryGetValueFromDictionary(dictionary, "AuditDateTime", MxConstants.DATETIME_NULL)
        _auditCategoryID = MxDataUtility.TryGetValueFromDictionary(dictionary, "AuditCategoryID", Short.MinValue)
        _auditEventID = MxDataUtility.TryGetValueFromDictionary(dictionary, "AuditEventID", Short.MinValue)
        _auditTitle = MxDataUtility.TryGetValueFromDictionary(dictionary, "AuditTitle", String.Empty)
        _auditDetails = MxDataUtility.TryGetValueFromDictionary(dictionary, "AuditDetails", String.Empty)
        _userName = MxDataUtility.TryGetValueFromDictionary(dictionary, "UserName", String.Empty)
        _fullName = MxDataUtility.TryGetValueFromDictionary(dictionary, "FullName", String.Empty)
        _userEntityID = MxDataUtility.TryGetValueFromDictionary(dictionary, "UserEntityID", Integer.MinValue)
        _userEntity = MxDataUtility.TryGetValueFromDictionary(dictionary, "UserEntity", String.Empty)
        _eventEntityID = MxDataUtility.TryGetValueFromDictionary(dictionary, "EventEntityID", Integer.MinValue)
        _eventEntity = MxDataUtility.TryGetValueFromDictionary(dictionary, "EventEntity", String.Empty)
        _eventEntityLocalDateTime = MxDataUtility.TryGetValueFromDictionary(dictionary, "EventEntityLocalDateTime", MxConstants.DATETIME_NULL)
        _sourceIP = MxDataUtility.TryGetValueFromDictionary(dictionary, "SourceIP", String.Empty)
        _hasChildren = MxDataUtility.TryGetValueFromDictionary(dictionary, "HasChildren", False)
    End Sub

#End Region

#Region "  AuditItem Public Methods "

    ''' <summary>
    ''' Builds the dictionary once and hands out that same instance until a setter clears _items.
    ''' Keys are the property names, and values are boxed copies of the fields taken when the
    ''' dictionary was built. Because the cached instance is returned directly, a caller that adds
    ''' or changes entries alters what later Items reads return, until the next property assignment
    ''' discards it.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            ' This Nothing check is the only trigger for a rebuild. Every constructor leaves
            ' _items as Nothing, so the first Items read on any new item builds the dictionary.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                ' Dictionary.Add throws ArgumentException on a repeated key, so a new field added
                ' here needs a key that is not already in this list.
                _items.Add("AuditID", _auditID)
                _items.Add("AuditDateTime", _auditDateTime)
                _items.Add("AuditCategoryID", _auditCategoryID)
                _items.Add("AuditEventID", _auditEventID)
                _items.Add("AuditTitle", _auditTitle)
                _items.Add("AuditDetails", _auditDetails)
                _items.Add("UserName", _userName)
                _items.Add("FullName", _fullName)
                _items.Add("UserEntityID", _userEntityID)
                _items.Add("UserEntity", _userEntity)
                _items.Add("EventEntityID", _eventEntityID)
                _items.Add("EventEntity", _eventEntity)
                _items.Add("EventEntityLocalDateTime", _eventEntityLocalDateTime)
                _items.Add("SourceIP", _sourceIP)
                _items.Add("HasChildren", _hasChildren)
            End If
            Return _items
        End Get
    End Property
#End Region

#Region "  AuditItem Public Static Methods "

    ''' <summary>
    ''' Returns one shared instance, created on first read and reused afterwards. Its numeric fields
    ''' are at MinValue, its dates at MxConstants.DATETIME_NULL, its strings empty and HasChildren
    ''' False. Because its properties remain settable, assigning to any property of Empty changes it
    ''' for every later caller.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As AuditItem
        Get
            If _empty Is Nothing Then
                _empty = New AuditItem()
                ' The values are set through the properties, so each assignment clears _items.
                ' That is harmless here, because no Items read can have happened on this new
                ' instance yet.
                With _empty
                    .AuditID = Long.MinValue
                    .AuditDateTime = MxConstants.DATETIME_NULL
                    .AuditCategoryID = Short.MinValue
                    .AuditEventID = Short.MinValue
                    ' Strings use String.Empty, matching the dictionary constructor rather than
                    ' the Nothing that the reader constructor falls back to.
                    .AuditTitle = String.Empty
                    .AuditDetails = String.Empty
                    .UserName = String.Empty
                    .FullName = String.Empty
                    .UserEntityID = Integer.MinValue
                    .UserEntity = String.Empty
                    .EventEntityID = Integer.MinValue
                    .EventEntity = String.Empty
                    .EventEntityLocalDateTime = MxConstants.DATETIME_NULL
                    .SourceIP = String.Empty
                    .HasChildren = False
                End With
            End If
            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' Each entry pairs two names with the field's .NET type. Both names are identical for every
    ''' field here, and the types match the backing fields: Long for AuditID, Short for the two
    ''' codes, Integer for the entity IDs, DateTime, String and Boolean for the rest. The order
    ''' follows Items, the constructors and PropertyInformation.
    ''' </summary>
    Private Shared _fieldInfo As FieldInformation() = _
     {New FieldInformation("AuditID", "AuditID", GetType(Long)), _
     New FieldInformation("AuditDateTime", "AuditDateTime", GetType(DateTime)), _
     New FieldInformation("AuditCategoryID", "AuditCategoryID", GetType(Short)), _
     New FieldInformation("AuditEventID", "AuditEventID", GetType(Short)), _
     New FieldInformation("AuditTitle", "AuditTitle", GetType(String)), _
     New FieldInformation("AuditDetails", "AuditDetails", GetType(String)), _
     New FieldInformation("UserName", "UserName", GetType(String)), _
     New FieldInformation("FullName", "FullName", GetType(String)), _
     New FieldInformation("UserEntityID", "UserEntityID", GetType(Integer)), _
     New FieldInformation("UserEntity", "UserEntity", GetType(String)), _
     New FieldInformation("EventEntityID", "EventEntityID", GetType(Integer)), _
     New FieldInformation("EventEntity", "EventEntity", GetType(String)), _
     New FieldInformation("EventEntityLocalDateTime", "EventEntityLocalDateTime", GetType(DateTime)), _
     New FieldInformation("SourceIP", "SourceIP", GetType(String)), _
     New FieldInformation("HasChildren", "HasChildren", GetType(Boolean))}

    ''' <summary>
    ''' Returns the shared array itself, not a copy. Changes to its elements are therefore seen by
    ''' every caller and by all later reads of FieldInfo.
    ''' </summary>
    Public Shared ReadOnly Property FieldInfo() As FieldInformation()
        Get
            Return _fieldInfo
        End Get
    End Property

    ''' <summary>
    ''' Builds a fresh collection on every call by looking up each property by name through
    ''' reflection. Type.GetProperty returns Nothing for a name that no longer exists. Renaming a
    ''' property without updating its string here therefore passes Nothing to Add, instead of
    ''' failing at compile time.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim retVal As New PropertyInfoCollection()
        Dim auditItemType As Type = GetType(AuditItem)
        ' The names here must match the public property names exactly, because GetProperty's
        ' default lookup is case-sensitive.
        retVal.Add(auditItemType.GetProperty("AuditID"))
        retVal.Add(auditItemType.GetProperty("AuditDateTime"))
        retVal.Add(auditItemType.GetProperty("AuditCategoryID"))
        retVal.Add(auditItemType.GetProperty("AuditEventID"))
        retVal.Add(auditItemType.GetProperty("AuditTitle"))
        retVal.Add(auditItemType.GetProperty("AuditDetails"))
        retVal.Add(auditItemType.GetProperty("UserName"))
        retVal.Add(auditItemType.GetProperty("FullName"))
        retVal.Add(auditItemType.GetProperty("UserEntityID"))
        retVal.Add(auditItemType.GetProperty("UserEntity"))
        retVal.Add(auditItemType.GetProperty("EventEntityID"))
        retVal.Add(auditItemType.GetProperty("EventEntity"))
        retVal.Add(auditItemType.GetProperty("EventEntityLocalDateTime"))
        retVal.Add(auditItemType.GetProperty("SourceIP"))
        ' AuditEventType, AuditCategoryType and Items are public properties too but are not added,
        ' so the collection covers only the fifteen stored fields, in the same order as FieldInfo.
        retVal.Add(auditItemType.GetProperty("HasChildren"))
        Return retVal
    End Function

#End Region

End Class
