' Declares the contract for the Dmpc manager that an IDmpcScreen reaches through its Manager
' property: current store time, projection, manager and screen state, item, action and level
' collections, alarm settings and cooker lookups. Lifecycle calls such as Start, Stop, ResetData,
' LoadActions, UpdateProjections and ProcessSales are paired with events for starting, ticks and
' each change to an action.
Imports RENVATEC.Utilities

Public Interface IDmpcManager

#Region " Properties "
    Property CurrentStoreTime As DateTime
    Property CurrentProjection As DmpcProjection
    Property SalesProcessed As Boolean
    Property State As DmpcManagerState
    ReadOnly Property Items() As DmpcItemCollection
    Property AlarmManager() As AlarmManager
    ReadOnly Property AutoResetChecker() As DmpcResetChecker
    ReadOnly Property CookerTimes As ProjectionCookerTimeList
    Property Actions As DmpcActionCollection
    ReadOnly Property LogWasteToServer As Boolean
    ReadOnly Property WasteExtension As Integer
    ReadOnly Property ItemLevels As DmpcItemStatusCollection
    ReadOnly Property BaseInterval As Int16
    Property ScreenState As DmpcScreenState
    ReadOnly Property NearbyDropWindow As Integer
    ReadOnly Property CookProportion As Integer

#End Region

#Region " Methods "
    Sub SaveDrop(drop As DropAction)
    Function GetUnit(itemId As Integer, action As String) As String
    Function GetLastDrop(currentTime As DateTime, itemId As Integer) As DropAction
    Function GetBackorderTotal() As Integer
    ''' <summary>
    ''' Nullable return, so callers must be ready for Nothing.
    ''' </summary>
    Function GetOldestBackorderTime() As DateTime?
    Function ListAllAlarmActionSettings() As AlarmActionSettingCollection
    Sub SaveAllAlarmActionSettings(settings As AlarmActionSettingCollection)
    Function GetCookerTime(ByVal action As DmpcAction) As ProjectionCookerTime
    Function GetIntervalForCurrentTime() As DateTime
    ''' <summary>
    ''' Returns an Integer and also writes capacity and alternateTimeSlot back through ByRef, so
    ''' callers must pass variables, not expressions, to receive those values.
    ''' </summary>
    Function GetCooker(itemID As Integer,
                 requiredTime As DateTime,
                 currentTime As DateTime,
                 ByRef capacity As Double,
                 ByRef alternateTimeSlot As DateTime) As Integer
    Sub RefreshCurrentLevels()
    Sub ResetData()
    Sub Start()
    ''' <summary>
    ''' Stop is bracketed because it is a Visual Basic keyword.
    ''' </summary>
    Sub [Stop]()
    Sub LoadActions()
    Sub UpdateProjections()
    Sub UpdateActions()
    Sub ProcessSales(ignoreBackOrders As Boolean)
    Sub ProcessSales(ignoreBackOrders As Boolean, forceAll As Boolean)
#End Region

#Region " Events "
    Event ManagerStarted As EventHandler
    Event ActionAdded As ActionEventHandler
    Event ActionPerformed As ActionEventHandler
    Event ActionDismissed As ActionEventHandler
    Event ActionDue As ActionEventHandler
    Event ActionsRefreshing As EventHandler
    Event Tick As EventHandler
#End Region

End Interface
