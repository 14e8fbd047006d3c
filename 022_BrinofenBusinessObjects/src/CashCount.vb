' Holds one cash-count record as a change-tracking entity. Five constructors fill the private
' fields from explicit arguments, a DataRow, an IDataReader or an IDictionary, and use MinValue
' sentinels, False, or a null or empty string as the fallback for each column. The property
' setters compare the new value with the stored one. Only on a real change do they store it, raise
' OnPropertyChanged and drop the cached Items dictionary, so the next read of Items rebuilds it
' from the current fields. Details holds a lazily created CashCountDetailList that lies outside
' Items, PropertyInformation and change notification. Empty hands out one shared sentinel
' instance.
Imports System.Reflection
Imports System.Reflection.Emit
Imports RENVATEC.Utilities
Imports Brinofen.Common.Data
Imports Brinofen.Common.Domain

''' <summary>
''' Marked Serializable, so runtime serialization copies every instance field, including _details
''' and the cached _items dictionary.
''' </summary>
<Serializable()> _
Public Class CashCount
    Inherits EntityBase

#Region "Constructors"
    ''' <summary>
    ''' Leaves every field at its type default (0, False, Nothing), not at the MinValue sentinels
    ''' the loaders use. Empty builds on this instance, so most of the setters it calls see a real
    ''' change.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Assigns the fields directly rather than through the properties, so no PropertyChanged event
    ''' is raised and _items is left unbuilt. Note that custom8 and excludeTotalCustom1 come last in
    ''' the argument list, after the string and flag arguments, not next to the other custom values.
    ''' </summary>
    Public Sub New(ByVal transactionCashCountID As Int64, ByVal entityID As Int64, ByVal total As Double, ByVal amountToCompare As Double, ByVal variance As Double, ByVal registers As Double, ByVal custom1 As Double, ByVal custom2 As Double, ByVal custom3 As Decimal, ByVal custom4 As Decimal, ByVal custom5 As Decimal, ByVal custom6 As Decimal, ByVal custom7 As Decimal, ByVal timeStamp As Date, ByVal clerkName As String, ByVal used As Boolean, ByVal userID As Int64, ByVal managerID As Int64, ByVal displayName As String, ByVal varianceReason As String, ByVal managerAuthorisationOverride As Boolean, ByVal custom8 As Decimal, ByVal excludeTotalCustom1 As Decimal)
        Me._transactionCashCountID = transactionCashCountID
        Me._entityID = entityID
        Me._total = total
        Me._amountToCompare = amountToCompare
        Me._variance = variance
        Me._registers = registers
        Me._custom1 = custom1
        Me._custom2 = custom2
        Me._custom3 = custom3
        Me._custom4 = custom4
        Me._custom5 = custom5
        Me._custom6 = custom6
        Me._custom7 = custom7
        Me._timeStamp = timeStamp
        Me._clerkName = clerkName
        Me._used = used
        Me._userID = userID
        Me._managerID = managerID
        Me._displayName = displayName
        Me._varianceReason = varianceReason
        Me._managerAuthorisationOverride = managerAuthorisationOverride
        Me._custom8 = custom8
        Me._excludeTotalCustom1 = excludeTotalCustom1
    End Sub

    ''' <summary>
    ''' Each lookup passes the fallback DataHelper is given for that column, and its type also fixes
    ''' the generic type argument: Int64.MinValue gives Int64 and Double.MinValue gives Double.
    ''' Custom3 to Custom8 and ExcludeTotalCustom1 use Decimal.MinValue. Fields are set directly, so
    ''' no change events fire.
    ''' </summary>
    Public Sub New(ByVal row As DataRow)
        Me._transactionCashCountID = DataHelper.TryGetValueFromRow(row, "TransactionCashCountID", Int64.MinValue)
        Me._entityID = DataHelper.TryGetValueFromRow(row, "EntityID", Int64.MinValue)
        Me._total = DataHelper.TryGetValueFromRow(row, "Total", Double.MinValue)
        Me._amountToCompare = DataHelper.TryGetValueFromRow(row, "AmountToCompare", Double.MinValue)
        Me._variance = DataHelper.TryGetValueFromRow(row, "Variance", Double.MinValue)
        Me._registers = DataHelper.TryGetValueFromRow(row, "Registers", Double.MinValue)
        Me._custom1 = DataHelper.TryGetValueFromRow(row, "Custom1", Double.MinValue)
        Me._custom2 = DataHelper.TryGetValueFromRow(row, "Custom2", Double.MinValue)
        Me._custom3 = DataHelper.TryGetValueFromRow(row, "Custom3", Decimal.MinValue)
        Me._custom4 = DataHelper.TryGetValueFromRow(row, "Custom4", Decimal.MinValue)
        Me._custom5 = DataHelper.TryGetValueFromRow(row, "Custom5", Decimal.MinValue)
        Me._custom6 = DataHelper.TryGetValueFromRow(row, "Custom6", Decimal.MinValue)
        Me._custom7 = DataHelper.TryGetValueFromRow(row, "Custom7", Decimal.MinValue)
        Me._timeStamp = DataHelper.TryGetValueFromRow(row, "TimeStamp", MxConstants.DATETIME_NULL)
        ' String lookups state Of String explicitly because a bare Nothing has no type to infer
        ' from. On this path a missing name falls back to Nothing, while the dictionary
        ' constructor and Empty use String.Empty.
        Me._clerkName = DataHelper.TryGetValueFromRow(Of String)(row, "ClerkName", Nothing)
        Me._used = DataHelper.TryGetValueFromRow(row, "Used", False)
        Me._userID = DataHelper.TryGetValueFromRow(row, "UserID", Int64.MinValue)
        Me._managerID = DataHelper.TryGetValueFromRow(row, "ManagerID", Int64.MinValue)
        Me._displayName = DataHelper.TryGetValueFromRow(Of String)(row, "DisplayName", Nothing)
        Me._varianceReason = DataHelper.TryGetValueFromRow(Of String)(row, "VarianceReason", Nothing)
        Me._managerAuthorisationOverride = DataHelper.TryGetValueFromRow(row, "ManagerAuthorisationOverride", False)
        Me._custom8 = DataHelper.TryGetValueFromRow(row, "Custom8", Decimal.MinValue)
        Me._excludeTotalCustom1 = DataHelper.TryGetValueFromRow(row, "ExcludeTotalCustom1", Decimal.MinValue)
    End Sub

    ''' <summary>
    ''' Closes the reader after one record is read. To build several CashCounts from one reader,
    ''' call the two-argument overload with closeAfterRead set to False.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        Me.New(reader, True)
    End Sub

    ''' <summary>
    ''' Uses the same column names and fallbacks as the DataRow constructor and does not call Read
    ''' itself. The values come from whichever record the caller has positioned the reader on.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
        Me._transactionCashCountID = DataHelper.TryGetValueFromReader(reader, "TransactionCashCountID", Int64.MinValue)
        Me._entityID = DataHelper.TryGetValueFromReader(reader, "EntityID", Int64.MinValue)
        Me._total = DataHelper.TryGetValueFromReader(reader, "Total", Double.MinValue)
        Me._amountToCompare = DataHelper.TryGetValueFromReader(reader, "AmountToCompare", Double.MinValue)
        Me._variance = DataHelper.TryGetValueFromReader(reader, "Variance", Double.MinValue)
        Me._registers = DataHelper.TryGetValueFromReader(reader, "Registers", Double.MinValue)
        Me._custom1 = DataHelper.TryGetValueFromReader(reader, "Custom1", Double.MinValue)
        Me._custom2 = DataHelper.TryGetValueFromReader(reader, "Custom2", Double.MinValue)
        Me._custom3 = DataHelper.TryGetValueFromReader(reader, "Custom3", Decimal.MinValue)
        Me._custom4 = DataHelper.TryGetValueFromReader(reader, "Custom4", Decimal.MinValue)
        Me._custom5 = DataHelper.TryGetValueFromReader(reader, "Custom5", Decimal.MinValue)
        Me._custom6 = DataHelper.TryGetValueFromReader(reader, "Custom6", Decimal.MinValue)
        Me._custom7 = DataHelper.TryGetValueFromReader(reader, "Custom7", Decimal.MinValue)
        Me._timeStamp = DataHelper.TryGetValueFromReader(reader, "TimeStamp", MxConstants.DATETIME_NULL)
        Me._clerkName = DataHelper.TryGetValueFromReader(Of String)(reader, "ClerkName", Nothing)
        Me._used = DataHelper.TryGetValueFromReader(reader, "Used", False)
        Me._userID = DataHelper.TryGetValueFromReader(reader, "UserID", Int64.MinValue)
        Me._managerID = DataHelper.TryGetValueFromReader(reader, "ManagerID", Int64.MinValue)
        Me._displayName = DataHelper.TryGetValueFromReader(Of String)(reader, "DisplayName", Nothing)
        Me._varianceReason = DataHelper.TryGetValueFromReader(Of String)(reader, "VarianceReason", Nothing)
        Me._managerAuthorisationOverride = DataHelper.TryGetValueFromReader(reader, "ManagerAuthorisationOverride", False)
        Me._custom8 = DataHelper.TryGetValueFromReader(reader, "Custom8", Decimal.MinValue)
        Me._excludeTotalCustom1 = DataHelper.TryGetValueFromReader(reader, "ExcludeTotalCustom1", Decimal.MinValue)
        ' Once closed here, the caller can read no further rows from this reader. That is why the
        ' one-argument overload suits single-record reads only.
        If closeAfterRead Then reader.Close()
    End Sub

    ''' <summary>
    ''' Passes explicit type arguments because the dictionary values are untyped Objects. Unlike the
    ''' row and reader constructors, it falls back to String.Empty for ClerkName, DisplayName and
    ''' VarianceReason, so a record loaded without those keys holds "" rather than Nothing.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        Me._transactionCashCountID = DataHelper.TryGetValueFromDictionary(Of Int64)(dictionary, "TransactionCashCountID", Int64.MinValue)
        Me._entityID = DataHelper.TryGetValueFromDictionary(Of Int64)(dictionary, "EntityID", Int64.MinValue)
        Me._total = DataHelper.TryGetValueFromDictionary(Of Double)(dictionary, "Total", Double.MinValue)
        Me._amountToCompare = DataHelper.TryGetValueFromDictionary(Of Double)(dictionary, "AmountToCompare", Double.MinValue)
        Me._variance = DataHelper.TryGetValueFromDictionary(Of Double)(dictionary, "Variance", Double.MinValue)
        Me._registers = DataHelper.TryGetValueFromDictionary(Of Double)(dictionary, "Registers", Double.MinValue)
        Me._custom1 = DataHelper.TryGetValueFromDictionary(Of Double)(dictionary, "Custom1", Double.MinValue)
        Me._custom2 = DataHelper.TryGetValueFromDictionary(Of Double)(dictionary, "Custom2", Double.MinValue)
        Me._custom3 = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "Custom3", Decimal.MinValue)
        Me._custom4 = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "Custom4", Decimal.MinValue)
        Me._custom5 = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "Custom5", Decimal.MinValue)
        Me._custom6 = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "Custom6", Decimal.MinValue)
        Me._custom7 = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "Custom7", Decimal.MinValue)
        Me._timeStamp = DataHelper.TryGetValueFromDictionary(Of Date)(dictionary, "TimeStamp", MxConstants.DATETIME_NULL)
        Me._clerkName = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "ClerkName", String.Empty)
        Me._used = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "Used", False)
        Me._userID = DataHelper.TryGetValueFromDictionary(Of Int64)(dictionary, "UserID", Int64.MinValue)
        Me._managerID = DataHelper.TryGetValueFromDictionary(Of Int64)(dictionary, "ManagerID", Int64.MinValue)
        Me._displayName = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "DisplayName", String.Empty)
        Me._varianceReason = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "VarianceReason", String.Empty)
        Me._managerAuthorisationOverride = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ManagerAuthorisationOverride", False)
        Me._custom8 = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "Custom8", Decimal.MinValue)
        Me._excludeTotalCustom1 = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "ExcludeTotalCustom1", Decimal.MinValue)
    End Sub
#End Region
#Region "Properties"

    ''' <summary>
    ''' Created on first read, so the getter never returns Nothing. If a caller assigns Nothing
    ''' through the setter, the next read creates a fresh empty list. Neither accessor raises
    ''' OnPropertyChanged or clears _items.
    ''' </summary>
    Public Property Details As CashCountDetailList
        Get
            If _details Is Nothing Then _details = New CashCountDetailList
            Return _details
        End Get
        Set(value As CashCountDetailList)
            _details = value
        End Set
    End Property

    ''' <summary>
    ''' Hands the other count's Details list to this count's CashCountDetailList.AddByDenomination.
    ''' Reading count.Details creates an empty list on the other count if it had none. A Nothing
    ''' argument raises NullReferenceException before anything is merged.
    ''' </summary>
    Public Sub AddDetailsByDenomination(ByVal count As CashCount)
        Me.Details.AddByDenomination(count.Details)
    End Sub

    Public Overridable Property TransactionCashCountID() As Int64
        Get
            Return Me._transactionCashCountID
        End Get
        Set(ByVal value As Int64)
            ' CObj boxes the Int64, so every Is Nothing test is False and the whole condition
            ' reduces to Not _transactionCashCountID.Equals(value). Assigning the current value
            ' therefore does nothing. Changing 5 to 6 stores 6, raises PropertyChanged for this
            ' name and discards the Items cache.
            If ((CObj(Me._transactionCashCountID) Is Nothing) AndAlso (Not CObj(value) Is Nothing)) OrElse (((Not CObj(value) Is Nothing) AndAlso Not Me._transactionCashCountID.Equals(value)) OrElse ((CObj(value) Is Nothing) AndAlso (Not CObj(Me._transactionCashCountID) Is Nothing))) Then
                Me._transactionCashCountID = value
                Me.OnPropertyChanged("TransactionCashCountID")
                Me._items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property EntityID() As Int64
        Get
            Return Me._entityID
        End Get
        Set(ByVal value As Int64)
            ' Same boxed test as TransactionCashCountID: only a different Int64 passes. The cache
            ' is cleared after the notification, so Items is rebuilt on its next read.
            If ((CObj(Me._entityID) Is Nothing) AndAlso (Not CObj(value) Is Nothing)) OrElse (((Not CObj(value) Is Nothing) AndAlso Not Me._entityID.Equals(value)) OrElse ((CObj(value) Is Nothing) AndAlso (Not CObj(Me._entityID) Is Nothing))) Then
                Me._entityID = value
                Me.OnPropertyChanged("EntityID")
                Me._items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property Total() As Double
        Get
            Return Me._total
        End Get
        Set(ByVal value As Double)
            ' Double.Equals treats NaN as equal to NaN and 0.0 as equal to -0.0. Reassigning NaN,
            ' or switching between the two zeros, therefore stores nothing and raises no event.
            If ((CObj(Me._total) Is Nothing) AndAlso (Not CObj(value) Is Nothing)) OrElse (((Not CObj(value) Is Nothing) AndAlso Not Me._total.Equals(value)) OrElse ((CObj(value) Is Nothing) AndAlso (Not CObj(Me._total) Is Nothing))) Then
                Me._total = value
                Me.OnPropertyChanged("Total")
                Me._items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property AmountToCompare() As Double
        Get
            Return Me._amountToCompare
        End Get
        Set(ByVal value As Double)
            ' A change of AmountToCompare does not recompute Variance. Each Double is stored
            ' exactly as assigned, and no setter derives one value from another.
            If ((CObj(Me._amountToCompare) Is Nothing) AndAlso (Not CObj(value) Is Nothing)) OrElse (((Not CObj(value) Is Nothing) AndAlso Not Me._amountToCompare.Equals(value)) OrElse ((CObj(value) Is Nothing) AndAlso (Not CObj(Me._amountToCompare) Is Nothing))) Then
                Me._amountToCompare = value
                Me.OnPropertyChanged("AmountToCompare")
                Me._items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property Variance() As Double
        Get
            Return Me._variance
        End Get
        Set(ByVal value As Double)
            ' Variance is stored as given; no setter in this type changes it when Total or
            ' AmountToCompare changes.
            If ((CObj(Me._variance) Is Nothing) AndAlso (Not CObj(value) Is Nothing)) OrElse (((Not CObj(value) Is Nothing) AndAlso Not Me._variance.Equals(value)) OrElse ((CObj(value) Is Nothing) AndAlso (Not CObj(Me._variance) Is Nothing))) Then
                Me._variance = value
                Me.OnPropertyChanged("Variance")
                Me._items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property Registers() As Double
        Get
            Return Me._registers
        End Get
        Set(ByVal value As Double)
            ' Follows the same Double change test as Total, so NaN to NaN is not a change.
            If ((CObj(Me._registers) Is Nothing) AndAlso (Not CObj(value) Is Nothing)) OrElse (((Not CObj(value) Is Nothing) AndAlso Not Me._registers.Equals(value)) OrElse ((CObj(value) Is Nothing) AndAlso (Not CObj(Me._registers) Is Nothing))) Then
                Me._registers = value
                Me.OnPropertyChanged("Registers")
                Me._items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property Custom1() As Double
        Get
            Return Me._custom1
        End Get
        Set(ByVal value As Double)
            ' Custom1 and Custom2 are Doubles and use Double.MinValue as their sentinel. From
            ' Custom3 onward the custom values are Decimals with Decimal.MinValue.
            If ((CObj(Me._custom1) Is Nothing) AndAlso (Not CObj(value) Is Nothing)) OrElse (((Not CObj(value) Is Nothing) AndAlso Not Me._custom1.Equals(value)) OrElse ((CObj(value) Is Nothing) AndAlso (Not CObj(Me._custom1) Is Nothing))) Then
                Me._custom1 = value
                Me.OnPropertyChanged("Custom1")
                Me._items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property Custom2() As Double
        Get
            Return Me._custom2
        End Get
        Set(ByVal value As Double)
            ' Only a numerically different Double passes, so re-assigning the loaded value raises
            ' no event.
            If ((CObj(Me._custom2) Is Nothing) AndAlso (Not CObj(value) Is Nothing)) OrElse (((Not CObj(value) Is Nothing) AndAlso Not Me._custom2.Equals(value)) OrElse ((CObj(value) Is Nothing) AndAlso (Not CObj(Me._custom2) Is Nothing))) Then
                Me._custom2 = value
                Me.OnPropertyChanged("Custom2")
                Me._items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property Custom3() As Decimal
        Get
            Return Me._custom3
        End Get
        Set(ByVal value As Decimal)
            ' Decimal.Equals compares numeric value and ignores scale. Setting 1.00D over a stored
            ' 1.0D counts as no change, so the stored 1.0D and its scale are kept.
            If ((CObj(Me._custom3) Is Nothing) AndAlso (Not CObj(value) Is Nothing)) OrElse (((Not CObj(value) Is Nothing) AndAlso Not Me._custom3.Equals(value)) OrElse ((CObj(value) Is Nothing) AndAlso (Not CObj(Me._custom3) Is Nothing))) Then
                Me._custom3 = value
                Me.OnPropertyChanged("Custom3")
                Me._items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property Custom4() As Decimal
        Get
            Return Me._custom4
        End Get
        Set(ByVal value As Decimal)
            ' Same Decimal rule as Custom3: only a numerically different amount is stored and
            ' announced.
            If ((CObj(Me._custom4) Is Nothing) AndAlso (Not CObj(value) Is Nothing)) OrElse (((Not CObj(value) Is Nothing) AndAlso Not Me._custom4.Equals(value)) OrElse ((CObj(value) Is Nothing) AndAlso (Not CObj(Me._custom4) Is Nothing))) Then
                Me._custom4 = value
                Me.OnPropertyChanged("Custom4")
                Me._items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property Custom5() As Decimal
        Get
            Return Me._custom5
        End Get
        Set(ByVal value As Decimal)
            ' A real change raises PropertyChanged with the literal name "Custom5", which must
            ' stay in step with the property name for listeners.
            If ((CObj(Me._custom5) Is Nothing) AndAlso (Not CObj(value) Is Nothing)) OrElse (((Not CObj(value) Is Nothing) AndAlso Not Me._custom5.Equals(value)) OrElse ((CObj(value) Is Nothing) AndAlso (Not CObj(Me._custom5) Is Nothing))) Then
                Me._custom5 = value
                Me.OnPropertyChanged("Custom5")
                Me._items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property Custom6() As Decimal
        Get
            Return Me._custom6
        End Get
        Set(ByVal value As Decimal)
            ' Decimal fields use Decimal.MinValue as their fallback, so a caller can tell an
            ' unloaded value from a genuine zero.
            If ((CObj(Me._custom6) Is Nothing) AndAlso (Not CObj(value) Is Nothing)) OrElse (((Not CObj(value) Is Nothing) AndAlso Not Me._custom6.Equals(value)) OrElse ((CObj(value) Is Nothing) AndAlso (Not CObj(Me._custom6) Is Nothing))) Then
                Me._custom6 = value
                Me.OnPropertyChanged("Custom6")
                Me._items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property Custom7() As Decimal
        Get
            Return Me._custom7
        End Get
        Set(ByVal value As Decimal)
            ' Same change test as the other Decimal properties, so scale-only differences are
            ' ignored.
            If ((CObj(Me._custom7) Is Nothing) AndAlso (Not CObj(value) Is Nothing)) OrElse (((Not CObj(value) Is Nothing) AndAlso Not Me._custom7.Equals(value)) OrElse ((CObj(value) Is Nothing) AndAlso (Not CObj(Me._custom7) Is Nothing))) Then
                Me._custom7 = value
                Me.OnPropertyChanged("Custom7")
                Me._items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property TimeStamp() As Date
        Get
            Return Me._timeStamp
        End Get
        Set(ByVal value As Date)
            ' Date.Equals compares ticks only, so a value that differs just in Kind counts as
            ' unchanged and the stored Kind is kept.
            If ((CObj(Me._timeStamp) Is Nothing) AndAlso (Not CObj(value) Is Nothing)) OrElse (((Not CObj(value) Is Nothing) AndAlso Not Me._timeStamp.Equals(value)) OrElse ((CObj(value) Is Nothing) AndAlso (Not CObj(Me._timeStamp) Is Nothing))) Then
                Me._timeStamp = value
                Me.OnPropertyChanged("TimeStamp")
                Me._items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property ClerkName() As String
        Get
            Return Me._clerkName
        End Get
        Set(ByVal value As String)
            ' Strings are compared directly, without boxing. The first clause short-circuits the
            ' Nothing-to-value case, so _clerkName.Equals only runs on a non-Nothing field. The
            ' comparison is ordinal and case-sensitive, so "ann" to "Ann" fires, and Nothing to ""
            ' also counts as a change.
            If ((Me._clerkName Is Nothing) AndAlso (Not value Is Nothing)) OrElse (((Not value Is Nothing) AndAlso Not Me._clerkName.Equals(value)) OrElse ((value Is Nothing) AndAlso (Not Me._clerkName Is Nothing))) Then
                Me._clerkName = value
                Me.OnPropertyChanged("ClerkName")
                Me._items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property Used() As Boolean
        Get
            Return Me._used
        End Get
        Set(ByVal value As Boolean)
            ' A Boolean passes only on a real flip. On a new instance, Empty's assignment of False
            ' therefore raises nothing.
            If ((CObj(Me._used) Is Nothing) AndAlso (Not CObj(value) Is Nothing)) OrElse (((Not CObj(value) Is Nothing) AndAlso Not Me._used.Equals(value)) OrElse ((CObj(value) Is Nothing) AndAlso (Not CObj(Me._used) Is Nothing))) Then
                Me._used = value
                Me.OnPropertyChanged("Used")
                Me._items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property UserID() As Int64
        Get
            Return Me._userID
        End Get
        Set(ByVal value As Int64)
            ' Int64 change test as for EntityID. Int64.MinValue is the sentinel from the loaders
            ' and Empty.
            If ((CObj(Me._userID) Is Nothing) AndAlso (Not CObj(value) Is Nothing)) OrElse (((Not CObj(value) Is Nothing) AndAlso Not Me._userID.Equals(value)) OrElse ((CObj(value) Is Nothing) AndAlso (Not CObj(Me._userID) Is Nothing))) Then
                Me._userID = value
                Me.OnPropertyChanged("UserID")
                Me._items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property ManagerID() As Int64
        Get
            Return Me._managerID
        End Get
        Set(ByVal value As Int64)
            ' Same Int64 rule as UserID; ManagerID is stored independently of
            ' ManagerAuthorisationOverride.
            If ((CObj(Me._managerID) Is Nothing) AndAlso (Not CObj(value) Is Nothing)) OrElse (((Not CObj(value) Is Nothing) AndAlso Not Me._managerID.Equals(value)) OrElse ((CObj(value) Is Nothing) AndAlso (Not CObj(Me._managerID) Is Nothing))) Then
                Me._managerID = value
                Me.OnPropertyChanged("ManagerID")
                Me._items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property DisplayName() As String
        Get
            Return Me._displayName
        End Get
        Set(ByVal value As String)
            ' Same Nothing-safe ordinal string test as ClerkName, so "" and Nothing are treated as
            ' different values.
            If ((Me._displayName Is Nothing) AndAlso (Not value Is Nothing)) OrElse (((Not value Is Nothing) AndAlso Not Me._displayName.Equals(value)) OrElse ((value Is Nothing) AndAlso (Not Me._displayName Is Nothing))) Then
                Me._displayName = value
                Me.OnPropertyChanged("DisplayName")
                Me._items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property VarianceReason() As String
        Get
            Return Me._varianceReason
        End Get
        Set(ByVal value As String)
            ' Assigning "" over a loaded Nothing is a change and fires PropertyChanged.
            If ((Me._varianceReason Is Nothing) AndAlso (Not value Is Nothing)) OrElse (((Not value Is Nothing) AndAlso Not Me._varianceReason.Equals(value)) OrElse ((value Is Nothing) AndAlso (Not Me._varianceReason Is Nothing))) Then
                Me._varianceReason = value
                Me.OnPropertyChanged("VarianceReason")
                Me._items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property ManagerAuthorisationOverride() As Boolean
        Get
            Return Me._managerAuthorisationOverride
        End Get
        Set(ByVal value As Boolean)
            ' Like Used, this fires only when the flag actually flips.
            If ((CObj(Me._managerAuthorisationOverride) Is Nothing) AndAlso (Not CObj(value) Is Nothing)) OrElse (((Not CObj(value) Is Nothing) AndAlso Not Me._managerAuthorisationOverride.Equals(value)) OrElse ((CObj(value) Is Nothing) AndAlso (Not CObj(Me._managerAuthorisationOverride) Is Nothing))) Then
                Me._managerAuthorisationOverride = value
                Me.OnPropertyChanged("ManagerAuthorisationOverride")
                Me._items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property Custom8() As Decimal
        Get
            Return Me._custom8
        End Get
        Set(ByVal value As Decimal)
            ' Custom8 follows the Decimal rules of Custom3 through Custom7, even though it sits
            ' apart from them in argument and field order.
            If ((CObj(Me._custom8) Is Nothing) AndAlso (Not CObj(value) Is Nothing)) OrElse (((Not CObj(value) Is Nothing) AndAlso Not Me._custom8.Equals(value)) OrElse ((CObj(value) Is Nothing) AndAlso (Not CObj(Me._custom8) Is Nothing))) Then
                Me._custom8 = value
                Me.OnPropertyChanged("Custom8")
                Me._items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property ExcludeTotalCustom1() As Decimal
        Get
            Return Me._excludeTotalCustom1
        End Get
        Set(ByVal value As Decimal)
            ' Same Decimal change test. Like every setter here, a real change clears _items so the
            ' value appears in the next Items snapshot.
            If ((CObj(Me._excludeTotalCustom1) Is Nothing) AndAlso (Not CObj(value) Is Nothing)) OrElse (((Not CObj(value) Is Nothing) AndAlso Not Me._excludeTotalCustom1.Equals(value)) OrElse ((CObj(value) Is Nothing) AndAlso (Not CObj(Me._excludeTotalCustom1) Is Nothing))) Then
                Me._excludeTotalCustom1 = value
                Me.OnPropertyChanged("ExcludeTotalCustom1")
                Me._items = Nothing
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' XmlIgnore keeps this derived dictionary out of XML serialization, leaving the properties to
    ''' carry the values.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' The dictionary is built from the fields on first read and kept until a setter
            ' detects a change. Changes to Details never reset it.
            If Me._items Is Nothing Then
                Me._items = New System.Collections.Generic.Dictionary(Of String, Object)()
                ' Keys are the same names the IDictionary constructor reads. Values are boxed
                ' copies, so replacing an entry in the dictionary does not alter the entity.
                Me._items.Add("TransactionCashCountID", Me._transactionCashCountID)
                Me._items.Add("EntityID", Me._entityID)
                Me._items.Add("Total", Me._total)
                Me._items.Add("AmountToCompare", Me._amountToCompare)
                Me._items.Add("Variance", Me._variance)
                Me._items.Add("Registers", Me._registers)
                Me._items.Add("Custom1", Me._custom1)
                Me._items.Add("Custom2", Me._custom2)
                Me._items.Add("Custom3", Me._custom3)
                Me._items.Add("Custom4", Me._custom4)
                Me._items.Add("Custom5", Me._custom5)
                Me._items.Add("Custom6", Me._custom6)
                Me._items.Add("Custom7", Me._custom7)
                Me._items.Add("TimeStamp", Me._timeStamp)
                Me._items.Add("ClerkName", Me._clerkName)
                Me._items.Add("Used", Me._used)
                Me._items.Add("UserID", Me._userID)
                Me._items.Add("ManagerID", Me._managerID)
                Me._items.Add("DisplayName", Me._displayName)
                Me._items.Add("VarianceReason", Me._varianceReason)
                Me._items.Add("ManagerAuthorisationOverride", Me._managerAuthorisationOverride)
                Me._items.Add("Custom8", Me._custom8)
                Me._items.Add("ExcludeTotalCustom1", Me._excludeTotalCustom1)
            End If
            ' Returns the same cached instance on every read until a setter sets _items to
            ' Nothing.
            Return Me._items
        End Get
    End Property
#Region "Fields"

    ''' <summary>
    ''' Backs Details. It is the only instance field without the DebuggerBrowsable attribute and is
    ''' excluded from Items and PropertyInformation.
    ''' </summary>
    Private _details As CashCountDetailList

    ''' <summary>
    ''' DebuggerBrowsable Never hides the backing fields in debugger views, so each value shows
    ''' once, through its property.
    ''' </summary>
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _transactionCashCountID As Int64
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _entityID As Int64
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _total As Double
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _amountToCompare As Double
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _variance As Double
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _registers As Double
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _custom1 As Double
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _custom2 As Double
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _custom3 As Decimal
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _custom4 As Decimal
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _custom5 As Decimal
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _custom6 As Decimal
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _custom7 As Decimal
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _timeStamp As Date
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _clerkName As String
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _used As Boolean
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _userID As Int64
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _managerID As Int64
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _displayName As String
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _varianceReason As String
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _managerAuthorisationOverride As Boolean
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _custom8 As Decimal
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _excludeTotalCustom1 As Decimal

    ''' <summary>
    ''' Shared, so one sentinel instance serves every caller in the application domain.
    ''' </summary>
    <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private Shared _empty As CashCount

    ''' <summary>
    ''' Cache behind Items; Nothing means the next read of Items must rebuild it from the fields.
    ''' </summary>
    Private _items As System.Collections.Generic.Dictionary(Of String, Object)

#End Region
#Region "Support"
    ''' <summary>
    ''' Created on first read and then returned as the same object every time, so a caller that sets
    ''' a property on Empty changes it for every other user. Values go through the setters, so each
    ''' one that differs from the field default raises OnPropertyChanged on the new instance. Its
    ''' string fields hold String.Empty, whereas row and reader loads give Nothing.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As CashCount
        Get
            If (_empty Is Nothing) Then
                _empty = New CashCount()
                With _empty
                    ' The field starts at 0, so setting Int64.MinValue is a change. This raises a
                    ' notification and sets _items to Nothing, though it is still Nothing at this
                    ' point.
                    .TransactionCashCountID = Int64.MinValue
                    .EntityID = Int64.MinValue
                    .Total = Double.MinValue
                    .AmountToCompare = Double.MinValue
                    .Variance = Double.MinValue
                    .Registers = Double.MinValue
                    .Custom1 = Double.MinValue
                    .Custom2 = Double.MinValue
                    .Custom3 = Decimal.MinValue
                    .Custom4 = Decimal.MinValue
                    .Custom5 = Decimal.MinValue
                    .Custom6 = Decimal.MinValue
                    .Custom7 = Decimal.MinValue
                    .TimeStamp = MxConstants.DATETIME_NULL
                    ' Nothing to String.Empty passes the string change test, so this assignment
                    ' also fires a notification.
                    .ClerkName = String.Empty
                    .Used = False
                    .UserID = Int64.MinValue
                    .ManagerID = Int64.MinValue
                    .DisplayName = String.Empty
                    .VarianceReason = String.Empty
                    .ManagerAuthorisationOverride = False
                    .Custom8 = Decimal.MinValue
                    .ExcludeTotalCustom1 = Decimal.MinValue
                End With
            End If
            Return _empty
        End Get

    End Property

    ''' <summary>
    ''' Looks up each property by name through reflection on every call and returns a new collection
    ''' in the same order as the constructors and Items. Details is left out. Type.GetProperty
    ''' returns Nothing for a name with no matching public property, so renaming a property without
    ''' updating its string here adds Nothing with no compile error.
    ''' </summary>
    Public Shared Function PropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        Dim piColl As RENVATEC.Utilities.PropertyInfoCollection = New RENVATEC.Utilities.PropertyInfoCollection()
        Dim ty As Type = GetType(CashCount)
        piColl.Add(ty.GetProperty("TransactionCashCountID"))
        piColl.Add(ty.GetProperty("EntityID"))
        piColl.Add(ty.GetProperty("Total"))
        piColl.Add(ty.GetProperty("AmountToCompare"))
        piColl.Add(ty.GetProperty("Variance"))
        piColl.Add(ty.GetProperty("Registers"))
        piColl.Add(ty.GetProperty("Custom1"))
        piColl.Add(ty.GetProperty("Custom2"))
        piColl.Add(ty.GetProperty("Custom3"))
        piColl.Add(ty.GetProperty("Custom4"))
        piColl.Add(ty.GetProperty("Custom5"))
        piColl.Add(ty.GetProperty("Custom6"))
        piColl.Add(ty.GetProperty("Custom7"))
        piColl.Add(ty.GetProperty("TimeStamp"))
        piColl.Add(ty.GetProperty("ClerkName"))
        piColl.Add(ty.GetProperty("Used"))
        piColl.Add(ty.GetProperty("UserID"))
        piColl.Add(ty.GetProperty("ManagerID"))
        piColl.Add(ty.GetProperty("DisplayName"))
        piColl.Add(ty.GetProperty("VarianceReason"))
        piColl.Add(ty.GetProperty("ManagerAuthorisationOverride"))
        piColl.Add(ty.GetProperty("Custom8"))
        piColl.Add(ty.GetProperty("ExcludeTotalCustom1"))
        Return piColl
    End Function

    ''' <summary>
    ''' Returns a fresh collection from PropertyInformation, so reader-based mapping covers exactly
    ''' the same properties, in the same order.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        Return CashCount.PropertyInformation()
    End Function
#End Region
End Class
