' Holds one poll configuration record as 35 typed values. Each value lives in a private field
' behind an overridable property whose setter calls OnPropertyChanged and drops the cached Items
' dictionary, but only when the value actually changes. Instances can come from an IDataReader
' row, from an IDictionary keyed by property name, from a full argument list, or from the
' parameterless constructor at CLR defaults; all of these write the fields directly and raise no
' change events. Items lazily builds a name-to-value dictionary from the fields, Empty is a shared
' instance filled with sentinel values, and PropertyInformation returns reflected PropertyInfo
' objects for the same 35 names. Numeric sentinels are MinValue throughout, while strings fall
' back to Nothing from a reader but String.Empty from a dictionary or Empty.
Imports System.Collections.Generic
Imports Brinofen.Common.Domain
Imports System.Xml.Serialization
Imports RENVATEC.Utilities
Imports RENVATEC.Utilities.MxDataUtility

	
	
''' <summary>
''' Marks the type for runtime serialization, which captures every instance field, including the
''' _items cache, but not the Shared _empty instance.
''' </summary>
<Global.System.Serializable()>  _
Public Class PollConfiguration
    Inherits EntityBase

    ''' <summary>
    ''' Backing fields, one per public property, in the same order used by the constructors, Items,
    ''' Empty and PropertyInformation. DebuggerBrowsable Never hides them from debugger variable
    ''' windows, so only the properties are shown there.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _pollConfigurationID As Int64
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _entityID As Int64
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _entity As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _comments As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _isPolled As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _pollEntityID As Int64
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _overwrite As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _useDefaultTransalation As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _pOSSystem As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _applyCode As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _sched_PollEach As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _sched_DayOfWeek As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _sched_Time As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _sched_Retries As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _sched_NotifyFailure As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _sched_NotifySuccess As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _trigger_Code As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _pollCommand As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _executeCode As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _undefinedGroup As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _undefinedGroupID As Int64
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _undefinedSaleItem As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _undefinedSaleItemID As Int64
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _calcCategories As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _calcFinancial As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _calcVariance As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _calcSalesGeneral As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _backAfterMidnight As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _printRewardsSummary As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _iPAddress As String
    ''' <summary>
    ''' _checkIPAddress is the only Byte field, and every path that supplies a sentinel uses 0 for
    ''' it rather than a MinValue.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _checkIPAddress As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _pOSStatus As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _pOSStoreCode As String
    ''' <summary>
    ''' The reader constructor, the dictionary constructor and Empty all supply False for the two
    ''' Boolean fields, which is the same as a genuinely stored False.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _allowPOSStaffUpdate As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _allowPOSProductUpdate As Boolean

    ''' <summary>
    ''' Cache for the Items dictionary, where Nothing means it must be rebuilt. Every setter that
    ''' changes a value sets it back to Nothing, and no constructor assigns it, so a new instance
    ''' starts with it at Nothing.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

    Public Overridable Property PollConfigurationID As Int64
        Get
            Return _pollConfigurationID
        End Get
        Set(ByVal value As Int64)
            ' CObj boxes the Int64, and a boxed value type is never Nothing, so both null branches
            ' are always False and the test reduces to Not _pollConfigurationID.Equals(value).
            ' Example: with the field at 42, assigning 42 does nothing and keeps the Items cache;
            ' assigning 43 stores it, raises the event and clears the cache.
            If (CObj(_pollConfigurationID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _pollConfigurationID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_pollConfigurationID) IsNot Nothing) Then
                _pollConfigurationID = value
                ' Called after the field is assigned, so anything it triggers that reads the
                ' property already sees the new value.
                OnPropertyChanged("PollConfigurationID")
                ' Clearing the cache is what keeps Items in step with the fields. Every setter
                ' here ends this way, so a property added without this line would leave Items
                ' returning its old value.
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property EntityID As Int64
        Get
            Return _entityID
        End Get
        Set(ByVal value As Int64)
            ' Uses the same boxed comparison as PollConfigurationID. On the Empty instance this
            ' field is Int64.MinValue, so assigning Int64.MinValue again changes nothing and
            ' raises no event.
            If (CObj(_entityID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _entityID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_entityID) IsNot Nothing) Then
                _entityID = value
                OnPropertyChanged("EntityID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Entity As String
        Get
            Return _entity
        End Get
        Set(ByVal value As String)
            ' AndAlso binds tighter than OrElse, so this test has three alternatives: the old
            ' value is Nothing and the new one is set, the new one is set and unequal, or the new
            ' one is Nothing and the old one is set. The first alternative must stay ahead of the
            ' Equals call. When _entity is Nothing and value is not, OrElse stops there; otherwise
            ' _entity.Equals would throw NullReferenceException. Example: Nothing to String.Empty
            ' counts as a change, while "A" to "A" does not.
            If (_entity Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _entity.Equals(value) OrElse value Is Nothing AndAlso _entity IsNot Nothing) Then
                _entity = value
                OnPropertyChanged("Entity")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Comments As String
        Get
            Return _comments
        End Get
        Set(ByVal value As String)
            ' Follows the same null-aware rules. String.Equals here is ordinal and case-sensitive,
            ' so changing "abc" to "ABC" raises the event, while assigning Nothing to a field
            ' already Nothing does not.
            If (_comments Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _comments.Equals(value) OrElse value Is Nothing AndAlso _comments IsNot Nothing) Then
                _comments = value
                OnPropertyChanged("Comments")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property IsPolled As Int32
        Get
            Return _isPolled
        End Get
        Set(ByVal value As Int32)
            ' IsPolled is an Int32, not a Boolean, so any value is accepted. Going from 1 to 2
            ' counts as a change just as 0 to 1 does, and no range check is made.
            If (CObj(_isPolled) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _isPolled.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_isPolled) IsNot Nothing) Then
                _isPolled = value
                OnPropertyChanged("IsPolled")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PollEntityID As Int64
        Get
            Return _pollEntityID
        End Get
        Set(ByVal value As Int64)
            ' Compared with Int64.Equals. Assigning the value already held, such as 0 on a
            ' parameterless-built instance, leaves the Items cache intact.
            If (CObj(_pollEntityID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _pollEntityID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_pollEntityID) IsNot Nothing) Then
                _pollEntityID = value
                OnPropertyChanged("PollEntityID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Overwrite As Int32
        Get
            Return _overwrite
        End Get
        Set(ByVal value As Int32)
            ' The setter only compares and never validates, so negative values such as the
            ' Int32.MinValue sentinel are stored like any other.
            If (CObj(_overwrite) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _overwrite.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_overwrite) IsNot Nothing) Then
                _overwrite = value
                OnPropertyChanged("Overwrite")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property UseDefaultTransalation As Int32
        Get
            Return _useDefaultTransalation
        End Get
        Set(ByVal value As Int32)
            ' The name UseDefaultTransalation, spelled this way, is also the event argument, the
            ' Items key, the reader and dictionary key and the PropertyInformation lookup string.
            ' Renaming the property means changing all of those strings together.
            If (CObj(_useDefaultTransalation) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _useDefaultTransalation.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_useDefaultTransalation) IsNot Nothing) Then
                _useDefaultTransalation = value
                OnPropertyChanged("UseDefaultTransalation")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property POSSystem As String
        Get
            Return _pOSSystem
        End Get
        Set(ByVal value As String)
            ' A new instance holds Nothing here, so the first assignment of any string that is not
            ' Nothing, even String.Empty, takes the first branch and raises the event.
            If (_pOSSystem Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _pOSSystem.Equals(value) OrElse value Is Nothing AndAlso _pOSSystem IsNot Nothing) Then
                _pOSSystem = value
                OnPropertyChanged("POSSystem")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ApplyCode As Int32
        Get
            Return _applyCode
        End Get
        Set(ByVal value As Int32)
            ' Compared by value only. The event name is a literal string, so it must match the
            ' property name exactly; nothing derives it.
            If (CObj(_applyCode) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _applyCode.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_applyCode) IsNot Nothing) Then
                _applyCode = value
                OnPropertyChanged("ApplyCode")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Sched_PollEach As String
        Get
            Return _sched_PollEach
        End Get
        Set(ByVal value As String)
            ' Stored as free text. The setter keeps whatever string it is given and only compares
            ' it with the stored one.
            If (_sched_PollEach Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _sched_PollEach.Equals(value) OrElse value Is Nothing AndAlso _sched_PollEach IsNot Nothing) Then
                _sched_PollEach = value
                OnPropertyChanged("Sched_PollEach")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Sched_DayOfWeek As String
        Get
            Return _sched_DayOfWeek
        End Get
        Set(ByVal value As String)
            ' Example: with "X" stored, assigning Nothing makes the first two alternatives False
            ' and the third True, so the field becomes Nothing, the event fires and the cache is
            ' cleared.
            If (_sched_DayOfWeek Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _sched_DayOfWeek.Equals(value) OrElse value Is Nothing AndAlso _sched_DayOfWeek IsNot Nothing) Then
                _sched_DayOfWeek = value
                OnPropertyChanged("Sched_DayOfWeek")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Sched_Time As String
        Get
            Return _sched_Time
        End Get
        Set(ByVal value As String)
            ' Held as a String, so no parsing or format check happens on assignment. Values
            ' differing only by a trailing space count as different and raise the event.
            If (_sched_Time Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _sched_Time.Equals(value) OrElse value Is Nothing AndAlso _sched_Time IsNot Nothing) Then
                _sched_Time = value
                OnPropertyChanged("Sched_Time")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Sched_Retries As Int32
        Get
            Return _sched_Retries
        End Get
        Set(ByVal value As Int32)
            ' Zero and negative counts are stored unchanged. Empty uses Int32.MinValue here, as it
            ' does for every Int32 property.
            If (CObj(_sched_Retries) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _sched_Retries.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_sched_Retries) IsNot Nothing) Then
                _sched_Retries = value
                OnPropertyChanged("Sched_Retries")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Sched_NotifyFailure As Int32
        Get
            Return _sched_NotifyFailure
        End Get
        Set(ByVal value As Int32)
            ' Same value comparison as the other Int32 properties. Assigning the current value,
            ' for example 1 over 1, raises no event.
            If (CObj(_sched_NotifyFailure) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _sched_NotifyFailure.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_sched_NotifyFailure) IsNot Nothing) Then
                _sched_NotifyFailure = value
                OnPropertyChanged("Sched_NotifyFailure")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Sched_NotifySuccess As Int32
        Get
            Return _sched_NotifySuccess
        End Get
        Set(ByVal value As Int32)
            ' Set independently of Sched_NotifyFailure. Nothing here ties the two values together,
            ' so any combination can be stored.
            If (CObj(_sched_NotifySuccess) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _sched_NotifySuccess.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_sched_NotifySuccess) IsNot Nothing) Then
                _sched_NotifySuccess = value
                OnPropertyChanged("Sched_NotifySuccess")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Trigger_Code As Int32
        Get
            Return _trigger_Code
        End Get
        Set(ByVal value As Int32)
            ' Trigger_Code keeps any Int32. Only a differing value reaches the assignment, the
            ' event and the cache reset.
            If (CObj(_trigger_Code) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _trigger_Code.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_trigger_Code) IsNot Nothing) Then
                _trigger_Code = value
                OnPropertyChanged("Trigger_Code")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PollCommand As String
        Get
            Return _pollCommand
        End Get
        Set(ByVal value As String)
            ' Null-aware string comparison as for Entity. Replacing a command with an identical
            ' string raises nothing.
            If (_pollCommand Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _pollCommand.Equals(value) OrElse value Is Nothing AndAlso _pollCommand IsNot Nothing) Then
                _pollCommand = value
                OnPropertyChanged("PollCommand")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ExecuteCode As Int32
        Get
            Return _executeCode
        End Get
        Set(ByVal value As Int32)
            ' Compared with Int32.Equals. A change from Int32.MinValue to 0 is a real change and
            ' raises the event.
            If (CObj(_executeCode) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _executeCode.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_executeCode) IsNot Nothing) Then
                _executeCode = value
                OnPropertyChanged("ExecuteCode")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property UndefinedGroup As String
        Get
            Return _undefinedGroup
        End Get
        Set(ByVal value As String)
            ' Set independently of UndefinedGroupID. Nothing here keeps the name and the ID
            ' consistent with each other.
            If (_undefinedGroup Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _undefinedGroup.Equals(value) OrElse value Is Nothing AndAlso _undefinedGroup IsNot Nothing) Then
                _undefinedGroup = value
                OnPropertyChanged("UndefinedGroup")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property UndefinedGroupID As Int64
        Get
            Return _undefinedGroupID
        End Get
        Set(ByVal value As Int64)
            ' Int64 compared by value. Its sentinel is Int64.MinValue in the reader path, the
            ' dictionary path and Empty.
            If (CObj(_undefinedGroupID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _undefinedGroupID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_undefinedGroupID) IsNot Nothing) Then
                _undefinedGroupID = value
                OnPropertyChanged("UndefinedGroupID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property UndefinedSaleItem As String
        Get
            Return _undefinedSaleItem
        End Get
        Set(ByVal value As String)
            ' Independent of UndefinedSaleItemID, with the same string comparison rules as Entity.
            If (_undefinedSaleItem Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _undefinedSaleItem.Equals(value) OrElse value Is Nothing AndAlso _undefinedSaleItem IsNot Nothing) Then
                _undefinedSaleItem = value
                OnPropertyChanged("UndefinedSaleItem")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property UndefinedSaleItemID As Int64
        Get
            Return _undefinedSaleItemID
        End Get
        Set(ByVal value As Int64)
            ' Compared by value. Assigning the ID already held leaves the cached Items dictionary
            ' in place.
            If (CObj(_undefinedSaleItemID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _undefinedSaleItemID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_undefinedSaleItemID) IsNot Nothing) Then
                _undefinedSaleItemID = value
                OnPropertyChanged("UndefinedSaleItemID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CalcCategories As Int32
        Get
            Return _calcCategories
        End Get
        Set(ByVal value As Int32)
            ' The Calc* values are Int32 rather than Boolean, so any integer is stored, and a
            ' change from 1 to 2 raises the event.
            If (CObj(_calcCategories) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _calcCategories.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_calcCategories) IsNot Nothing) Then
                _calcCategories = value
                OnPropertyChanged("CalcCategories")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CalcFinancial As Int32
        Get
            Return _calcFinancial
        End Get
        Set(ByVal value As Int32)
            ' Same Int32 comparison. Equal values skip the event and keep the cache.
            If (CObj(_calcFinancial) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _calcFinancial.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_calcFinancial) IsNot Nothing) Then
                _calcFinancial = value
                OnPropertyChanged("CalcFinancial")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CalcVariance As Int32
        Get
            Return _calcVariance
        End Get
        Set(ByVal value As Int32)
            ' Same Int32 comparison. Only a differing value is stored.
            If (CObj(_calcVariance) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _calcVariance.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_calcVariance) IsNot Nothing) Then
                _calcVariance = value
                OnPropertyChanged("CalcVariance")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CalcSalesGeneral As Int32
        Get
            Return _calcSalesGeneral
        End Get
        Set(ByVal value As Int32)
            ' Same Int32 comparison. Only a differing value clears the cache.
            If (CObj(_calcSalesGeneral) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _calcSalesGeneral.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_calcSalesGeneral) IsNot Nothing) Then
                _calcSalesGeneral = value
                OnPropertyChanged("CalcSalesGeneral")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property BackAfterMidnight As Int32
        Get
            Return _backAfterMidnight
        End Get
        Set(ByVal value As Int32)
            ' Stored as Int32 with no range check. Any differing value raises the event.
            If (CObj(_backAfterMidnight) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _backAfterMidnight.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_backAfterMidnight) IsNot Nothing) Then
                _backAfterMidnight = value
                OnPropertyChanged("BackAfterMidnight")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PrintRewardsSummary As Int32
        Get
            Return _printRewardsSummary
        End Get
        Set(ByVal value As Int32)
            ' Same value comparison. Reassigning the current value raises nothing.
            If (CObj(_printRewardsSummary) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _printRewardsSummary.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_printRewardsSummary) IsNot Nothing) Then
                _printRewardsSummary = value
                OnPropertyChanged("PrintRewardsSummary")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property IPAddress As String
        Get
            Return _iPAddress
        End Get
        Set(ByVal value As String)
            ' Held as a plain string. No address format is checked, and "a" and "a " count as
            ' different values.
            If (_iPAddress Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _iPAddress.Equals(value) OrElse value Is Nothing AndAlso _iPAddress IsNot Nothing) Then
                _iPAddress = value
                OnPropertyChanged("IPAddress")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CheckIPAddress As Byte
        Get
            Return _checkIPAddress
        End Get
        Set(ByVal value As Byte)
            ' The boxed Byte is never Nothing, so only Byte.Equals decides. A new instance holds
            ' 0, so assigning 0 raises nothing while assigning 1 raises the event.
            If (CObj(_checkIPAddress) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _checkIPAddress.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_checkIPAddress) IsNot Nothing) Then
                _checkIPAddress = value
                OnPropertyChanged("CheckIPAddress")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property POSStatus As Int32
        Get
            Return _pOSStatus
        End Get
        Set(ByVal value As Int32)
            ' Compared by value. Its sentinel is Int32.MinValue in the reader path, the dictionary
            ' path and Empty.
            If (CObj(_pOSStatus) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _pOSStatus.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_pOSStatus) IsNot Nothing) Then
                _pOSStatus = value
                OnPropertyChanged("POSStatus")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property POSStoreCode As String
        Get
            Return _pOSStoreCode
        End Get
        Set(ByVal value As String)
            ' String with the same null-aware rules. Assigning String.Empty over Nothing counts as
            ' a change.
            If (_pOSStoreCode Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _pOSStoreCode.Equals(value) OrElse value Is Nothing AndAlso _pOSStoreCode IsNot Nothing) Then
                _pOSStoreCode = value
                OnPropertyChanged("POSStoreCode")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property AllowPOSStaffUpdate As Boolean
        Get
            Return _allowPOSStaffUpdate
        End Get
        Set(ByVal value As Boolean)
            ' Only two values exist. On a new instance, assigning True raises the event once, and
            ' assigning True again does nothing.
            If (CObj(_allowPOSStaffUpdate) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _allowPOSStaffUpdate.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_allowPOSStaffUpdate) IsNot Nothing) Then
                _allowPOSStaffUpdate = value
                OnPropertyChanged("AllowPOSStaffUpdate")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property AllowPOSProductUpdate As Boolean
        Get
            Return _allowPOSProductUpdate
        End Get
        Set(ByVal value As Boolean)
            ' Same Boolean comparison. Assigning False to a new instance matches its default and
            ' raises nothing.
            If (CObj(_allowPOSProductUpdate) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _allowPOSProductUpdate.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_allowPOSProductUpdate) IsNot Nothing) Then
                _allowPOSProductUpdate = value
                OnPropertyChanged("AllowPOSProductUpdate")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Leaves every field at its CLR default: 0 for numbers, Nothing for strings and False for
    ''' Booleans. These differ from the MinValue sentinels used by Empty and the data constructors,
    ''' so a default-built instance does not hold the same values as Empty.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies each argument straight into its field in declaration order, bypassing the setters, so
    ''' OnPropertyChanged is not called and nothing is compared or checked. Any change to the field
    ''' list has to be mirrored here and in the other constructors, Items, Empty and
    ''' PropertyInformation.
    ''' </summary>
    Public Sub New(ByVal pollConfigurationID As Int64, ByVal entityID As Int64, ByVal entity As String, ByVal comments As String, ByVal isPolled As Int32, ByVal pollEntityID As Int64, ByVal overwrite As Int32, ByVal useDefaultTransalation As Int32, ByVal pOSSystem As String, ByVal applyCode As Int32, ByVal sched_PollEach As String, ByVal sched_DayOfWeek As String, ByVal sched_Time As String, ByVal sched_Retries As Int32, ByVal sched_NotifyFailure As Int32, ByVal sched_NotifySuccess As Int32, ByVal trigger_Code As Int32, ByVal pollCommand As String, ByVal executeCode As Int32, ByVal undefinedGroup As String, ByVal undefinedGroupID As Int64, ByVal undefinedSaleItem As String, ByVal undefinedSaleItemID As Int64, ByVal calcCategories As Int32, ByVal calcFinancial As Int32, ByVal calcVariance As Int32, ByVal calcSalesGeneral As Int32, ByVal backAfterMidnight As Int32, ByVal printRewardsSummary As Int32, ByVal iPAddress As String, ByVal checkIPAddress As Byte, ByVal pOSStatus As Int32, ByVal pOSStoreCode As String, ByVal allowPOSStaffUpdate As Boolean, ByVal allowPOSProductUpdate As Boolean)
        Me._pollConfigurationID = pollConfigurationID
        Me._entityID = entityID
        Me._entity = entity
        Me._comments = comments
        Me._isPolled = isPolled
        Me._pollEntityID = pollEntityID
        Me._overwrite = overwrite
        Me._useDefaultTransalation = useDefaultTransalation
        Me._pOSSystem = pOSSystem
        Me._applyCode = applyCode
        Me._sched_PollEach = sched_PollEach
        Me._sched_DayOfWeek = sched_DayOfWeek
        Me._sched_Time = sched_Time
        Me._sched_Retries = sched_Retries
        Me._sched_NotifyFailure = sched_NotifyFailure
        Me._sched_NotifySuccess = sched_NotifySuccess
        Me._trigger_Code = trigger_Code
        Me._pollCommand = pollCommand
        Me._executeCode = executeCode
        Me._undefinedGroup = undefinedGroup
        Me._undefinedGroupID = undefinedGroupID
        Me._undefinedSaleItem = undefinedSaleItem
        Me._undefinedSaleItemID = undefinedSaleItemID
        Me._calcCategories = calcCategories
        Me._calcFinancial = calcFinancial
        Me._calcVariance = calcVariance
        Me._calcSalesGeneral = calcSalesGeneral
        Me._backAfterMidnight = backAfterMidnight
        Me._printRewardsSummary = printRewardsSummary
        Me._iPAddress = iPAddress
        Me._checkIPAddress = checkIPAddress
        Me._pOSStatus = pOSStatus
        Me._pOSStoreCode = pOSStoreCode
        Me._allowPOSStaffUpdate = allowPOSStaffUpdate
        Me._allowPOSProductUpdate = allowPOSProductUpdate
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        ' Delegates to the two-argument form with closeAfterRead set to True, so the reader is
        ' closed once the values are read. A caller reading several rows from one reader must use
        ' the other overload and pass False.
        MyClass.New(reader, True)
    End Sub

    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
        ' Each field is read through TryGetValueFromReader with a name equal to the property name.
        ' The type argument fixes the result type, and the third argument is passed as the
        ' fallback: MinValue for Int32 and Int64, Nothing for strings, 0 for the Byte and False
        ' for the Booleans.
        Me._pollConfigurationID = TryGetValueFromReader(Of Global.System.Int64)(reader, "PollConfigurationID", Int64.MinValue)
        Me._entityID = TryGetValueFromReader(Of Global.System.Int64)(reader, "EntityID", Int64.MinValue)
        ' String fallbacks are Nothing here, whereas the IDictionary constructor passes
        ' String.Empty for the same names.
        Me._entity = TryGetValueFromReader(Of Global.System.String)(reader, "Entity", Nothing)
        Me._comments = TryGetValueFromReader(Of Global.System.String)(reader, "Comments", Nothing)
        Me._isPolled = TryGetValueFromReader(Of Global.System.Int32)(reader, "IsPolled", Int32.MinValue)
        Me._pollEntityID = TryGetValueFromReader(Of Global.System.Int64)(reader, "PollEntityID", Int64.MinValue)
        Me._overwrite = TryGetValueFromReader(Of Global.System.Int32)(reader, "Overwrite", Int32.MinValue)
        Me._useDefaultTransalation = TryGetValueFromReader(Of Global.System.Int32)(reader, "UseDefaultTransalation", Int32.MinValue)
        Me._pOSSystem = TryGetValueFromReader(Of Global.System.String)(reader, "POSSystem", Nothing)
        Me._applyCode = TryGetValueFromReader(Of Global.System.Int32)(reader, "ApplyCode", Int32.MinValue)
        Me._sched_PollEach = TryGetValueFromReader(Of Global.System.String)(reader, "Sched_PollEach", Nothing)
        Me._sched_DayOfWeek = TryGetValueFromReader(Of Global.System.String)(reader, "Sched_DayOfWeek", Nothing)
        Me._sched_Time = TryGetValueFromReader(Of Global.System.String)(reader, "Sched_Time", Nothing)
        Me._sched_Retries = TryGetValueFromReader(Of Global.System.Int32)(reader, "Sched_Retries", Int32.MinValue)
        Me._sched_NotifyFailure = TryGetValueFromReader(Of Global.System.Int32)(reader, "Sched_NotifyFailure", Int32.MinValue)
        Me._sched_NotifySuccess = TryGetValueFromReader(Of Global.System.Int32)(reader, "Sched_NotifySuccess", Int32.MinValue)
        Me._trigger_Code = TryGetValueFromReader(Of Global.System.Int32)(reader, "Trigger_Code", Int32.MinValue)
        Me._pollCommand = TryGetValueFromReader(Of Global.System.String)(reader, "PollCommand", Nothing)
        Me._executeCode = TryGetValueFromReader(Of Global.System.Int32)(reader, "ExecuteCode", Int32.MinValue)
        Me._undefinedGroup = TryGetValueFromReader(Of Global.System.String)(reader, "UndefinedGroup", Nothing)
        Me._undefinedGroupID = TryGetValueFromReader(Of Global.System.Int64)(reader, "UndefinedGroupID", Int64.MinValue)
        Me._undefinedSaleItem = TryGetValueFromReader(Of Global.System.String)(reader, "UndefinedSaleItem", Nothing)
        Me._undefinedSaleItemID = TryGetValueFromReader(Of Global.System.Int64)(reader, "UndefinedSaleItemID", Int64.MinValue)
        Me._calcCategories = TryGetValueFromReader(Of Global.System.Int32)(reader, "CalcCategories", Int32.MinValue)
        Me._calcFinancial = TryGetValueFromReader(Of Global.System.Int32)(reader, "CalcFinancial", Int32.MinValue)
        Me._calcVariance = TryGetValueFromReader(Of Global.System.Int32)(reader, "CalcVariance", Int32.MinValue)
        Me._calcSalesGeneral = TryGetValueFromReader(Of Global.System.Int32)(reader, "CalcSalesGeneral", Int32.MinValue)
        Me._backAfterMidnight = TryGetValueFromReader(Of Global.System.Int32)(reader, "BackAfterMidnight", Int32.MinValue)
        Me._printRewardsSummary = TryGetValueFromReader(Of Global.System.Int32)(reader, "PrintRewardsSummary", Int32.MinValue)
        Me._iPAddress = TryGetValueFromReader(Of Global.System.String)(reader, "IPAddress", Nothing)
        ' The literal 0 is a constant that fits in Byte, so it is accepted as the fallback for the
        ' Of Byte call.
        Me._checkIPAddress = TryGetValueFromReader(Of Global.System.Byte)(reader, "CheckIPAddress", 0)
        Me._pOSStatus = TryGetValueFromReader(Of Global.System.Int32)(reader, "POSStatus", Int32.MinValue)
        Me._pOSStoreCode = TryGetValueFromReader(Of Global.System.String)(reader, "POSStoreCode", Nothing)
        Me._allowPOSStaffUpdate = TryGetValueFromReader(Of Global.System.Boolean)(reader, "AllowPOSStaffUpdate", False)
        Me._allowPOSProductUpdate = TryGetValueFromReader(Of Global.System.Boolean)(reader, "AllowPOSProductUpdate", False)
        'If a procedure should close after read then close it!
        If closeAfterRead Then
            ' Reached only after every field has been read. If a read throws first, this line is
            ' skipped and the reader is not closed here.
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Builds from any IDictionary keyed by property name, such as the Dictionary returned by
    ''' Items, which implements IDictionary and uses the same keys. Fields are written directly, so
    ''' no change events are raised.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        Me._pollConfigurationID = TryGetValueFromDictionary(Of Int64)(dictionary, "PollConfigurationID", Int64.MinValue)
        Me._entityID = TryGetValueFromDictionary(Of Int64)(dictionary, "EntityID", Int64.MinValue)
        ' Strings fall back to String.Empty here, not Nothing as in the reader constructor, so the
        ' same absent name yields different string values depending on the source.
        Me._entity = TryGetValueFromDictionary(Of String)(dictionary, "Entity", String.Empty)
        Me._comments = TryGetValueFromDictionary(Of String)(dictionary, "Comments", String.Empty)
        Me._isPolled = TryGetValueFromDictionary(Of Int32)(dictionary, "IsPolled", Int32.MinValue)
        Me._pollEntityID = TryGetValueFromDictionary(Of Int64)(dictionary, "PollEntityID", Int64.MinValue)
        Me._overwrite = TryGetValueFromDictionary(Of Int32)(dictionary, "Overwrite", Int32.MinValue)
        Me._useDefaultTransalation = TryGetValueFromDictionary(Of Int32)(dictionary, "UseDefaultTransalation", Int32.MinValue)
        Me._pOSSystem = TryGetValueFromDictionary(Of String)(dictionary, "POSSystem", String.Empty)
        Me._applyCode = TryGetValueFromDictionary(Of Int32)(dictionary, "ApplyCode", Int32.MinValue)
        Me._sched_PollEach = TryGetValueFromDictionary(Of String)(dictionary, "Sched_PollEach", String.Empty)
        Me._sched_DayOfWeek = TryGetValueFromDictionary(Of String)(dictionary, "Sched_DayOfWeek", String.Empty)
        Me._sched_Time = TryGetValueFromDictionary(Of String)(dictionary, "Sched_Time", String.Empty)
        Me._sched_Retries = TryGetValueFromDictionary(Of Int32)(dictionary, "Sched_Retries", Int32.MinValue)
        Me._sched_NotifyFailure = TryGetValueFromDictionary(Of Int32)(dictionary, "Sched_NotifyFailure", Int32.MinValue)
        Me._sched_NotifySuccess = TryGetValueFromDictionary(Of Int32)(dictionary, "Sched_NotifySuccess", Int32.MinValue)
        Me._trigger_Code = TryGetValueFromDictionary(Of Int32)(dictionary, "Trigger_Code", Int32.MinValue)
        Me._pollCommand = TryGetValueFromDictionary(Of String)(dictionary, "PollCommand", String.Empty)
        Me._executeCode = TryGetValueFromDictionary(Of Int32)(dictionary, "ExecuteCode", Int32.MinValue)
        Me._undefinedGroup = TryGetValueFromDictionary(Of String)(dictionary, "UndefinedGroup", String.Empty)
        Me._undefinedGroupID = TryGetValueFromDictionary(Of Int64)(dictionary, "UndefinedGroupID", Int64.MinValue)
        Me._undefinedSaleItem = TryGetValueFromDictionary(Of String)(dictionary, "UndefinedSaleItem", String.Empty)
        Me._undefinedSaleItemID = TryGetValueFromDictionary(Of Int64)(dictionary, "UndefinedSaleItemID", Int64.MinValue)
        Me._calcCategories = TryGetValueFromDictionary(Of Int32)(dictionary, "CalcCategories", Int32.MinValue)
        Me._calcFinancial = TryGetValueFromDictionary(Of Int32)(dictionary, "CalcFinancial", Int32.MinValue)
        Me._calcVariance = TryGetValueFromDictionary(Of Int32)(dictionary, "CalcVariance", Int32.MinValue)
        Me._calcSalesGeneral = TryGetValueFromDictionary(Of Int32)(dictionary, "CalcSalesGeneral", Int32.MinValue)
        Me._backAfterMidnight = TryGetValueFromDictionary(Of Int32)(dictionary, "BackAfterMidnight", Int32.MinValue)
        Me._printRewardsSummary = TryGetValueFromDictionary(Of Int32)(dictionary, "PrintRewardsSummary", Int32.MinValue)
        Me._iPAddress = TryGetValueFromDictionary(Of String)(dictionary, "IPAddress", String.Empty)
        ' The Byte fallback is 0, matching the reader constructor and Empty.
        Me._checkIPAddress = TryGetValueFromDictionary(Of Byte)(dictionary, "CheckIPAddress", 0)
        Me._pOSStatus = TryGetValueFromDictionary(Of Int32)(dictionary, "POSStatus", Int32.MinValue)
        Me._pOSStoreCode = TryGetValueFromDictionary(Of String)(dictionary, "POSStoreCode", String.Empty)
        ' Both Booleans fall back to False, matching the reader path and Empty.
        Me._allowPOSStaffUpdate = TryGetValueFromDictionary(Of Boolean)(dictionary, "AllowPOSStaffUpdate", False)
        Me._allowPOSProductUpdate = TryGetValueFromDictionary(Of Boolean)(dictionary, "AllowPOSProductUpdate", False)
    End Sub

    ''' <summary>
    ''' XmlIgnore keeps XmlSerializer from writing this computed dictionary; the data is carried by
    ''' the individual properties.
    ''' </summary>
    <XmlIgnore()>  _
    Public Overrides ReadOnly Property Items As Dictionary(Of String, Object)
        Get
            ' Built only when the cache is Nothing. After that, the same Dictionary object is
            ' returned until a setter changes a value and clears it.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                ' Value-type fields are boxed as they are added, so the entries are snapshots
                ' taken at build time, and a later field change shows up only because the setter
                ' discards the cache. Dictionary.Add throws ArgumentException on a repeated key,
                ' so all 35 keys must stay distinct.
                _items.Add("PollConfigurationID", Me._pollConfigurationID)
                _items.Add("EntityID", Me._entityID)
                _items.Add("Entity", Me._entity)
                _items.Add("Comments", Me._comments)
                _items.Add("IsPolled", Me._isPolled)
                _items.Add("PollEntityID", Me._pollEntityID)
                _items.Add("Overwrite", Me._overwrite)
                _items.Add("UseDefaultTransalation", Me._useDefaultTransalation)
                _items.Add("POSSystem", Me._pOSSystem)
                _items.Add("ApplyCode", Me._applyCode)
                _items.Add("Sched_PollEach", Me._sched_PollEach)
                _items.Add("Sched_DayOfWeek", Me._sched_DayOfWeek)
                _items.Add("Sched_Time", Me._sched_Time)
                _items.Add("Sched_Retries", Me._sched_Retries)
                _items.Add("Sched_NotifyFailure", Me._sched_NotifyFailure)
                _items.Add("Sched_NotifySuccess", Me._sched_NotifySuccess)
                _items.Add("Trigger_Code", Me._trigger_Code)
                _items.Add("PollCommand", Me._pollCommand)
                _items.Add("ExecuteCode", Me._executeCode)
                _items.Add("UndefinedGroup", Me._undefinedGroup)
                _items.Add("UndefinedGroupID", Me._undefinedGroupID)
                _items.Add("UndefinedSaleItem", Me._undefinedSaleItem)
                _items.Add("UndefinedSaleItemID", Me._undefinedSaleItemID)
                _items.Add("CalcCategories", Me._calcCategories)
                _items.Add("CalcFinancial", Me._calcFinancial)
                _items.Add("CalcVariance", Me._calcVariance)
                _items.Add("CalcSalesGeneral", Me._calcSalesGeneral)
                _items.Add("BackAfterMidnight", Me._backAfterMidnight)
                _items.Add("PrintRewardsSummary", Me._printRewardsSummary)
                _items.Add("IPAddress", Me._iPAddress)
                _items.Add("CheckIPAddress", Me._checkIPAddress)
                _items.Add("POSStatus", Me._pOSStatus)
                _items.Add("POSStoreCode", Me._pOSStoreCode)
                _items.Add("AllowPOSStaffUpdate", Me._allowPOSStaffUpdate)
                _items.Add("AllowPOSProductUpdate", Me._allowPOSProductUpdate)
            End If
            ' Callers receive the cached object itself, so anything they add to or change in it
            ' stays in place until the next value change causes a rebuild.
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' Shared, so a single Empty instance serves every caller and is created on first use.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private Shared _empty As PollConfiguration
    Public Shared ReadOnly Property Empty As PollConfiguration
        Get
            ' Created on the first read of Empty. Later reads return that same object, so a change
            ' made through it is seen by every later caller.
            If _empty Is Nothing Then
                _empty = New PollConfiguration()
                ' Unlike the constructors, this block goes through the property setters, so each
                ' assignment that differs from the CLR default calls OnPropertyChanged on the new
                ' instance and clears its cache. Example: PollConfigurationID goes from 0 to
                ' Int64.MinValue and raises the event, while CheckIPAddress is set to 0, its
                ' existing default, and raises nothing.
                With _empty
                    .PollConfigurationID = Int64.MinValue
                    .EntityID = Int64.MinValue
                    ' Strings go from Nothing to String.Empty, which the setter counts as a change
                    ' because the old value is Nothing and the new one is not.
                    .Entity = String.Empty
                    .Comments = String.Empty
                    .IsPolled = Int32.MinValue
                    .PollEntityID = Int64.MinValue
                    .Overwrite = Int32.MinValue
                    .UseDefaultTransalation = Int32.MinValue
                    .POSSystem = String.Empty
                    .ApplyCode = Int32.MinValue
                    .Sched_PollEach = String.Empty
                    .Sched_DayOfWeek = String.Empty
                    .Sched_Time = String.Empty
                    .Sched_Retries = Int32.MinValue
                    .Sched_NotifyFailure = Int32.MinValue
                    .Sched_NotifySuccess = Int32.MinValue
                    .Trigger_Code = Int32.MinValue
                    .PollCommand = String.Empty
                    .ExecuteCode = Int32.MinValue
                    .UndefinedGroup = String.Empty
                    .UndefinedGroupID = Int64.MinValue
                    .UndefinedSaleItem = String.Empty
                    .UndefinedSaleItemID = Int64.MinValue
                    .CalcCategories = Int32.MinValue
                    .CalcFinancial = Int32.MinValue
                    .CalcVariance = Int32.MinValue
                    .CalcSalesGeneral = Int32.MinValue
                    .BackAfterMidnight = Int32.MinValue
                    .PrintRewardsSummary = Int32.MinValue
                    .IPAddress = String.Empty
                    .CheckIPAddress = 0
                    .POSStatus = Int32.MinValue
                    .POSStoreCode = String.Empty
                    ' Both Booleans are already False on a new instance, so these two assignments
                    ' raise no event.
                    .AllowPOSStaffUpdate = False
                    .AllowPOSProductUpdate = False
                End With
            End If
            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' Builds a new PropertyInfoCollection on every call by looking up each public property by name
    ''' through reflection, in field order. Type.GetProperty returns Nothing for a name that matches
    ''' no public property, so after a rename this list would receive Nothing rather than fail.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim properties As New PropertyInfoCollection
        Dim objectType As Type = GetType(PollConfiguration)
        properties.Add(objectType.GetProperty("PollConfigurationID"))
        properties.Add(objectType.GetProperty("EntityID"))
        properties.Add(objectType.GetProperty("Entity"))
        properties.Add(objectType.GetProperty("Comments"))
        properties.Add(objectType.GetProperty("IsPolled"))
        properties.Add(objectType.GetProperty("PollEntityID"))
        properties.Add(objectType.GetProperty("Overwrite"))
        properties.Add(objectType.GetProperty("UseDefaultTransalation"))
        properties.Add(objectType.GetProperty("POSSystem"))
        properties.Add(objectType.GetProperty("ApplyCode"))
        properties.Add(objectType.GetProperty("Sched_PollEach"))
        properties.Add(objectType.GetProperty("Sched_DayOfWeek"))
        properties.Add(objectType.GetProperty("Sched_Time"))
        properties.Add(objectType.GetProperty("Sched_Retries"))
        properties.Add(objectType.GetProperty("Sched_NotifyFailure"))
        properties.Add(objectType.GetProperty("Sched_NotifySuccess"))
        properties.Add(objectType.GetProperty("Trigger_Code"))
        properties.Add(objectType.GetProperty("PollCommand"))
        properties.Add(objectType.GetProperty("ExecuteCode"))
        properties.Add(objectType.GetProperty("UndefinedGroup"))
        properties.Add(objectType.GetProperty("UndefinedGroupID"))
        properties.Add(objectType.GetProperty("UndefinedSaleItem"))
        properties.Add(objectType.GetProperty("UndefinedSaleItemID"))
        properties.Add(objectType.GetProperty("CalcCategories"))
        properties.Add(objectType.GetProperty("CalcFinancial"))
        properties.Add(objectType.GetProperty("CalcVariance"))
        properties.Add(objectType.GetProperty("CalcSalesGeneral"))
        properties.Add(objectType.GetProperty("BackAfterMidnight"))
        properties.Add(objectType.GetProperty("PrintRewardsSummary"))
        properties.Add(objectType.GetProperty("IPAddress"))
        properties.Add(objectType.GetProperty("CheckIPAddress"))
        properties.Add(objectType.GetProperty("POSStatus"))
        properties.Add(objectType.GetProperty("POSStoreCode"))
        properties.Add(objectType.GetProperty("AllowPOSStaffUpdate"))
        properties.Add(objectType.GetProperty("AllowPOSProductUpdate"))
        ' The collection holds 35 entries, one per property, in the same order as the Items keys.
        Return properties
    End Function

    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        ' Returns a fresh collection from PropertyInformation on each call, so both methods
        ' describe the same 35 properties in the same order.
        Return PropertyInformation()
    End Function

End Class
