Imports System.Xml.Serialization
Imports RENVATEC.Utilities

<Serializable()>
Partial Public Class ActionItem
    Inherits Brinofen.Common.Domain.EntityBase

    ''' <summary>
    ''' Values are stored as Short in ActionTypeID and loaded back from rows, so renumbering a
    ''' member changes what existing rows mean. The EnumDescription text is the display name and can
    ''' differ from the member name, as Forecast shows "Projection Adjustment". Icon takes the first
    ''' letter of the member name, so renaming a member can change its icon.
    ''' </summary>
    Public Enum ActionType As Short
        ''' <summary>
        ''' None is zero, the default of any ActionType field, so an instance from New() already
        ''' holds it. The reader, dictionary and Empty also fall back to it, so a None value alone
        ''' does not show whether a type was ever supplied.
        ''' </summary>
        <EnumDescription("None")> None = 0
        <EnumDescription("Generic")> Generic = 1
        <EnumDescription("Order")> Order = 2
        ''' <summary>
        ''' The display text "Check List" differs from the member name CheckedList. Code that
        ''' matches on display text and code that parses member names with Enum.Parse therefore need
        ''' different strings for the same stored value, 3.
        ''' </summary>
        <EnumDescription("Check List")> CheckedList = 3
        <EnumDescription("Delivery")> Delivery = 4
        <EnumDescription("Report")> Report = 5
        ''' <summary>
        ''' Forecast and Override are separate stored values, 6 and 7, even though their display
        ''' texts both begin with "Projection". Comparing on the display text alone tells them apart
        ''' only by the second word.
        ''' </summary>
        <EnumDescription("Projection Adjustment")> Forecast = 6
        <EnumDescription("Projection Override")> Override = 7
        ''' <summary>
        ''' EODOverride is stored as 8 and shows as "End of Day Override". Code that splits or
        ''' compares member names has to use the short form, not the display text.
        ''' </summary>
        <EnumDescription("End of Day Override")> EODOverride = 8
        <EnumDescription("Vendor Price Update")> VendorPriceUpdate = 9
        <EnumDescription("Pay Cycle")> PayCycle = 10
        ''' <summary>
        ''' PayAdjustment, at 11, is the highest value. A member added after it with the next
        ''' number, 12, leaves every existing stored row meaning what it meant before.
        ''' </summary>
        <EnumDescription("Pay Adjustment")> PayAdjustment = 11
    End Enum

    ''' <summary>
    ''' Status is kept apart from IsActive. A record can be Active here with IsActive False, which
    ''' is exactly what the reader fallbacks, the dictionary fallbacks and Empty give.
    ''' </summary>
    Public Enum StatusType As Short
        ''' <summary>
        ''' Active is zero, the default of any StatusType field, so an instance from New() counts as
        ''' Active before Status is ever assigned.
        ''' </summary>
        Active = 0
        ''' <summary>
        ''' Deleted is the only other named value. No logic in this class branches on Status, so
        ''' setting Deleted changes only the field, the change event and the Items snapshot.
        ''' </summary>
        Deleted = 1
    End Enum

#Region " Fields "

    ''' <summary>
    ''' Backing fields are hidden from the debugger so only the properties show. The constructors
    ''' write these fields directly, bypassing the change events and the Items cache reset done by
    ''' the setters.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _actionItemID As Integer
    ''' <summary>
    ''' Typed as the ActionType enum rather than Short. Items therefore boxes an ActionType value,
    ''' and a consumer testing the boxed type sees the enum, not its underlying Short.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _actionTypeID As ActionType
    ''' <summary>
    ''' EntityID falls back to Long.MinValue, -9223372036854775808, in the reader, the dictionary
    ''' and Empty. A check for an unset EntityID has to compare against that value rather than
    ''' against zero, because zero is only the default of a New() instance.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _entityID As Long
    ''' <summary>
    ''' ZoneID is an Integer, kept apart from the String PriceUpdateZone. The two are stored and
    ''' changed independently, and nothing here converts one into the other.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _zoneID As Integer
    ''' <summary>
    ''' Strings are stored exactly as given, with no trimming, case folding or length limit, in
    ''' every constructor and setter shown here.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _title As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _description As String
    ''' <summary>
    ''' DatePatternID is stored and compared like any other Long. Its fallback is Long.MinValue, so
    ''' an unset pattern ID is a large negative number, not zero.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _datePatternID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _status As StatusType
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _isActive As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _injectWorkFlow As Boolean
    ''' <summary>
    ''' ReminderInMinutes is a plain Integer count with no unit conversion here. Its fallback,
    ''' Integer.MinValue, is -2147483648, so arithmetic such as subtracting it from a time has to
    ''' exclude that value first or the result will be far out of range.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _reminderInMinutes As Integer
    ''' <summary>
    ''' Holds another item's ID with the same Integer type as ActionItemID. Nothing here checks that
    ''' the parent exists, that it differs from this item's own ID, or that parent links do not form
    ''' a loop.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _actionItemIDParent As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _orderTypeID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _vendorID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _orderClassID As Integer
    ''' <summary>
    ''' OrderFrequency is a Short, unlike the neighbouring Integer order fields. Its fallback is
    ''' therefore Int16.MinValue, -32768, and the largest value it can hold is 32767.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _orderFrequency As Short
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _orderRequiredOffset As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _orderPriorDaysToShow As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _deliveryAcceptCutOffHours As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _vendorEntityStandardOrderID As Long
    ''' <summary>
    ''' OrderCutoffMinutes is a Short like OrderFrequency. Its fallback, -32768, lies below any real
    ''' minute count of zero or more, so it can be told apart from a genuine cutoff.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _orderCutoffMinutes As Short
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _checkedListID As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _reportID As Long
    ''' <summary>
    ''' Typed by ReferenceData.ReportTiming. Every fallback and the Empty value for it are CType(0,
    ''' ...), the same zero value a New() instance holds.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _reportTimingID As ReferenceData.ReportTiming
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _forecastAdjustmentTypeID As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _forecastAdjustmentTypeAboveStore As Boolean
    ''' <summary>
    ''' The PriceUpdate fields are read from the same reader or dictionary as the rest. No field
    ''' outside this group depends on their values, and no code here validates them against each
    ''' other.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _priceUpdateVendorCode As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _priceUpdateItemCode As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _priceUpdateVendorItemCode As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _priceUpdateZone As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _priceUpdateDescription As String
    ''' <summary>
    ''' Falls back to Decimal.MinValue, -79228162514264337593543950335, so an unset price is a huge
    ''' negative number rather than zero. Sums or averages over many records have to filter that
    ''' value out before adding.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _priceUpdatePrice As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _priceUpdatePurchaseUOM As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _priceUpdateInventoryUOM As String
    ''' <summary>
    ''' Falls back to Double.MinValue, about -1.8E+308. Multiplying that fallback by any factor
    ''' above 1 gives negative infinity instead of throwing, so an unset factor can quietly spread
    ''' through later arithmetic.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _priceUpdateConversionFactor As Double
    ''' <summary>
    ''' The only nullable field. It can report an absent value as Nothing instead of relying on a
    ''' sentinel such as MinValue.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _priceUpdateEffectiveTo As Date?
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _priceUpdateImportReference As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _priceUpdateStoreNumber As String
    ''' <summary>
    ''' PriceUpdateStatus is a plain Boolean flag, unrelated to the StatusType enum behind Status.
    ''' Its fallback is False everywhere.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _priceUpdateStatus As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _workRestrictionApplies As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _payAdjustmentApplies As Boolean

#End Region

#Region " Properties "

    ''' <summary>
    ''' Each property is Overridable, so a subclass may replace the getter or setter. Items, the
    ''' field-assigning constructors and Empty's defaults still read or write the backing fields
    ''' directly, so an override can make a property disagree with its Items entry.
    ''' </summary>
    Public Overridable Property ActionItemID As Integer
        Get
            Return _actionItemID
        End Get
        Set(value As Integer)
            ' CObj boxes a value type, so it is never Nothing and this test reduces to Not Equals.
            ' Only a real change raises PropertyChanged and clears the Items cache; assigning the
            ' same value does neither. Every value-type property below follows this shape.
            If (CObj(_actionItemID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _actionItemID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_actionItemID) IsNot Nothing)) Then
                ' The field is assigned before OnPropertyChanged runs, so a handler that reads
                ' ActionItemID back gets the new value, even though Items still holds the old one
                ' at that moment.
                _actionItemID = value
                ' The event fires before the cache is cleared, so a handler that reads Items at
                ' this point still gets the snapshot holding the old value.
                OnPropertyChanged("ActionItemID")
                ' Dropping the snapshot makes the next read of Items rebuild it from the current
                ' fields.
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter accepts any ActionType value, including one cast from a number with no member,
    ''' such as CType(12, ActionType). That value is stored and boxed into Items unchecked.
    ''' </summary>
    Public Overridable Property ActionTypeID As ActionType
        Get
            Return _actionTypeID
        End Get
        Set(value As ActionType)
            ' Enum Equals compares the underlying Short values. Assigning Order twice raises one
            ' event, on the first assignment only, and assigning None to a New() instance raises
            ' nothing.
            If (CObj(_actionTypeID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _actionTypeID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_actionTypeID) IsNot Nothing)) Then
                _actionTypeID = value
                OnPropertyChanged("ActionTypeID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property EntityID As Long
        Get
            Return _entityID
        End Get
        Set(value As Long)
            ' A Long assignment such as EntityID = 5 widens the Integer literal to Long before the
            ' comparison. Setting 5 when the field already holds 5L therefore raises nothing.
            If (CObj(_entityID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _entityID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_entityID) IsNot Nothing)) Then
                _entityID = value
                OnPropertyChanged("EntityID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ZoneID As Integer
        Get
            Return _zoneID
        End Get
        Set(value As Integer)
            If (CObj(_zoneID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _zoneID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_zoneID) IsNot Nothing)) Then
                _zoneID = value
                OnPropertyChanged("ZoneID")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing and an empty string are distinct states for Title. Code that displays or compares
    ''' titles has to handle both, since which one appears depends on the constructor used.
    ''' </summary>
    Public Overridable Property Title As String
        Get
            Return _title
        End Get
        Set(value As String)
            ' Null-safe string test: Nothing to "" and "" to Nothing both count as changes. Equals
            ' is ordinal and case-sensitive, so "abc" to "ABC" fires as well. The other string
            ' properties follow this shape.
            If (_title Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _title.Equals(value)) OrElse (value Is Nothing AndAlso _title IsNot Nothing)) Then
                _title = value
                OnPropertyChanged("Title")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Description As String
        Get
            Return _description
        End Get
        Set(value As String)
            ' The first clause guards the Equals call. When _description is Nothing and value is
            ' not, OrElse stops at that clause, so Equals is never called on Nothing. When value
            ' is Nothing, the middle group fails before reaching Equals and the last clause
            ' catches the change.
            If (_description Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _description.Equals(value)) OrElse (value Is Nothing AndAlso _description IsNot Nothing)) Then
                _description = value
                OnPropertyChanged("Description")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property DatePatternID As Long
        Get
            Return _datePatternID
        End Get
        Set(value As Long)
            ' Changing DatePatternID does not replace Pattern; the two are set independently.
            If (CObj(_datePatternID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _datePatternID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_datePatternID) IsNot Nothing)) Then
                _datePatternID = value
                OnPropertyChanged("DatePatternID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Status As StatusType
        Get
            Return _status
        End Get
        Set(value As StatusType)
            ' Only 0 and 1 are named in StatusType, but CType(5, StatusType) is stored as 5
            ' without complaint. It also raises an event, since 5 differs from the current value.
            If (CObj(_status) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _status.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_status) IsNot Nothing)) Then
                _status = value
                OnPropertyChanged("Status")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property IsActive As Boolean
        Get
            Return _isActive
        End Get
        Set(value As Boolean)
            ' Boolean Equals makes only a flip count. Setting True on a field already True raises
            ' nothing, while False to True or True to False raises PropertyChanged and clears
            ' Items.
            If (CObj(_isActive) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _isActive.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_isActive) IsNot Nothing)) Then
                _isActive = value
                OnPropertyChanged("IsActive")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property InjectWorkFlow As Boolean
        Get
            Return _injectWorkFlow
        End Get
        Set(value As Boolean)
            If (CObj(_injectWorkFlow) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _injectWorkFlow.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_injectWorkFlow) IsNot Nothing)) Then
                _injectWorkFlow = value
                OnPropertyChanged("InjectWorkFlow")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ReminderInMinutes As Integer
        Get
            Return _reminderInMinutes
        End Get
        Set(value As Integer)
            ' Any Integer is accepted, including negatives and zero. The setter applies no range
            ' such as minutes in a day.
            If (CObj(_reminderInMinutes) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _reminderInMinutes.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_reminderInMinutes) IsNot Nothing)) Then
                _reminderInMinutes = value
                OnPropertyChanged("ReminderInMinutes")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ActionItemIDParent As Integer
        Get
            Return _actionItemIDParent
        End Get
        Set(value As Integer)
            ' Assigning the item's own ActionItemID here is stored like any other number, because
            ' the setter compares only against the previous parent value.
            If (CObj(_actionItemIDParent) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _actionItemIDParent.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_actionItemIDParent) IsNot Nothing)) Then
                _actionItemIDParent = value
                OnPropertyChanged("ActionItemIDParent")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property OrderTypeID As Long
        Get
            Return _orderTypeID
        End Get
        Set(value As Long)
            If (CObj(_orderTypeID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _orderTypeID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_orderTypeID) IsNot Nothing)) Then
                _orderTypeID = value
                OnPropertyChanged("OrderTypeID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property VendorID As Long
        Get
            Return _vendorID
        End Get
        Set(value As Long)
            If (CObj(_vendorID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _vendorID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_vendorID) IsNot Nothing)) Then
                _vendorID = value
                OnPropertyChanged("VendorID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property OrderClassID As Integer
        Get
            Return _orderClassID
        End Get
        Set(value As Integer)
            If (CObj(_orderClassID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _orderClassID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_orderClassID) IsNot Nothing)) Then
                _orderClassID = value
                OnPropertyChanged("OrderClassID")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' A value above 32767 cannot reach this setter. For example, CShort(40000) throws
    ''' OverflowException during the conversion, before the comparison runs.
    ''' </summary>
    Public Overridable Property OrderFrequency As Short
        Get
            Return _orderFrequency
        End Get
        Set(value As Short)
            If (CObj(_orderFrequency) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _orderFrequency.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_orderFrequency) IsNot Nothing)) Then
                _orderFrequency = value
                OnPropertyChanged("OrderFrequency")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property OrderRequiredOffset As Integer
        Get
            Return _orderRequiredOffset
        End Get
        Set(value As Integer)
            ' Negative offsets are accepted and stored as they are. The setter enforces no sign or
            ' range.
            If (CObj(_orderRequiredOffset) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _orderRequiredOffset.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_orderRequiredOffset) IsNot Nothing)) Then
                _orderRequiredOffset = value
                OnPropertyChanged("OrderRequiredOffset")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sets how many days ahead FindActualDate searches; zero or less makes it test no dates at
    ''' all.
    ''' </summary>
    Public Overridable Property OrderPriorDaysToShow As Integer
        Get
            Return _orderPriorDaysToShow
        End Get
        Set(value As Integer)
            ' Zero and negative values are stored like any other, and a change between them still
            ' raises PropertyChanged and clears Items.
            If (CObj(_orderPriorDaysToShow) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _orderPriorDaysToShow.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_orderPriorDaysToShow) IsNot Nothing)) Then
                _orderPriorDaysToShow = value
                OnPropertyChanged("OrderPriorDaysToShow")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property DeliveryAcceptCutOffHours As Integer
        Get
            Return _deliveryAcceptCutOffHours
        End Get
        Set(value As Integer)
            If (CObj(_deliveryAcceptCutOffHours) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _deliveryAcceptCutOffHours.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_deliveryAcceptCutOffHours) IsNot Nothing)) Then
                _deliveryAcceptCutOffHours = value
                OnPropertyChanged("DeliveryAcceptCutOffHours")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property VendorEntityStandardOrderID As Long
        Get
            Return _vendorEntityStandardOrderID
        End Get
        Set(value As Long)
            If (CObj(_vendorEntityStandardOrderID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _vendorEntityStandardOrderID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_vendorEntityStandardOrderID) IsNot Nothing)) Then
                _vendorEntityStandardOrderID = value
                OnPropertyChanged("VendorEntityStandardOrderID")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' As a Short, the largest cutoff is 32767 minutes. That is 32767 / 1440, or about 22.75 days,
    ''' so a longer span cannot be expressed in this property.
    ''' </summary>
    Public Overridable Property OrderCutoffMinutes As Short
        Get
            Return _orderCutoffMinutes
        End Get
        Set(value As Short)
            If (CObj(_orderCutoffMinutes) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _orderCutoffMinutes.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_orderCutoffMinutes) IsNot Nothing)) Then
                _orderCutoffMinutes = value
                OnPropertyChanged("OrderCutoffMinutes")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CheckedListID As Integer
        Get
            Return _checkedListID
        End Get
        Set(value As Integer)
            If (CObj(_checkedListID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _checkedListID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_checkedListID) IsNot Nothing)) Then
                _checkedListID = value
                OnPropertyChanged("CheckedListID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ReportID As Long
        Get
            Return _reportID
        End Get
        Set(value As Long)
            If (CObj(_reportID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _reportID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_reportID) IsNot Nothing)) Then
                _reportID = value
                OnPropertyChanged("ReportID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ReportTimingID As ReferenceData.ReportTiming
        Get
            Return _reportTimingID
        End Get
        Set(value As ReferenceData.ReportTiming)
            ' ReportTimingID uses the same boxed Equals test as the other enums, so it compares
            ' underlying values, not member names.
            If (CObj(_reportTimingID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _reportTimingID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_reportTimingID) IsNot Nothing)) Then
                _reportTimingID = value
                OnPropertyChanged("ReportTimingID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ForecastAdjustmentTypeID As Integer
        Get
            Return _forecastAdjustmentTypeID
        End Get
        Set(value As Integer)
            If (CObj(_forecastAdjustmentTypeID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _forecastAdjustmentTypeID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_forecastAdjustmentTypeID) IsNot Nothing)) Then
                _forecastAdjustmentTypeID = value
                OnPropertyChanged("ForecastAdjustmentTypeID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ForecastAdjustmentTypeAboveStore As Boolean
        Get
            Return _forecastAdjustmentTypeAboveStore
        End Get
        Set(value As Boolean)
            If (CObj(_forecastAdjustmentTypeAboveStore) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _forecastAdjustmentTypeAboveStore.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_forecastAdjustmentTypeAboveStore) IsNot Nothing)) Then
                _forecastAdjustmentTypeAboveStore = value
                OnPropertyChanged("ForecastAdjustmentTypeAboveStore")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PriceUpdateVendorCode As String
        Get
            Return _priceUpdateVendorCode
        End Get
        Set(value As String)
            ' String Equals is ordinal. "V01" replaced by "V01 " with a trailing space counts as a
            ' change and raises an event, while replacing it with an identical string raises
            ' nothing.
            If (_priceUpdateVendorCode Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _priceUpdateVendorCode.Equals(value)) OrElse (value Is Nothing AndAlso _priceUpdateVendorCode IsNot Nothing)) Then
                _priceUpdateVendorCode = value
                OnPropertyChanged("PriceUpdateVendorCode")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PriceUpdateItemCode As String
        Get
            Return _priceUpdateItemCode
        End Get
        Set(value As String)
            If (_priceUpdateItemCode Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _priceUpdateItemCode.Equals(value)) OrElse (value Is Nothing AndAlso _priceUpdateItemCode IsNot Nothing)) Then
                ' Item codes are compared as whole strings. Leading zeros therefore matter: "007"
                ' and "7" are different values here.
                _priceUpdateItemCode = value
                OnPropertyChanged("PriceUpdateItemCode")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PriceUpdateVendorItemCode As String
        Get
            Return _priceUpdateVendorItemCode
        End Get
        Set(value As String)
            If (_priceUpdateVendorItemCode Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _priceUpdateVendorItemCode.Equals(value)) OrElse (value Is Nothing AndAlso _priceUpdateVendorItemCode IsNot Nothing)) Then
                _priceUpdateVendorItemCode = value
                OnPropertyChanged("PriceUpdateVendorItemCode")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PriceUpdateZone As String
        Get
            Return _priceUpdateZone
        End Get
        Set(value As String)
            ' PriceUpdateZone is a String compared ordinally and is independent of the Integer
            ' ZoneID. Setting one never updates the other.
            If (_priceUpdateZone Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _priceUpdateZone.Equals(value)) OrElse (value Is Nothing AndAlso _priceUpdateZone IsNot Nothing)) Then
                _priceUpdateZone = value
                OnPropertyChanged("PriceUpdateZone")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PriceUpdateDescription As String
        Get
            Return _priceUpdateDescription
        End Get
        Set(value As String)
            If (_priceUpdateDescription Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _priceUpdateDescription.Equals(value)) OrElse (value Is Nothing AndAlso _priceUpdateDescription IsNot Nothing)) Then
                _priceUpdateDescription = value
                OnPropertyChanged("PriceUpdateDescription")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PriceUpdatePrice As Decimal
        Get
            Return _priceUpdatePrice
        End Get
        Set(value As Decimal)
            ' Decimal Equals compares by value, so 1.0 replacing 1.00 raises nothing even though
            ' the scale differs.
            If (CObj(_priceUpdatePrice) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _priceUpdatePrice.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_priceUpdatePrice) IsNot Nothing)) Then
                _priceUpdatePrice = value
                OnPropertyChanged("PriceUpdatePrice")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PriceUpdatePurchaseUOM As String
        Get
            Return _priceUpdatePurchaseUOM
        End Get
        Set(value As String)
            If (_priceUpdatePurchaseUOM Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _priceUpdatePurchaseUOM.Equals(value)) OrElse (value Is Nothing AndAlso _priceUpdatePurchaseUOM IsNot Nothing)) Then
                _priceUpdatePurchaseUOM = value
                OnPropertyChanged("PriceUpdatePurchaseUOM")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PriceUpdateInventoryUOM As String
        Get
            Return _priceUpdateInventoryUOM
        End Get
        Set(value As String)
            If (_priceUpdateInventoryUOM Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _priceUpdateInventoryUOM.Equals(value)) OrElse (value Is Nothing AndAlso _priceUpdateInventoryUOM IsNot Nothing)) Then
                _priceUpdateInventoryUOM = value
                OnPropertyChanged("PriceUpdateInventoryUOM")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PriceUpdateConversionFactor As Double
        Get
            Return _priceUpdateConversionFactor
        End Get
        Set(value As Double)
            ' Double Equals treats NaN as equal to NaN and 0.0 as equal to -0.0, so neither of
            ' those assignments raises an event.
            If (CObj(_priceUpdateConversionFactor) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _priceUpdateConversionFactor.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_priceUpdateConversionFactor) IsNot Nothing)) Then
                _priceUpdateConversionFactor = value
                OnPropertyChanged("PriceUpdateConversionFactor")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PriceUpdateEffectiveTo As Date?
        Get
            Return _priceUpdateEffectiveTo
        End Get
        Set(value As Date?)
            ' The lifted <> yields Nothing when either side is empty, so the first two clauses
            ' handle Nothing on either side. The last clause only compares two real dates, time of
            ' day included.
            If (_priceUpdateEffectiveTo Is Nothing AndAlso value IsNot Nothing) OrElse (_priceUpdateEffectiveTo IsNot Nothing AndAlso value Is Nothing) OrElse (_priceUpdateEffectiveTo IsNot Nothing AndAlso _priceUpdateEffectiveTo <> value) Then
                ' The assigned Date? is kept as given, including its time of day and Kind. No
                ' truncation to the date part happens before it is stored.
                _priceUpdateEffectiveTo = value
                OnPropertyChanged("PriceUpdateEffectiveTo")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PriceUpdateImportReference As String
        Get
            Return _priceUpdateImportReference
        End Get
        Set(value As String)
            If (_priceUpdateImportReference Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _priceUpdateImportReference.Equals(value)) OrElse (value Is Nothing AndAlso _priceUpdateImportReference IsNot Nothing)) Then
                _priceUpdateImportReference = value
                OnPropertyChanged("PriceUpdateImportReference")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PriceUpdateStoreNumber As String
        Get
            Return _priceUpdateStoreNumber
        End Get
        Set(value As String)
            ' Store numbers are held as strings, so "12" and "012" count as different values, and
            ' a change between them raises PropertyChanged.
            If (_priceUpdateStoreNumber Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _priceUpdateStoreNumber.Equals(value)) OrElse (value Is Nothing AndAlso _priceUpdateStoreNumber IsNot Nothing)) Then
                _priceUpdateStoreNumber = value
                OnPropertyChanged("PriceUpdateStoreNumber")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PriceUpdateStatus As Boolean
        Get
            Return _priceUpdateStatus
        End Get
        Set(value As Boolean)
            ' PriceUpdateStatus follows the Boolean flip rule, so only a real change from False to
            ' True or back raises an event.
            If (CObj(_priceUpdateStatus) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _priceUpdateStatus.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_priceUpdateStatus) IsNot Nothing)) Then
                _priceUpdateStatus = value
                OnPropertyChanged("PriceUpdateStatus")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property WorkRestrictionApplies As Boolean
        Get
            Return _workRestrictionApplies
        End Get
        Set(value As Boolean)
            If (CObj(_workRestrictionApplies) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _workRestrictionApplies.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_workRestrictionApplies) IsNot Nothing)) Then
                _workRestrictionApplies = value
                OnPropertyChanged("WorkRestrictionApplies")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PayAdjustmentApplies As Boolean
        Get
            Return _payAdjustmentApplies
        End Get
        Set(value As Boolean)
            If (CObj(_payAdjustmentApplies) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _payAdjustmentApplies.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_payAdjustmentApplies) IsNot Nothing)) Then
                _payAdjustmentApplies = value
                OnPropertyChanged("PayAdjustmentApplies")
                _items = Nothing
            End If
        End Set
    End Property

#End Region

#Region " Class Builders "

    ''' <summary>
    ''' New() leaves every field at its type default: 0 for numbers and enums, False for flags, and
    ''' Nothing for strings and the date. That differs from the MinValue fallbacks, so a default
    ''' instance does not match Empty field for field.
    ''' </summary>
    Public Sub New()
        ' Nothing to do.
    End Sub

    ''' <summary>
    ''' Assigns every field directly, so no PropertyChanged fires and Pattern is left unset. Values
    ''' are stored as given, with no range checks.
    ''' </summary>
    Public Sub New(
        ByVal actionItemID As Integer,
        ByVal actionTypeID As ActionType,
        ByVal entityID As Long,
        ByVal zoneID As Integer,
        ByVal title As String,
        ByVal description As String,
        ByVal datePatternID As Long,
        ByVal status As StatusType,
        ByVal isActive As Boolean,
        ByVal injectWorkFlow As Boolean,
        ByVal reminderInMinutes As Integer,
        ByVal actionItemIDParent As Integer,
        ByVal orderTypeID As Long,
        ByVal vendorID As Long,
        ByVal orderClassID As Integer,
        ByVal orderFrequency As Int16,
        ByVal orderRequiredOffset As Integer,
        ByVal orderPriorDaysToShow As Integer,
        ByVal deliveryAcceptCutOffHours As Integer,
        ByVal vendorEntityStandardOrderID As Long,
        ByVal orderCutoffMinutes As Int16,
        ByVal checkedListID As Integer,
        ByVal reportID As Long,
        ByVal reportTimingID As ReferenceData.ReportTiming,
        ByVal forecastAdjustmentTypeID As Integer,
        ByVal forecastAdjustmentTypeAboveStore As Boolean,
        ByVal priceUpdateVendorCode As String,
        ByVal priceUpdateItemCode As String,
        ByVal priceUpdateVendorItemCode As String,
        ByVal priceUpdateZone As String,
        ByVal priceUpdateDescription As String,
        ByVal priceUpdatePrice As Decimal,
        ByVal priceUpdatePurchaseUOM As String,
        ByVal priceUpdateInventoryUOM As String,
        ByVal priceUpdateConversionFactor As Double,
        ByVal priceUpdateEffectiveTo As Date?,
        ByVal priceUpdateImportReference As String,
        ByVal priceUpdateStoreNumber As String,
        ByVal priceUpdateStatus As Boolean,
        ByVal workRestrictionApplies As Boolean,
        ByVal payAdjustmentApplies As Boolean
    )
        ' The 41 arguments are positional. Swapping two of the same type, such as the Long
        ' entityID and datePatternID, compiles and stores each value in the other field. Named
        ' arguments avoid that mistake.
        Me._actionItemID = actionItemID
        Me._actionTypeID = actionTypeID
        Me._entityID = entityID
        Me._zoneID = zoneID
        Me._title = title
        Me._description = description
        Me._datePatternID = datePatternID
        Me._status = status
        Me._isActive = isActive
        Me._injectWorkFlow = injectWorkFlow
        Me._reminderInMinutes = reminderInMinutes
        Me._actionItemIDParent = actionItemIDParent
        Me._orderTypeID = orderTypeID
        Me._vendorID = vendorID
        Me._orderClassID = orderClassID
        ' The parameter is Int16, the same type as Short, so the value goes into the field with no
        ' conversion.
        Me._orderFrequency = orderFrequency
        Me._orderRequiredOffset = orderRequiredOffset
        Me._orderPriorDaysToShow = orderPriorDaysToShow
        Me._deliveryAcceptCutOffHours = deliveryAcceptCutOffHours
        Me._vendorEntityStandardOrderID = vendorEntityStandardOrderID
        Me._orderCutoffMinutes = orderCutoffMinutes
        Me._checkedListID = checkedListID
        Me._reportID = reportID
        Me._reportTimingID = reportTimingID
        Me._forecastAdjustmentTypeID = forecastAdjustmentTypeID
        Me._forecastAdjustmentTypeAboveStore = forecastAdjustmentTypeAboveStore
        Me._priceUpdateVendorCode = priceUpdateVendorCode
        Me._priceUpdateItemCode = priceUpdateItemCode
        Me._priceUpdateVendorItemCode = priceUpdateVendorItemCode
        Me._priceUpdateZone = priceUpdateZone
        Me._priceUpdateDescription = priceUpdateDescription
        Me._priceUpdatePrice = priceUpdatePrice
        Me._priceUpdatePurchaseUOM = priceUpdatePurchaseUOM
        Me._priceUpdateInventoryUOM = priceUpdateInventoryUOM
        Me._priceUpdateConversionFactor = priceUpdateConversionFactor
        ' The Date? argument is stored as given. Passing Nothing leaves PriceUpdateEffectiveTo
        ' empty, and Items later shows Nothing for it.
        Me._priceUpdateEffectiveTo = priceUpdateEffectiveTo
        Me._priceUpdateImportReference = priceUpdateImportReference
        Me._priceUpdateStoreNumber = priceUpdateStoreNumber
        Me._priceUpdateStatus = priceUpdateStatus
        Me._workRestrictionApplies = workRestrictionApplies
        ' _items is never touched here. It stays Nothing, so the first read of Items builds the
        ' snapshot from the values just assigned.
        Me._payAdjustmentApplies = payAdjustmentApplies
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        'Here we just pass the call to the overloaded constructor, with closeAfterRead set to True.
        Me.New(reader, True)
    End Sub

    'This constructor overload optionally closes the IDataReader after Reads.
    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
        ' Each third argument is the fallback handed to TryGetValueFromReader. The numeric and
        ' enum fallbacks match the ones Empty uses, but strings fall back to Nothing here, where
        ' Empty and the dictionary constructor use String.Empty.
        Me._actionItemID = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "ActionItemID", Integer.MinValue)
        ' The fallback's type fixes the generic type argument. ActionType.None makes this call
        ' typed ActionType, just as Integer.MinValue makes the previous call Integer. Swapping a
        ' fallback for a bare 0 would change the inferred type for a Long field to Integer.
        Me._actionTypeID = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "ActionTypeID", ActionType.None)
        ' The column name is the property name, the same string used as the Items key and in
        ' PropertyInformation. Renaming a property therefore means changing all of them together.
        Me._entityID = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "EntityID", Long.MinValue)
        Me._zoneID = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "ZoneID", Integer.MinValue)
        ' CStr(Nothing) is Nothing typed as String, which lets the type argument infer as String.
        ' A bare Nothing gives inference no type to work from.
        Me._title = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "Title", CStr(Nothing))
        Me._description = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "Description", CStr(Nothing))
        Me._datePatternID = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "DatePatternID", Long.MinValue)
        ' StatusType.Active is zero, so this fallback equals the default a New() instance already
        ' has.
        Me._status = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "Status", StatusType.Active)
        Me._isActive = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "IsActive", False)
        Me._injectWorkFlow = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "InjectWorkFlow", False)
        Me._reminderInMinutes = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "ReminderInMinutes", Integer.MinValue)
        Me._actionItemIDParent = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "ActionItemIDParent", Integer.MinValue)
        Me._orderTypeID = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "OrderTypeID", Long.MinValue)
        Me._vendorID = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "VendorID", Long.MinValue)
        Me._orderClassID = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "OrderClassID", Integer.MinValue)
        ' Int16.MinValue keeps this call typed Short. The Integer fallback used for other fields,
        ' -2147483648, is below the Short minimum of -32768 and could not be stored in this field.
        Me._orderFrequency = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "OrderFrequency", Int16.MinValue)
        Me._orderRequiredOffset = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "OrderRequiredOffset", Integer.MinValue)
        Me._orderPriorDaysToShow = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "OrderPriorDaysToShow", Integer.MinValue)
        Me._deliveryAcceptCutOffHours = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "DeliveryAcceptCutOffHours", Integer.MinValue)
        Me._vendorEntityStandardOrderID = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "VendorEntityStandardOrderID", Long.MinValue)
        ' Int16.MinValue is used again for the second Short field. Both Short fields share the
        ' sentinel -32768.
        Me._orderCutoffMinutes = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "OrderCutoffMinutes", Int16.MinValue)
        Me._checkedListID = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "CheckedListID", Integer.MinValue)
        Me._reportID = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "ReportID", Long.MinValue)
        ' ReportTiming falls back to its zero value, whether or not ReportTiming names a member
        ' for 0.
        Me._reportTimingID = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "ReportTimingID", CType(0, ReferenceData.ReportTiming))
        Me._forecastAdjustmentTypeID = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "ForecastAdjustmentTypeID", Integer.MinValue)
        Me._forecastAdjustmentTypeAboveStore = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "ForecastAdjustmentTypeAboveStore", False)
        Me._priceUpdateVendorCode = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "PriceUpdateVendorCode", CStr(Nothing))
        Me._priceUpdateItemCode = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "PriceUpdateItemCode", CStr(Nothing))
        Me._priceUpdateVendorItemCode = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "PriceUpdateVendorItemCode", CStr(Nothing))
        Me._priceUpdateZone = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "PriceUpdateZone", CStr(Nothing))
        Me._priceUpdateDescription = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "PriceUpdateDescription", CStr(Nothing))
        ' Decimal.MinValue infers Decimal, so the value is read as Decimal and never passes
        ' through Double, which keeps its exact scale.
        Me._priceUpdatePrice = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "PriceUpdatePrice", Decimal.MinValue)
        Me._priceUpdatePurchaseUOM = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "PriceUpdatePurchaseUOM", CStr(Nothing))
        Me._priceUpdateInventoryUOM = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "PriceUpdateInventoryUOM", CStr(Nothing))
        ' Double.MinValue infers Double for the conversion factor.
        Me._priceUpdateConversionFactor = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "PriceUpdateConversionFactor", Double.MinValue)
        ' Nothing carries no type of its own, so Date? is named outright; the fallback is an empty
        ' Date?.
        Me._priceUpdateEffectiveTo = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Date?)(reader, "PriceUpdateEffectiveTo", Nothing)
        Me._priceUpdateImportReference = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "PriceUpdateImportReference", CStr(Nothing))
        Me._priceUpdateStoreNumber = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "PriceUpdateStoreNumber", CStr(Nothing))
        ' CBool(Nothing) is False, the same fallback the other flags use.
        Me._priceUpdateStatus = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "PriceUpdateStatus", CBool(Nothing))
        Me._workRestrictionApplies = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "WorkRestrictionApplies", False)
        ' Every field is read before the close decision, so a False closeAfterRead leaves the
        ' reader positioned on the same row for the caller to use further.
        Me._payAdjustmentApplies = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(reader, "PayAdjustmentApplies", False)
        ' With the one-argument constructor the reader is closed after this single row, so a loop
        ' over a multi-row reader must pass False. If any read above throws, this line is not
        ' reached and the reader stays open for the caller to close.
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Same fields and fallbacks as the reader constructor, except that strings fall back to
    ''' String.Empty. A missing string therefore reads as Nothing from a reader and as "" from a
    ''' dictionary, and the setters count those as different values.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        ' Uses the same keys and order as the reader constructor. No Close or cleanup step
        ' follows, because an IDictionary needs none.
        Me._actionItemID = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "ActionItemID", Integer.MinValue)
        Me._actionTypeID = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "ActionTypeID", ActionType.None)
        Me._entityID = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "EntityID", Long.MinValue)
        Me._zoneID = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "ZoneID", Integer.MinValue)
        ' String.Empty infers String just as CStr(Nothing) does in the reader constructor, but it
        ' also makes an absent title read as "" instead of Nothing.
        Me._title = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "Title", String.Empty)
        Me._description = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "Description", String.Empty)
        Me._datePatternID = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "DatePatternID", Long.MinValue)
        Me._status = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "Status", StatusType.Active)
        Me._isActive = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "IsActive", False)
        Me._injectWorkFlow = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "InjectWorkFlow", False)
        Me._reminderInMinutes = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "ReminderInMinutes", Integer.MinValue)
        Me._actionItemIDParent = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "ActionItemIDParent", Integer.MinValue)
        Me._orderTypeID = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "OrderTypeID", Long.MinValue)
        Me._vendorID = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "VendorID", Long.MinValue)
        Me._orderClassID = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "OrderClassID", Integer.MinValue)
        Me._orderFrequency = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "OrderFrequency", Int16.MinValue)
        Me._orderRequiredOffset = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "OrderRequiredOffset", Integer.MinValue)
        Me._orderPriorDaysToShow = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "OrderPriorDaysToShow", Integer.MinValue)
        Me._deliveryAcceptCutOffHours = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "DeliveryAcceptCutOffHours", Integer.MinValue)
        Me._vendorEntityStandardOrderID = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "VendorEntityStandardOrderID", Long.MinValue)
        Me._orderCutoffMinutes = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "OrderCutoffMinutes", Int16.MinValue)
        Me._checkedListID = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "CheckedListID", Integer.MinValue)
        Me._reportID = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "ReportID", Long.MinValue)
        ' Falls back to the zero ReportTiming, the same as the reader constructor and Empty.
        Me._reportTimingID = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "ReportTimingID", CType(0, ReferenceData.ReportTiming))
        Me._forecastAdjustmentTypeID = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "ForecastAdjustmentTypeID", Integer.MinValue)
        Me._forecastAdjustmentTypeAboveStore = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "ForecastAdjustmentTypeAboveStore", False)
        Me._priceUpdateVendorCode = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "PriceUpdateVendorCode", String.Empty)
        Me._priceUpdateItemCode = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "PriceUpdateItemCode", String.Empty)
        Me._priceUpdateVendorItemCode = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "PriceUpdateVendorItemCode", String.Empty)
        Me._priceUpdateZone = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "PriceUpdateZone", String.Empty)
        Me._priceUpdateDescription = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "PriceUpdateDescription", String.Empty)
        Me._priceUpdatePrice = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "PriceUpdatePrice", Decimal.MinValue)
        Me._priceUpdatePurchaseUOM = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "PriceUpdatePurchaseUOM", String.Empty)
        Me._priceUpdateInventoryUOM = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "PriceUpdateInventoryUOM", String.Empty)
        Me._priceUpdateConversionFactor = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "PriceUpdateConversionFactor", Double.MinValue)
        ' The Date? type argument is named outright for the same reason as in the reader
        ' constructor: Nothing alone gives inference no type.
        Me._priceUpdateEffectiveTo = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Date?)(dictionary, "PriceUpdateEffectiveTo", Nothing)
        Me._priceUpdateImportReference = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "PriceUpdateImportReference", String.Empty)
        Me._priceUpdateStoreNumber = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "PriceUpdateStoreNumber", String.Empty)
        ' CBool(Nothing) is False, matching the other flag fallbacks.
        Me._priceUpdateStatus = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "PriceUpdateStatus", CBool(Nothing))
        Me._workRestrictionApplies = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "WorkRestrictionApplies", False)
        Me._payAdjustmentApplies = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "PayAdjustmentApplies", False)
    End Sub

    ''' <summary>
    ''' Copies through the setters, so PropertyChanged fires for each value that differs from a
    ''' fresh instance's defaults (0, False, Nothing). Values equal to those defaults, such as
    ''' ActionType.None or StatusType.Active, raise nothing. Pattern is not copied, so set it on the
    ''' copy before calling MatchesDate or FindActualDate. A Nothing source throws on the first
    ''' line, and the copy is shallow.
    ''' </summary>
    Public Sub New(ByVal source As ActionItem)
        ' This is the first dereference of source, so a Nothing source throws here, before any
        ' field of the new instance is set.
        Me.ActionItemID = source.ActionItemID
        Me.ActionTypeID = source.ActionTypeID
        Me.EntityID = source.EntityID
        Me.ZoneID = source.ZoneID
        ' The string reference is shared with the source. Strings are immutable in .NET, so the
        ' shared value cannot be changed through either instance.
        Me.Title = source.Title
        Me.Description = source.Description
        ' DatePatternID is copied as a number only. Any object the source links to by this ID is
        ' not copied.
        Me.DatePatternID = source.DatePatternID
        Me.Status = source.Status
        Me.IsActive = source.IsActive
        Me.InjectWorkFlow = source.InjectWorkFlow
        Me.ReminderInMinutes = source.ReminderInMinutes
        Me.ActionItemIDParent = source.ActionItemIDParent
        Me.OrderTypeID = source.OrderTypeID
        Me.VendorID = source.VendorID
        Me.OrderClassID = source.OrderClassID
        Me.OrderFrequency = source.OrderFrequency
        Me.OrderRequiredOffset = source.OrderRequiredOffset
        Me.OrderPriorDaysToShow = source.OrderPriorDaysToShow
        Me.DeliveryAcceptCutOffHours = source.DeliveryAcceptCutOffHours
        Me.VendorEntityStandardOrderID = source.VendorEntityStandardOrderID
        Me.OrderCutoffMinutes = source.OrderCutoffMinutes
        Me.CheckedListID = source.CheckedListID
        Me.ReportID = source.ReportID
        Me.ReportTimingID = source.ReportTimingID
        Me.ForecastAdjustmentTypeID = source.ForecastAdjustmentTypeID
        Me.ForecastAdjustmentTypeAboveStore = source.ForecastAdjustmentTypeAboveStore
        Me.PriceUpdateVendorCode = source.PriceUpdateVendorCode
        Me.PriceUpdateItemCode = source.PriceUpdateItemCode
        Me.PriceUpdateVendorItemCode = source.PriceUpdateVendorItemCode
        Me.PriceUpdateZone = source.PriceUpdateZone
        Me.PriceUpdateDescription = source.PriceUpdateDescription
        Me.PriceUpdatePrice = source.PriceUpdatePrice
        Me.PriceUpdatePurchaseUOM = source.PriceUpdatePurchaseUOM
        Me.PriceUpdateInventoryUOM = source.PriceUpdateInventoryUOM
        Me.PriceUpdateConversionFactor = source.PriceUpdateConversionFactor
        ' Date? is a value type, so the copy gets its own value, and Nothing copies as Nothing
        ' without raising an event on the new instance.
        Me.PriceUpdateEffectiveTo = source.PriceUpdateEffectiveTo
        Me.PriceUpdateImportReference = source.PriceUpdateImportReference
        Me.PriceUpdateStoreNumber = source.PriceUpdateStoreNumber
        Me.PriceUpdateStatus = source.PriceUpdateStatus
        Me.WorkRestrictionApplies = source.WorkRestrictionApplies
        ' Each setter that changed a value also cleared _items, so the copy's first Items read
        ' builds a fresh snapshot from the copied fields.
        Me.PayAdjustmentApplies = source.PayAdjustmentApplies
    End Sub

#End Region

#Region " Business Logic "

    ''' <summary>
    ''' Snapshot of every field keyed by property name, built on first read and discarded by any
    ''' setter that changes a value. Values are boxed at build time, so editing the returned
    ''' dictionary does not change the record. Pattern is not included. XmlIgnore keeps this derived
    ''' dictionary out of XML serialization.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)
    ''' <summary>
    ''' Overrides shows that EntityBase declares Items as overridable. Code that holds the object as
    ''' EntityBase still reaches this dictionary.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items As Dictionary(Of String, Object)
        Get
            ' The snapshot is built only when _items is Nothing. After a setter clears it, the
            ' next read rebuilds every entry, not just the changed one.
            If _items Is Nothing Then
                ' Add throws on a repeated key, so a new field must be added here exactly once,
                ' under the same name as its property.
                _items = New Dictionary(Of String, Object)
                ' Each Add boxes the field's current value. Later setter calls discard the whole
                ' dictionary instead of editing these boxes, so a reference to an old dictionary
                ' keeps the old values.
                _items.Add("ActionItemID", _actionItemID)
                ' The value is boxed as ActionType. A consumer that only needs the number must
                ' convert it, for example with CShort, rather than expect a boxed Short.
                _items.Add("ActionTypeID", _actionTypeID)
                _items.Add("EntityID", _entityID)
                _items.Add("ZoneID", _zoneID)
                ' Title is added even when it is Nothing, so the key is always present and a
                ' reader of the entry has to allow a Nothing value.
                _items.Add("Title", _title)
                _items.Add("Description", _description)
                _items.Add("DatePatternID", _datePatternID)
                _items.Add("Status", _status)
                _items.Add("IsActive", _isActive)
                _items.Add("InjectWorkFlow", _injectWorkFlow)
                _items.Add("ReminderInMinutes", _reminderInMinutes)
                _items.Add("ActionItemIDParent", _actionItemIDParent)
                _items.Add("OrderTypeID", _orderTypeID)
                _items.Add("VendorID", _vendorID)
                _items.Add("OrderClassID", _orderClassID)
                _items.Add("OrderFrequency", _orderFrequency)
                _items.Add("OrderRequiredOffset", _orderRequiredOffset)
                _items.Add("OrderPriorDaysToShow", _orderPriorDaysToShow)
                _items.Add("DeliveryAcceptCutOffHours", _deliveryAcceptCutOffHours)
                _items.Add("VendorEntityStandardOrderID", _vendorEntityStandardOrderID)
                _items.Add("OrderCutoffMinutes", _orderCutoffMinutes)
                _items.Add("CheckedListID", _checkedListID)
                _items.Add("ReportID", _reportID)
                _items.Add("ReportTimingID", _reportTimingID)
                _items.Add("ForecastAdjustmentTypeID", _forecastAdjustmentTypeID)
                _items.Add("ForecastAdjustmentTypeAboveStore", _forecastAdjustmentTypeAboveStore)
                _items.Add("PriceUpdateVendorCode", _priceUpdateVendorCode)
                _items.Add("PriceUpdateItemCode", _priceUpdateItemCode)
                _items.Add("PriceUpdateVendorItemCode", _priceUpdateVendorItemCode)
                _items.Add("PriceUpdateZone", _priceUpdateZone)
                _items.Add("PriceUpdateDescription", _priceUpdateDescription)
                ' The boxed Decimal keeps its scale, so 1.00 stays 1.00 in the snapshot even
                ' though the setter treats it as equal to 1.0.
                _items.Add("PriceUpdatePrice", _priceUpdatePrice)
                _items.Add("PriceUpdatePurchaseUOM", _priceUpdatePurchaseUOM)
                _items.Add("PriceUpdateInventoryUOM", _priceUpdateInventoryUOM)
                _items.Add("PriceUpdateConversionFactor", _priceUpdateConversionFactor)
                ' An empty Date? boxes to Nothing, and one with a value boxes to a plain Date, not
                ' a Date?. Code reading this entry must test for Nothing before casting it to
                ' Date.
                _items.Add("PriceUpdateEffectiveTo", _priceUpdateEffectiveTo)
                _items.Add("PriceUpdateImportReference", _priceUpdateImportReference)
                _items.Add("PriceUpdateStoreNumber", _priceUpdateStoreNumber)
                _items.Add("PriceUpdateStatus", _priceUpdateStatus)
                _items.Add("WorkRestrictionApplies", _workRestrictionApplies)
                ' Entry count: 41 keys, one per backing field, listed in field order. Dictionary
                ' keys compare case-sensitively by default, so "payadjustmentapplies" does not
                ' find this entry.
                _items.Add("PayAdjustmentApplies", _payAdjustmentApplies)
            End If
            ' The same dictionary object is returned on every read until a setter clears it. A
            ' caller that adds or removes keys therefore changes what later readers of Items on
            ' this instance see.
            Return _items
        End Get
    End Property

#End Region

#Region " Constants "

    ''' <summary>
    ''' Shared field, so one instance serves every caller in the process once it has been created.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private Shared _empty As ActionItem
    ''' <summary>
    ''' A single shared instance, created on first read. Its numeric and enum values match the
    ''' reader fallbacks, but its strings are String.Empty rather than Nothing. It is built through
    ''' the public setters and stays writable, so assigning any property on it changes it for every
    ''' other user of Empty.
    ''' </summary>
    Public Shared ReadOnly Property Empty As ActionItem
        Get
            If (_empty Is Nothing) Then
                ' The new instance starts at type defaults. Each setter below that assigns a
                ' different value raises PropertyChanged and clears _items, so Empty's Items is
                ' built only when first read.
                _empty = New ActionItem
                With _empty
                    ' Integer.MinValue, -2147483648, is the unset marker for Integer IDs.
                    ' Comparing a value with Empty.ActionItemID tells whether it was filled by a
                    ' reader or dictionary fallback.
                    .ActionItemID = Integer.MinValue
                    ' None equals the default already in the field, so this assignment raises no
                    ' event.
                    .ActionTypeID = ActionType.None
                    .EntityID = Long.MinValue
                    .ZoneID = Integer.MinValue
                    ' String.Empty differs from the default Nothing, so this setter fires and
                    ' stores "", unlike the Nothing that the reader constructor falls back to.
                    .Title = String.Empty
                    .Description = String.Empty
                    .DatePatternID = Long.MinValue
                    ' Active equals the default zero, so nothing is raised. Empty is Active while
                    ' IsActive below is False.
                    .Status = StatusType.Active
                    .IsActive = False
                    .InjectWorkFlow = False
                    .ReminderInMinutes = Integer.MinValue
                    .ActionItemIDParent = Integer.MinValue
                    .OrderTypeID = Long.MinValue
                    .VendorID = Long.MinValue
                    .OrderClassID = Integer.MinValue
                    .OrderFrequency = Int16.MinValue
                    .OrderRequiredOffset = Integer.MinValue
                    .OrderPriorDaysToShow = Integer.MinValue
                    .DeliveryAcceptCutOffHours = Integer.MinValue
                    .VendorEntityStandardOrderID = Long.MinValue
                    .OrderCutoffMinutes = Int16.MinValue
                    .CheckedListID = Integer.MinValue
                    .ReportID = Long.MinValue
                    ' Cast from 0, matching the reader and dictionary fallbacks for
                    ' ReportTimingID.
                    .ReportTimingID = CType(0, ReferenceData.ReportTiming)
                    .ForecastAdjustmentTypeID = Integer.MinValue
                    .ForecastAdjustmentTypeAboveStore = False
                    .PriceUpdateVendorCode = String.Empty
                    .PriceUpdateItemCode = String.Empty
                    .PriceUpdateVendorItemCode = String.Empty
                    .PriceUpdateZone = String.Empty
                    .PriceUpdateDescription = String.Empty
                    .PriceUpdatePrice = Decimal.MinValue
                    .PriceUpdatePurchaseUOM = String.Empty
                    .PriceUpdateInventoryUOM = String.Empty
                    .PriceUpdateConversionFactor = Double.MinValue
                    ' Assigning Nothing to a Date? that is already empty matches the first setter
                    ' clause's exclusion, so no event is raised.
                    .PriceUpdateEffectiveTo = Nothing
                    .PriceUpdateImportReference = String.Empty
                    .PriceUpdateStoreNumber = String.Empty
                    ' CBool(Nothing) is False, the same value the field already holds, so no event
                    ' is raised.
                    .PriceUpdateStatus = CBool(Nothing)
                    .WorkRestrictionApplies = False
                    .PayAdjustmentApplies = False
                End With
            End If
            ' Returns one object on every call. An Is test against Empty matches only this object,
            ' not another instance holding the same values.
            Return _empty
        End Get
    End Property

#End Region

#Region " Shared Methods "

    ''' <summary>
    ''' Returns a new collection on each call, listed in the same order as the Items keys.
    ''' GetProperty returns Nothing for a name that matches no public property, so these strings
    ''' must follow any rename. Pattern and the overridable read-only properties are not listed.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        ' A fresh collection is built per call, so callers can alter their copy without affecting
        ' later calls.
        Dim pic As New PropertyInfoCollection
        ' GetType(ActionItem) is fixed because the method is Shared. Properties added by a
        ' subclass never appear in this list.
        Dim t As Type = GetType(ActionItem)
        ' GetProperty matches names case-sensitively by default, so a differently cased name such
        ' as "actionItemID" would return Nothing and that Nothing would be added to the
        ' collection.
        pic.Add(t.GetProperty("ActionItemID"))
        pic.Add(t.GetProperty("ActionTypeID"))
        pic.Add(t.GetProperty("EntityID"))
        pic.Add(t.GetProperty("ZoneID"))
        pic.Add(t.GetProperty("Title"))
        pic.Add(t.GetProperty("Description"))
        pic.Add(t.GetProperty("DatePatternID"))
        pic.Add(t.GetProperty("Status"))
        pic.Add(t.GetProperty("IsActive"))
        pic.Add(t.GetProperty("InjectWorkFlow"))
        pic.Add(t.GetProperty("ReminderInMinutes"))
        pic.Add(t.GetProperty("ActionItemIDParent"))
        pic.Add(t.GetProperty("OrderTypeID"))
        pic.Add(t.GetProperty("VendorID"))
        pic.Add(t.GetProperty("OrderClassID"))
        pic.Add(t.GetProperty("OrderFrequency"))
        pic.Add(t.GetProperty("OrderRequiredOffset"))
        pic.Add(t.GetProperty("OrderPriorDaysToShow"))
        pic.Add(t.GetProperty("DeliveryAcceptCutOffHours"))
        pic.Add(t.GetProperty("VendorEntityStandardOrderID"))
        pic.Add(t.GetProperty("OrderCutoffMinutes"))
        pic.Add(t.GetProperty("CheckedListID"))
        pic.Add(t.GetProperty("ReportID"))
        ' The PropertyInfo carries the ReportTiming type, so consumers that map by property type
        ' see that type rather than an integer.
        pic.Add(t.GetProperty("ReportTimingID"))
        pic.Add(t.GetProperty("ForecastAdjustmentTypeID"))
        pic.Add(t.GetProperty("ForecastAdjustmentTypeAboveStore"))
        pic.Add(t.GetProperty("PriceUpdateVendorCode"))
        pic.Add(t.GetProperty("PriceUpdateItemCode"))
        pic.Add(t.GetProperty("PriceUpdateVendorItemCode"))
        pic.Add(t.GetProperty("PriceUpdateZone"))
        pic.Add(t.GetProperty("PriceUpdateDescription"))
        pic.Add(t.GetProperty("PriceUpdatePrice"))
        pic.Add(t.GetProperty("PriceUpdatePurchaseUOM"))
        pic.Add(t.GetProperty("PriceUpdateInventoryUOM"))
        pic.Add(t.GetProperty("PriceUpdateConversionFactor"))
        ' This entry's PropertyType is Nullable(Of Date), not Date. Consumers that switch on
        ' property type need a separate case for it.
        pic.Add(t.GetProperty("PriceUpdateEffectiveTo"))
        pic.Add(t.GetProperty("PriceUpdateImportReference"))
        pic.Add(t.GetProperty("PriceUpdateStoreNumber"))
        pic.Add(t.GetProperty("PriceUpdateStatus"))
        pic.Add(t.GetProperty("WorkRestrictionApplies"))
        pic.Add(t.GetProperty("PayAdjustmentApplies"))
        ' Holds 41 entries, one per field, in the same order as the Items keys and the reader
        ' constructor's columns.
        Return pic
    End Function

    ''' <summary>
    ''' Returns the same list as PropertyInformation; the reader constructor uses these same names
    ''' as column names.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        ' Forwarding keeps the reader list and the property list identical. A reader that needs
        ' different columns would require its own body here instead of this call.
        Return PropertyInformation()
    End Function

#End Region

End Class
