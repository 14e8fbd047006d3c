Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web
Imports System.Xml.Serialization
Imports RENVATEC.Utilities

''' <summary>
''' This is a class for creating an object to encapsulate the data.
''' </summary>
<Serializable()> _
Public Class OfflineCashManagementServerToClient
    Inherits MxBusinessObject

    ''' <summary>
    ''' Writes this object and everything reachable through its public read/write properties as XML.
    ''' Items carries XmlIgnore, so the cached dictionary is never written. XmlSerializer also needs
    ''' the public parameterless constructor below.
    ''' </summary>
    Public Function SerializeToXml() As String
        ' The text is captured in this local inside the Using block and returned only after End
        ' Using, so the StringWriter is disposed before the caller receives the string, and the
        ' string stays valid after disposal.
        Dim result As String
        Using strWriter As New System.IO.StringWriter
            ' A new XmlSerializer is built on every call for the declared type. Its constructor
            ' walks every public read/write property and the types they expose, and throws
            ' InvalidOperationException if any of those types cannot be mapped to XML. That
            ' includes each list and settings type used below.
            Dim xs As New Xml.Serialization.XmlSerializer(GetType(OfflineCashManagementServerToClient))
            ' Serializing Me writes each property with its current value, including the contents
            ' of nested objects. Because the serializer was built for this exact type, passing an
            ' instance of a derived class makes Serialize throw InvalidOperationException unless
            ' that type is made known to the serializer.
            xs.Serialize(strWriter, Me)
            ' StringWriter reports UTF-16 as its encoding, so the XML declaration at the top of
            ' this string names utf-16 even when the text is later written out in another
            ' encoding.
            result = strWriter.ToString()
        End Using

        ' Reading the text back needs an XmlSerializer for this same type. It creates the object
        ' through the public parameterless constructor and then assigns through the setters, so
        ' each restored value clears _items as it is set.
        Return result
    End Function

    ''' <summary>
    ''' DebuggerBrowsable Never hides each backing field in the debugger, so only the matching
    ''' property shows.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _withSettings As Boolean

    ''' <summary>
    ''' The property is Overridable. A derived class that overrides the setter must still set _items
    ''' to Nothing, or Items keeps reporting the value cached before. For example, read Items, then
    ''' set WithSettings to True: because this setter clears _items, the next Items read builds a
    ''' new dictionary whose "WithSettings" entry is True.
    ''' </summary>
    Public Overridable Property WithSettings() As Boolean
        Get
            Return _withSettings
        End Get
        Set(ByVal value As Boolean)
            ' Every setter clears the cached Items dictionary so the next read rebuilds it from
            ' the current fields. A setter that skips this leaves Items returning the old value.
            _withSettings = value
            ' Items holds this Boolean as a boxed copy taken when the dictionary is built. Without
            ' this line, a later read of Items would still show the old value.
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _entityStatus As EntityAndStatus

    ''' <summary>
    ''' The getter hands out the stored reference itself. Changes made through that reference to the
    ''' object show up in Items too, because Items holds the same reference, but those changes never
    ''' pass through this setter.
    ''' </summary>
    Public Overridable Property EntityStatus() As EntityAndStatus
        Get
            Return _entityStatus
        End Get
        Set(ByVal value As EntityAndStatus)
            _entityStatus = value
            ' There is no equality check, so assigning the same reference again still discards the
            ' cached dictionary and forces a rebuild on the next Items read.
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _offlineValues As OfflineFloatValue

    Public Overridable Property OfflineValues() As OfflineFloatValue
        Get
            Return _offlineValues
        End Get
        Set(ByVal value As OfflineFloatValue)
            _offlineValues = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _offlineSync As OfflineSync

    Public Overridable Property OfflineSync() As OfflineSync
        Get
            Return _offlineSync
        End Get
        Set(ByVal value As OfflineSync)
            _offlineSync = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _floatMovement As FloatMovementRecord

    ''' <summary>
    ''' As with every reference-typed property here, assigning Nothing is accepted and stored as is.
    ''' Items then maps "FloatMovement" to Nothing rather than dropping the key.
    ''' </summary>
    Public Overridable Property FloatMovement() As FloatMovementRecord
        Get
            Return _floatMovement
        End Get
        Set(ByVal value As FloatMovementRecord)
            _floatMovement = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _registerFloatMovement As RegisterFloatMovementRecord

    Public Overridable Property RegisterFloatMovement() As RegisterFloatMovementRecord
        Get
            Return _registerFloatMovement
        End Get
        Set(ByVal value As RegisterFloatMovementRecord)
            _registerFloatMovement = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _bankingDeposit As BankingDeposit

    Public Overridable Property BankingDeposit() As BankingDeposit
        Get
            Return _bankingDeposit
        End Get
        Set(ByVal value As BankingDeposit)
            _bankingDeposit = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _cashDeposit As OfflineCashupRecord

    ''' <summary>
    ''' Items and the dictionary constructor use the property name "CashDeposit" as the key for this
    ''' field, not its type name, so any dictionary passed in must use that exact key.
    ''' </summary>
    Public Overridable Property CashDeposit() As OfflineCashupRecord
        Get
            Return _cashDeposit
        End Get
        Set(ByVal value As OfflineCashupRecord)
            _cashDeposit = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _banking As OfflineBankingRecord

    ''' <summary>
    ''' The same rule holds here: the key is "Banking", the property name, and lookups by any other
    ''' spelling find nothing.
    ''' </summary>
    Public Overridable Property Banking() As OfflineBankingRecord
        Get
            Return _banking
        End Get
        Set(ByVal value As OfflineBankingRecord)
            _banking = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _floatCount As OfflineFloatCountRecord

    Public Overridable Property FloatCount() As OfflineFloatCountRecord
        Get
            Return _floatCount
        End Get
        Set(ByVal value As OfflineFloatCountRecord)
            _floatCount = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _offlineCashUpSettings As CashUpSettings

    Public Overridable Property OfflineCashUpSettings() As CashUpSettings
        Get
            Return _offlineCashUpSettings
        End Get
        Set(ByVal value As CashUpSettings)
            _offlineCashUpSettings = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _offlineBankingSettings As BankingSettings

    Public Overridable Property OfflineBankingSettings() As BankingSettings
        Get
            Return _offlineBankingSettings
        End Get
        Set(ByVal value As BankingSettings)
            _offlineBankingSettings = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _offlineFloatCountSettings As FloatCountSettings

    Public Overridable Property OfflineFloatCountSettings() As FloatCountSettings
        Get
            Return _offlineFloatCountSettings
        End Get
        Set(ByVal value As FloatCountSettings)
            _offlineFloatCountSettings = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _offlineBankingDepositSettings As BankingDepositSettings

    Public Overridable Property OfflineBankingDepositSettings() As BankingDepositSettings
        Get
            Return _offlineBankingDepositSettings
        End Get
        Set(ByVal value As BankingDepositSettings)
            _offlineBankingDepositSettings = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _offlineCustomisations As OfflineCustomisationList

    Public Overridable Property OfflineCustomisations() As OfflineCustomisationList
        Get
            Return _offlineCustomisations
        End Get
        Set(ByVal value As OfflineCustomisationList)
            _offlineCustomisations = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _offlineCustomisationEntities As OfflineCustomisationEntityList

    Public Overridable Property OfflineCustomisationEntities() As OfflineCustomisationEntityList
        Get
            Return _offlineCustomisationEntities
        End Get
        Set(ByVal value As OfflineCustomisationEntityList)
            _offlineCustomisationEntities = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _offlineCurrency As CurrencyInfo

    Public Overridable Property OfflineCurrency() As CurrencyInfo
        Get
            Return _offlineCurrency
        End Get
        Set(ByVal value As CurrencyInfo)
            _offlineCurrency = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _offlineSystem As MxSystem

    Public Overridable Property OfflineSystem() As MxSystem
        Get
            Return _offlineSystem
        End Get
        Set(ByVal value As MxSystem)
            _offlineSystem = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _polledDataTranslations As PolledDataTranslationList

    Public Overridable Property PolledDataTranslations() As PolledDataTranslationList
        Get
            Return _polledDataTranslations
        End Get
        Set(ByVal value As PolledDataTranslationList)
            _polledDataTranslations = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _pollPos As PollPos

    Public Overridable Property PollPos() As PollPos
        Get
            Return _pollPos
        End Get
        Set(ByVal value As PollPos)
            _pollPos = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _controlInfo As ControlInfoList

    Public Overridable Property ControlInfo() As ControlInfoList
        Get
            Return _controlInfo
        End Get
        Set(ByVal value As ControlInfoList)
            _controlInfo = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _controlInfoSystemCode As ControlInfoSystemCodeList

    Public Overridable Property ControlInfoSystemCode() As ControlInfoSystemCodeList
        Get
            Return _controlInfoSystemCode
        End Get
        Set(ByVal value As ControlInfoSystemCodeList)
            _controlInfoSystemCode = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _users As FullUserList

    Public Overridable Property Users() As FullUserList
        Get
            Return _users
        End Get
        Set(ByVal value As FullUserList)
            _users = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _entityUsers As EntityUserList

    Public Overridable Property EntityUsers() As EntityUserList
        Get
            Return _entityUsers
        End Get
        Set(ByVal value As EntityUserList)
            _entityUsers = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _groups As GroupList

    Public Overridable Property Groups() As GroupList
        Get
            Return _groups
        End Get
        Set(ByVal value As GroupList)
            _groups = value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _groupUsers As GroupUserList

    Public Overridable Property GroupUsers() As GroupUserList
        Get
            Return _groupUsers
        End Get
        Set(ByVal value As GroupUserList)
            _groupUsers = value
            ' This is the last setter. A property added after it needs the same _items = Nothing
            ' line, or Items goes stale for that property.
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Needed by XmlSerializer and by Empty. Every field stays at its default: False for
    ''' WithSettings, Nothing for the rest.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Assigns fields directly rather than through the setters. This is fine because _items is
    ''' still Nothing in a new instance. Argument order must match the field order used by Items and
    ''' PropertyInformation.
    ''' </summary>
    Public Sub New(ByVal withSettings As Boolean, ByVal entityStatus As EntityAndStatus, ByVal offlineValues As OfflineFloatValue, ByVal offlineSync As OfflineSync, ByVal floatMovement As FloatMovementRecord, ByVal registerFloatMovement As RegisterFloatMovementRecord, ByVal bankingDeposit As BankingDeposit, ByVal cashDeposit As OfflineCashupRecord, ByVal banking As OfflineBankingRecord, ByVal floatCount As OfflineFloatCountRecord, ByVal offlineCashUpSettings As CashUpSettings, ByVal offlineBankingSettings As BankingSettings, ByVal offlineFloatCountSettings As FloatCountSettings, ByVal offlineBankingDepositSettings As BankingDepositSettings, ByVal offlineCustomisations As OfflineCustomisationList, ByVal offlineCustomisationEntities As OfflineCustomisationEntityList, ByVal offlineCurrency As CurrencyInfo, ByVal offlineSystem As MxSystem, ByVal polledDataTranslations As PolledDataTranslationList, ByVal pollPos As PollPos, ByVal controlInfo As ControlInfoList, ByVal controlInfoSystemCode As ControlInfoSystemCodeList, ByVal users As FullUserList, ByVal entityUsers As EntityUserList, ByVal groups As GroupList, ByVal groupUsers As GroupUserList)
        ' These values go straight into the fields, so a derived class's setter overrides are not
        ' run for them, and Nothing is stored without a check for any argument.
        _withSettings = withSettings
        _entityStatus = entityStatus
        _offlineValues = offlineValues
        _offlineSync = offlineSync
        _floatMovement = floatMovement
        _registerFloatMovement = registerFloatMovement
        _bankingDeposit = bankingDeposit
        _cashDeposit = cashDeposit
        _banking = banking
        _floatCount = floatCount
        _offlineCashUpSettings = offlineCashUpSettings
        _offlineBankingSettings = offlineBankingSettings
        _offlineFloatCountSettings = offlineFloatCountSettings
        _offlineBankingDepositSettings = offlineBankingDepositSettings
        _offlineCustomisations = offlineCustomisations
        _offlineCustomisationEntities = offlineCustomisationEntities
        _offlineCurrency = offlineCurrency
        _offlineSystem = offlineSystem
        _polledDataTranslations = polledDataTranslations
        _pollPos = pollPos
        _controlInfo = controlInfo
        _controlInfoSystemCode = controlInfoSystemCode
        _users = users
        _entityUsers = entityUsers
        _groups = groups
        _groupUsers = groupUsers
    End Sub

    ''' <summary>
    ''' Each key is the property's own name, the same strings Items uses, so a dictionary taken from
    ''' Items rebuilds an equal object. The last argument is the fallback passed for that entry:
    ''' False for WithSettings and Nothing for every other entry.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        ' Here the type argument is inferred from False as Boolean. The lines below name it with
        ' Of because Nothing alone carries no type, and inference would otherwise give Object.
        _withSettings = TryGetValueFromDictionary(dictionary, "WithSettings", False)
        ' Like the field constructor, this one writes fields directly and skips the Overridable
        ' setters, so a derived override does not see values that come from the dictionary.
        _entityStatus = TryGetValueFromDictionary(Of EntityAndStatus)(dictionary, "EntityStatus", Nothing)
        _offlineValues = TryGetValueFromDictionary(Of OfflineFloatValue)(dictionary, "OfflineValues", Nothing)
        _offlineSync = TryGetValueFromDictionary(Of OfflineSync)(dictionary, "OfflineSync", Nothing)
        _floatMovement = TryGetValueFromDictionary(Of FloatMovementRecord)(dictionary, "FloatMovement", Nothing)
        _registerFloatMovement = TryGetValueFromDictionary(Of RegisterFloatMovementRecord)(dictionary, "RegisterFloatMovement", Nothing)
        _bankingDeposit = TryGetValueFromDictionary(Of BankingDeposit)(dictionary, "BankingDeposit", Nothing)
        _cashDeposit = TryGetValueFromDictionary(Of OfflineCashupRecord)(dictionary, "CashDeposit", Nothing)
        _banking = TryGetValueFromDictionary(Of OfflineBankingRecord)(dictionary, "Banking", Nothing)
        _floatCount = TryGetValueFromDictionary(Of OfflineFloatCountRecord)(dictionary, "FloatCount", Nothing)
        _offlineCashUpSettings = TryGetValueFromDictionary(Of CashUpSettings)(dictionary, "OfflineCashUpSettings", Nothing)
        _offlineBankingSettings = TryGetValueFromDictionary(Of BankingSettings)(dictionary, "OfflineBankingSettings", Nothing)
        _offlineFloatCountSettings = TryGetValueFromDictionary(Of FloatCountSettings)(dictionary, "OfflineFloatCountSettings", Nothing)
        _offlineBankingDepositSettings = TryGetValueFromDictionary(Of BankingDepositSettings)(dictionary, "OfflineBankingDepositSettings", Nothing)
        _offlineCustomisations = TryGetValueFromDictionary(Of OfflineCustomisationList)(dictionary, "OfflineCustomisations", Nothing)
        _offlineCustomisationEntities = TryGetValueFromDictionary(Of OfflineCustomisationEntityList)(dictionary, "OfflineCustomisationEntities", Nothing)
        _offlineCurrency = TryGetValueFromDictionary(Of CurrencyInfo)(dictionary, "OfflineCurrency", Nothing)
        _offlineSystem = TryGetValueFromDictionary(Of MxSystem)(dictionary, "OfflineSystem", Nothing)
        _polledDataTranslations = TryGetValueFromDictionary(Of PolledDataTranslationList)(dictionary, "PolledDataTranslations", Nothing)
        _pollPos = TryGetValueFromDictionary(Of PollPos)(dictionary, "PollPos", Nothing)
        _controlInfo = TryGetValueFromDictionary(Of ControlInfoList)(dictionary, "ControlInfo", Nothing)
        _controlInfoSystemCode = TryGetValueFromDictionary(Of ControlInfoSystemCodeList)(dictionary, "ControlInfoSystemCode", Nothing)
        _users = TryGetValueFromDictionary(Of FullUserList)(dictionary, "Users", Nothing)
        _entityUsers = TryGetValueFromDictionary(Of EntityUserList)(dictionary, "EntityUsers", Nothing)
        _groups = TryGetValueFromDictionary(Of GroupList)(dictionary, "Groups", Nothing)
        ' _items is still Nothing after this constructor, so the first Items read builds the
        ' dictionary from the values just loaded.
        _groupUsers = TryGetValueFromDictionary(Of GroupUserList)(dictionary, "GroupUsers", Nothing)
    End Sub

    ''' <summary>
    ''' Copies property by property through the setters, so each one also clears _items. A source of
    ''' Nothing throws NullReferenceException at the first line. The copy points at the same
    ''' referenced objects as the source.
    ''' </summary>
    Public Sub New(ByVal source As OfflineCashManagementServerToClient)
        ' The setters are Overridable. When a derived class is being built, its overrides run
        ' here, before the derived constructor's own body has run.
        WithSettings = source.WithSettings
        ' The source is read through its getters, which are also Overridable. If the source is a
        ' derived instance, its overridden getters decide the values copied.
        EntityStatus = source.EntityStatus
        OfflineValues = source.OfflineValues
        OfflineSync = source.OfflineSync
        FloatMovement = source.FloatMovement
        RegisterFloatMovement = source.RegisterFloatMovement
        BankingDeposit = source.BankingDeposit
        CashDeposit = source.CashDeposit
        Banking = source.Banking
        FloatCount = source.FloatCount
        OfflineCashUpSettings = source.OfflineCashUpSettings
        OfflineBankingSettings = source.OfflineBankingSettings
        OfflineFloatCountSettings = source.OfflineFloatCountSettings
        OfflineBankingDepositSettings = source.OfflineBankingDepositSettings
        OfflineCustomisations = source.OfflineCustomisations
        OfflineCustomisationEntities = source.OfflineCustomisationEntities
        OfflineCurrency = source.OfflineCurrency
        OfflineSystem = source.OfflineSystem
        PolledDataTranslations = source.PolledDataTranslations
        PollPos = source.PollPos
        ControlInfo = source.ControlInfo
        ControlInfoSystemCode = source.ControlInfoSystemCode
        Users = source.Users
        EntityUsers = source.EntityUsers
        Groups = source.Groups
        ' Each object keeps its own fields after this point. Later assigning a different value to
        ' a property on one object does not change the other.
        GroupUsers = source.GroupUsers
    End Sub

    ''' <summary>
    ''' Lazily built name-to-value view of all twenty-six properties. It stays Nothing until first
    ''' read and goes back to Nothing on any property set.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)
    ''' <summary>
    ''' XmlSerializer cannot handle Dictionary types, so without XmlIgnore SerializeToXml would fail
    ''' for this class.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' Rebuilt only when a setter has cleared it. Keys are added once each, so a duplicate
            ' key added here would throw ArgumentException from Dictionary.Add.
            If _items Is Nothing Then
                ' A new dictionary is created on each rebuild. A reference taken from an earlier
                ' read keeps its old contents after a setter runs, so callers must read Items
                ' again to see changes.
                _items = New Dictionary(Of String, Object)
                ' The Boolean is boxed as it is added. The entry is a snapshot, and changing
                ' _withSettings later without a setter would not update it.
                _items.Add("WithSettings", _withSettings)
                _items.Add("EntityStatus", _entityStatus)
                _items.Add("OfflineValues", _offlineValues)
                _items.Add("OfflineSync", _offlineSync)
                _items.Add("FloatMovement", _floatMovement)
                _items.Add("RegisterFloatMovement", _registerFloatMovement)
                _items.Add("BankingDeposit", _bankingDeposit)
                _items.Add("CashDeposit", _cashDeposit)
                _items.Add("Banking", _banking)
                _items.Add("FloatCount", _floatCount)
                _items.Add("OfflineCashUpSettings", _offlineCashUpSettings)
                _items.Add("OfflineBankingSettings", _offlineBankingSettings)
                _items.Add("OfflineFloatCountSettings", _offlineFloatCountSettings)
                _items.Add("OfflineBankingDepositSettings", _offlineBankingDepositSettings)
                _items.Add("OfflineCustomisations", _offlineCustomisations)
                _items.Add("OfflineCustomisationEntities", _offlineCustomisationEntities)
                _items.Add("OfflineCurrency", _offlineCurrency)
                _items.Add("OfflineSystem", _offlineSystem)
                _items.Add("PolledDataTranslations", _polledDataTranslations)
                _items.Add("PollPos", _pollPos)
                _items.Add("ControlInfo", _controlInfo)
                _items.Add("ControlInfoSystemCode", _controlInfoSystemCode)
                _items.Add("Users", _users)
                _items.Add("EntityUsers", _entityUsers)
                _items.Add("Groups", _groups)
                ' With this line the dictionary has twenty-six entries. It uses the default string
                ' comparer, which is ordinal and case-sensitive, so a lookup for "users" instead
                ' of "Users" finds nothing.
                _items.Add("GroupUsers", _groupUsers)
            End If
            ' This returns the cached instance itself rather than a copy. A caller that adds,
            ' removes or replaces entries changes what later reads return, until a setter forces a
            ' rebuild. The contract of Dictionary does not promise that enumeration follows
            ' insertion order.
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' One instance is shared by every caller of Empty. Changing a property on it changes what
    ''' every later caller of Empty sees.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private Shared _empty As OfflineCashManagementServerToClient
    Public Shared ReadOnly Property Empty() As OfflineCashManagementServerToClient
        Get
            ' Created on first access and then kept for the life of the AppDomain.
            If _empty Is Nothing Then
                ' The parameterless constructor already leaves every field at False or Nothing.
                ' Because _empty is assigned before the With block, the instance is visible
                ' through the field while its properties are still being set.
                _empty = New OfflineCashManagementServerToClient
                ' These assignments give the same values the parameterless constructor already
                ' leaves: False and Nothing.
                With _empty
                    ' Each assignment goes through a setter, so _items is set to Nothing
                    ' twenty-six times. That has no visible effect here, because it was already
                    ' Nothing in the new instance.
                    .WithSettings = False
                    .EntityStatus = Nothing
                    .OfflineValues = Nothing
                    .OfflineSync = Nothing
                    .FloatMovement = Nothing
                    .RegisterFloatMovement = Nothing
                    .BankingDeposit = Nothing
                    .CashDeposit = Nothing
                    .Banking = Nothing
                    .FloatCount = Nothing
                    .OfflineCashUpSettings = Nothing
                    .OfflineBankingSettings = Nothing
                    .OfflineFloatCountSettings = Nothing
                    .OfflineBankingDepositSettings = Nothing
                    .OfflineCustomisations = Nothing
                    .OfflineCustomisationEntities = Nothing
                    .OfflineCurrency = Nothing
                    .OfflineSystem = Nothing
                    .PolledDataTranslations = Nothing
                    .PollPos = Nothing
                    .ControlInfo = Nothing
                    .ControlInfoSystemCode = Nothing
                    .Users = Nothing
                    .EntityUsers = Nothing
                    .Groups = Nothing
                    .GroupUsers = Nothing
                End With
            End If
            ' Every call after the first returns this same instance. Its Items dictionary, once
            ' read, is cached and shared by all callers as well.
            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' Lists the twenty-six properties in the same order as the constructor, Items and Empty. Names
    ''' are looked up by string, so renaming a property without updating its string here adds
    ''' Nothing to the collection, because GetProperty finds no match. A property added to the class
    ''' must be added here, in Items, in Empty and in both constructors.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        ' A fresh collection is built on every call, so a caller can change the one it receives
        ' without affecting other callers.
        Dim pic As New PropertyInfoCollection()
        ' GetType names this class directly, not the runtime type. The lookup is always against
        ' this class, even when code working with a derived type calls this Shared function.
        Dim objType As Type = GetType(OfflineCashManagementServerToClient)

        ' GetProperty with only a name matches public instance or static properties by exact,
        ' case-sensitive name. It throws AmbiguousMatchException if the type has more than one
        ' public property with that name.
        pic.Add(objType.GetProperty("WithSettings"))
        pic.Add(objType.GetProperty("EntityStatus"))
        pic.Add(objType.GetProperty("OfflineValues"))
        pic.Add(objType.GetProperty("OfflineSync"))
        pic.Add(objType.GetProperty("FloatMovement"))
        pic.Add(objType.GetProperty("RegisterFloatMovement"))
        pic.Add(objType.GetProperty("BankingDeposit"))
        pic.Add(objType.GetProperty("CashDeposit"))
        pic.Add(objType.GetProperty("Banking"))
        pic.Add(objType.GetProperty("FloatCount"))
        pic.Add(objType.GetProperty("OfflineCashUpSettings"))
        pic.Add(objType.GetProperty("OfflineBankingSettings"))
        pic.Add(objType.GetProperty("OfflineFloatCountSettings"))
        pic.Add(objType.GetProperty("OfflineBankingDepositSettings"))
        pic.Add(objType.GetProperty("OfflineCustomisations"))
        pic.Add(objType.GetProperty("OfflineCustomisationEntities"))
        pic.Add(objType.GetProperty("OfflineCurrency"))
        pic.Add(objType.GetProperty("OfflineSystem"))
        pic.Add(objType.GetProperty("PolledDataTranslations"))
        pic.Add(objType.GetProperty("PollPos"))
        pic.Add(objType.GetProperty("ControlInfo"))
        pic.Add(objType.GetProperty("ControlInfoSystemCode"))
        pic.Add(objType.GetProperty("Users"))
        pic.Add(objType.GetProperty("EntityUsers"))
        pic.Add(objType.GetProperty("Groups"))
        pic.Add(objType.GetProperty("GroupUsers"))
        ' The collection now holds twenty-six entries, in the order they were added here.
        Return pic
    End Function

    ''' <summary>
    ''' Gives the same property set as PropertyInformation, so the reader shape and the object shape
    ''' are identical.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        ' Each call gets its own new collection through PropertyInformation. Changing the
        ' collection returned here does not change what PropertyInformation returns, and the
        ' reverse also holds.
        Return PropertyInformation()
    End Function


End Class
