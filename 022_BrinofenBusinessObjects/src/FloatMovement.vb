' Holds one float movement row in twenty-one private fields, each exposed through an overridable
' property. Each setter writes the field, raises OnPropertyChanged and clears the cached Items
' dictionary, but only when the value really changes. Instances come from the full-argument
' constructor, the current row of a data reader, an IDictionary keyed by property name, or the
' shared Empty instance. The reader and dictionary paths pass MinValue, Guid.Empty,
' MxConstants.DATETIME_NULL or a string default to DataHelper for each column. Items builds a
' name-to-value dictionary from the fields when it is first read. PropertyInformation lists the
' same properties by reflection, in the same order, for FloatMovementList.CreateReader.
Imports Brinofen.Common.Domain
Imports Brinofen.Common.Data
Imports RENVATEC.Utilities

''' <summary>
''' Represents a single movement of a float in a store
''' </summary>
<Serializable()> _
Public Class FloatMovement
    Inherits Brinofen.Common.Domain.EntityBase

#Region " Class Member Declarations "

    ''' <summary>
    ''' Every field is hidden from the debugger's variable windows, so inspect values through the
    ''' properties or Items.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _floatMovementID As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _entityID As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _floatMovementTypeID As Short
    ''' <summary>
    ''' StoreTimestamp and FloatMovementDate are separate fields, and nothing in this class derives
    ''' one from the other.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _storeTimestamp As DateTime
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _amount As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _expectedAmount As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _runningTotal As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _managerID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _teamMemberID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _witnessName As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _variance As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _referenceID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _floatMovementSummaryID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _syncId As Guid
    ''' <summary>
    ''' The manager and team member name fields are stored apart from ManagerID and TeamMemberID,
    ''' and no code here fills or checks them against those IDs.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _managerFirstName As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _managerLastName As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _teamMemberFirstName As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _teamMemberLastName As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _floatMovementDate As DateTime
    ''' <summary>
    ''' The two custom fields are Double, unlike the Decimal money fields, so they follow
    ''' floating-point comparison in their setters.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _custom1 As Double
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _custom2 As Double

    ''' <summary>
    ''' Cache behind Items. It stays Nothing until Items is first read, and any setter that changes
    ''' a value sets it back to Nothing so the next read rebuilds it from the current fields.
    ''' </summary>
    Private _items As System.Collections.Generic.Dictionary(Of String, Object)

#End Region

#Region " Class Properties "

    Public Overridable Property FloatMovementID() As Integer
        Get
            Return _floatMovementID
        End Get
        Set(ByVal value As Integer)
            ' FloatMovementID is an Integer, so CObj boxes it and the Is Nothing tests are always
            ' false. Only the middle Equals test decides. For example, setting 5 when 5 is stored
            ' does nothing, while setting 6 writes the field, notifies and clears the Items cache.
            If (CObj(_floatMovementID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _floatMovementID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_floatMovementID) IsNot Nothing)) Then
                _floatMovementID = value
                OnPropertyChanged("FloatMovementID")
                ' Clearing the cache after the write keeps Items from still reporting the old
                ' value of this property.
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property EntityID() As Integer
        Get
            Return _entityID
        End Get
        Set(ByVal value As Integer)
            ' The same boxed test applies to EntityID, so the branch runs only when the new
            ' Integer differs from the stored one.
            If (CObj(_entityID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _entityID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_entityID) IsNot Nothing)) Then
                _entityID = value
                OnPropertyChanged("EntityID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FloatMovementTypeID() As Short
        Get
            Return _floatMovementTypeID
        End Get
        Set(ByVal value As Short)
            ' Short.Equals compares numeric value, so assigning -1S when -1S is already held
            ' raises no notification.
            If (CObj(_floatMovementTypeID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _floatMovementTypeID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_floatMovementTypeID) IsNot Nothing)) Then
                _floatMovementTypeID = value
                OnPropertyChanged("FloatMovementTypeID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property StoreTimestamp() As DateTime
        Get
            Return _storeTimestamp
        End Get
        Set(ByVal value As DateTime)
            ' DateTime.Equals compares ticks only, not Kind. Replacing a local timestamp with a
            ' UTC one that has the same ticks therefore counts as no change, and the field keeps
            ' its old Kind.
            If (CObj(_storeTimestamp) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _storeTimestamp.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_storeTimestamp) IsNot Nothing)) Then
                _storeTimestamp = value
                OnPropertyChanged("StoreTimestamp")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Amount() As Decimal
        Get
            Return _amount
        End Get
        Set(ByVal value As Decimal)
            ' Decimal.Equals ignores scale. Setting 1.00 when 1.0 is held is treated as unchanged,
            ' so the field keeps 1.0 and no PropertyChanged fires.
            If (CObj(_amount) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _amount.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_amount) IsNot Nothing)) Then
                _amount = value
                OnPropertyChanged("Amount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ExpectedAmount() As Decimal
        Get
            Return _expectedAmount
        End Get
        Set(ByVal value As Decimal)
            ' ExpectedAmount changes independently of Amount, and setting one never updates the
            ' other.
            If (CObj(_expectedAmount) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _expectedAmount.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_expectedAmount) IsNot Nothing)) Then
                _expectedAmount = value
                OnPropertyChanged("ExpectedAmount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property RunningTotal() As Decimal
        Get
            Return _runningTotal
        End Get
        Set(ByVal value As Decimal)
            ' RunningTotal is stored exactly as given, and nothing here recomputes it from Amount
            ' or from other movements.
            If (CObj(_runningTotal) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _runningTotal.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_runningTotal) IsNot Nothing)) Then
                _runningTotal = value
                OnPropertyChanged("RunningTotal")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ManagerID() As Long
        Get
            Return _managerID
        End Get
        Set(ByVal value As Long)
            ' Changing ManagerID leaves ManagerFirstName and ManagerLastName untouched, so callers
            ' must update the names themselves if they should match.
            If (CObj(_managerID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _managerID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_managerID) IsNot Nothing)) Then
                _managerID = value
                OnPropertyChanged("ManagerID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property TeamMemberID() As Long
        Get
            Return _teamMemberID
        End Get
        Set(ByVal value As Long)
            ' As with ManagerID, a new TeamMemberID does not clear or reload the team member name
            ' fields.
            If (CObj(_teamMemberID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _teamMemberID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_teamMemberID) IsNot Nothing)) Then
                _teamMemberID = value
                OnPropertyChanged("TeamMemberID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property WitnessName() As String
        Get
            Return _witnessName
        End Get
        Set(ByVal value As String)
            ' For strings the Nothing tests matter. Nothing to "A" passes the first clause, and
            ' "A" to Nothing passes the third. The middle clause calls _witnessName.Equals only
            ' after the first clause failed with value set, which means _witnessName is not
            ' Nothing there. The comparison is ordinal and case-sensitive, so "smith" to "Smith"
            ' is a change, String.Empty to Nothing is a change, and Nothing to Nothing is not.
            If (_witnessName Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _witnessName.Equals(value)) OrElse (value Is Nothing AndAlso _witnessName IsNot Nothing)) Then
                _witnessName = value
                OnPropertyChanged("WitnessName")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Variance() As Decimal
        Get
            Return _variance
        End Get
        Set(ByVal value As Decimal)
            ' Variance is stored as set, and the class never derives it from Amount and
            ' ExpectedAmount.
            If (CObj(_variance) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _variance.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_variance) IsNot Nothing)) Then
                _variance = value
                OnPropertyChanged("Variance")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ReferenceID() As Long
        Get
            Return _referenceID
        End Get
        Set(ByVal value As Long)
            ' Long.MinValue is what the reader, dictionary and Empty paths pass as the ReferenceID
            ' default, so compare against it rather than zero.
            If (CObj(_referenceID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _referenceID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_referenceID) IsNot Nothing)) Then
                _referenceID = value
                OnPropertyChanged("ReferenceID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FloatMovementSummaryID() As Long
        Get
            Return _floatMovementSummaryID
        End Get
        Set(ByVal value As Long)
            ' FloatMovementSummaryID uses the same Long.MinValue default as ReferenceID.
            If (CObj(_floatMovementSummaryID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _floatMovementSummaryID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_floatMovementSummaryID) IsNot Nothing)) Then
                _floatMovementSummaryID = value
                OnPropertyChanged("FloatMovementSummaryID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property SyncId() As Guid
        Get
            Return _syncId
        End Get
        Set(ByVal value As Guid)
            ' Guid.Equals compares by value, so assigning a Guid equal to the stored one leaves
            ' the object and its Items cache unchanged.
            If (CObj(_syncId) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _syncId.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_syncId) IsNot Nothing)) Then
                _syncId = value
                OnPropertyChanged("SyncId")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ManagerFirstName() As String
        Get
            Return _managerFirstName
        End Get
        Set(ByVal value As String)
            ' The dictionary constructor and Empty default the name fields to String.Empty, while
            ' the reader constructor passes Nothing. Because this setter treats "" and Nothing as
            ' different, assigning one over the other raises PropertyChanged.
            If (_managerFirstName Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _managerFirstName.Equals(value)) OrElse (value Is Nothing AndAlso _managerFirstName IsNot Nothing)) Then
                _managerFirstName = value
                OnPropertyChanged("ManagerFirstName")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ManagerLastName() As String
        Get
            Return _managerLastName
        End Get
        Set(ByVal value As String)
            ' The last name follows the same ordinal, Nothing-aware comparison as the first name,
            ' with its own notification and cache reset.
            If (_managerLastName Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _managerLastName.Equals(value)) OrElse (value Is Nothing AndAlso _managerLastName IsNot Nothing)) Then
                _managerLastName = value
                OnPropertyChanged("ManagerLastName")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property TeamMemberFirstName() As String
        Get
            Return _teamMemberFirstName
        End Get
        Set(ByVal value As String)
            ' The team member first name is compared the same way as the manager name, so a change
            ' of case alone is stored and notified.
            If (_teamMemberFirstName Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _teamMemberFirstName.Equals(value)) OrElse (value Is Nothing AndAlso _teamMemberFirstName IsNot Nothing)) Then
                _teamMemberFirstName = value
                OnPropertyChanged("TeamMemberFirstName")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property TeamMemberLastName() As String
        Get
            Return _teamMemberLastName
        End Get
        Set(ByVal value As String)
            ' Setting the team member last name to its current text, including the same Nothing,
            ' raises nothing.
            If (_teamMemberLastName Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _teamMemberLastName.Equals(value)) OrElse (value Is Nothing AndAlso _teamMemberLastName IsNot Nothing)) Then
                _teamMemberLastName = value
                OnPropertyChanged("TeamMemberLastName")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FloatMovementDate() As DateTime
        Get
            Return _floatMovementDate
        End Get
        Set(ByVal value As DateTime)
            ' The date uses the same tick-only DateTime comparison as StoreTimestamp.
            ' MxConstants.DATETIME_NULL is the value every non-argument construction path uses for
            ' it.
            If (CObj(_floatMovementDate) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _floatMovementDate.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_floatMovementDate) IsNot Nothing)) Then
                _floatMovementDate = value
                OnPropertyChanged("FloatMovementDate")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Custom1() As Double
        Get
            Return _custom1
        End Get
        Set(ByVal value As Double)
            ' Double.Equals treats NaN as equal to NaN, unlike the = operator, so setting NaN
            ' twice notifies once. It also treats 0.0 and -0.0 as equal, so flipping the sign of
            ' zero is not stored.
            If (CObj(_custom1) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _custom1.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_custom1) IsNot Nothing)) Then
                _custom1 = value
                OnPropertyChanged("Custom1")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Custom2() As Double
        Get
            Return _custom2
        End Get
        Set(ByVal value As Double)
            ' Custom2 follows Custom1's Double comparison, including the NaN and signed-zero
            ' cases.
            If (CObj(_custom2) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _custom2.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_custom2) IsNot Nothing)) Then
                _custom2 = value
                OnPropertyChanged("Custom2")
                _items = Nothing
            End If
        End Set
    End Property

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Every field is left at its type default: 0, Nothing, DateTime.MinValue and so on. These are
    ''' not the MinValue markers; Empty starts from this constructor and then overwrites each field
    ''' through the setters.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Assigns fields directly, bypassing the setters, so no PropertyChanged is raised, and Items
    ''' is first built on demand from these values. No argument is checked, so Nothing strings and
    ''' MinValue numbers are kept as passed.
    ''' </summary>
    Public Sub New(ByVal floatMovementID As Integer, ByVal entityID As Integer, ByVal floatMovementTypeID As Short, ByVal storeTimestamp As DateTime, _
                   ByVal amount As Decimal, ByVal expectedAmount As Decimal, ByVal runningTotal As Decimal, ByVal managerID As Long, _
                   ByVal teamMemberID As Long, ByVal witnessName As String, ByVal variance As Decimal, ByVal referenceID As Long, _
                   ByVal floatMovementSummaryID As Long, ByVal syncId As Guid, ByVal managerFirstName As String, ByVal managerLastName As String, _
                   ByVal teamMemberFirstName As String, ByVal teamMemberLastName As String, ByVal floatMovementDate As DateTime, _
                   ByVal custom1 As Double, ByVal custom2 As Double)
        _floatMovementID = floatMovementID
        _entityID = entityID
        _floatMovementTypeID = floatMovementTypeID
        _storeTimestamp = storeTimestamp
        _amount = amount
        _expectedAmount = expectedAmount
        _runningTotal = runningTotal
        _managerID = managerID
        _teamMemberID = teamMemberID
        _witnessName = witnessName
        _variance = variance
        _referenceID = referenceID
        _floatMovementSummaryID = floatMovementSummaryID
        _syncId = syncId
        _managerFirstName = managerFirstName
        _managerLastName = managerLastName
        _teamMemberFirstName = teamMemberFirstName
        _teamMemberLastName = teamMemberLastName
        _floatMovementDate = floatMovementDate
        _custom1 = custom1
        _custom2 = custom2
    End Sub

    Public Sub New(ByVal reader As System.Data.IDataReader)
        ' Passes True for closeAfterRead, so the reader is closed after this single row is copied.
        ' Use the two-argument form when more rows must follow.
        Me.New(reader, True)
    End Sub

    ''' <summary>
    ''' Creates a new instance of a FloatMovement object from the current row of the reader
    ''' </summary>
    ''' <param name="reader"></param>
    ''' <param name="closeAfterRead"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal reader As System.Data.IDataReader, ByVal closeAfterRead As Boolean)
        ' The constructor never calls Read, so it copies whatever row the reader is positioned on;
        ' FloatMovementList calls Read before each construction. Every column is requested by its
        ' property name, and Integer.MinValue is the default passed for this Integer.
        _floatMovementID = DataHelper.TryGetValueFromReader(Of Integer)(reader, "FloatMovementID", Integer.MinValue)
        _entityID = DataHelper.TryGetValueFromReader(Of Integer)(reader, "EntityID", Integer.MinValue)
        _floatMovementTypeID = DataHelper.TryGetValueFromReader(Of Short)(reader, "FloatMovementTypeID", Short.MinValue)
        _storeTimestamp = DataHelper.TryGetValueFromReader(Of DateTime)(reader, "StoreTimestamp", MxConstants.DATETIME_NULL)
        _amount = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "Amount", Decimal.MinValue)
        _expectedAmount = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "ExpectedAmount", Decimal.MinValue)
        _runningTotal = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "RunningTotal", Decimal.MinValue)
        _managerID = DataHelper.TryGetValueFromReader(Of Long)(reader, "ManagerID", Long.MinValue)
        _teamMemberID = DataHelper.TryGetValueFromReader(Of Long)(reader, "TeamMemberID", Long.MinValue)
        ' The reader path passes Nothing as the string default, whereas the dictionary constructor
        ' and Empty use String.Empty for the same names.
        _witnessName = DataHelper.TryGetValueFromReader(Of String)(reader, "WitnessName", Nothing)
        _variance = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "Variance", Decimal.MinValue)
        _referenceID = DataHelper.TryGetValueFromReader(Of Long)(reader, "ReferenceID", Long.MinValue)
        _floatMovementSummaryID = DataHelper.TryGetValueFromReader(Of Long)(reader, "FloatMovementSummaryID", Long.MinValue)
        _syncId = DataHelper.TryGetValueFromReader(Of Guid)(reader, "SyncId", Guid.Empty)
        _managerFirstName = DataHelper.TryGetValueFromReader(Of String)(reader, "ManagerFirstName", Nothing)
        _managerLastName = DataHelper.TryGetValueFromReader(Of String)(reader, "ManagerLastName", Nothing)
        _teamMemberFirstName = DataHelper.TryGetValueFromReader(Of String)(reader, "TeamMemberFirstName", Nothing)
        _teamMemberLastName = DataHelper.TryGetValueFromReader(Of String)(reader, "TeamMemberLastName", Nothing)
        _floatMovementDate = DataHelper.TryGetValueFromReader(Of DateTime)(reader, "FloatMovementDate", MxConstants.DATETIME_NULL)
        _custom1 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Custom1", Double.MinValue)
        _custom2 = DataHelper.TryGetValueFromReader(Of Double)(reader, "Custom2", Double.MinValue)

        ' With closeAfterRead False the reader is left open and not advanced, which is what
        ' FloatMovementList relies on between rows.
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Creates a new instance of a FloatMovement object from the values contained in the dictionary object.
    ''' </summary>
    ''' <param name="dictionary"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal dictionary As System.Collections.IDictionary)
        ' The keys looked up here are the same names Items writes, so an Items dictionary carries
        ' every key this constructor asks for.
        _floatMovementID = DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "FloatMovementID", Integer.MinValue)
        _entityID = DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "EntityID", Integer.MinValue)
        _floatMovementTypeID = DataHelper.TryGetValueFromDictionary(Of Short)(dictionary, "FloatMovementTypeID", Short.MinValue)
        _storeTimestamp = DataHelper.TryGetValueFromDictionary(Of DateTime)(dictionary, "StoreTimestamp", MxConstants.DATETIME_NULL)
        _amount = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "Amount", Decimal.MinValue)
        _expectedAmount = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "ExpectedAmount", Decimal.MinValue)
        _runningTotal = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "RunningTotal", Decimal.MinValue)
        _managerID = DataHelper.TryGetValueFromDictionary(Of Long)(dictionary, "ManagerID", Long.MinValue)
        _teamMemberID = DataHelper.TryGetValueFromDictionary(Of Long)(dictionary, "TeamMemberID", Long.MinValue)
        _witnessName = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "WitnessName", String.Empty)
        _variance = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "Variance", Decimal.MinValue)
        _referenceID = DataHelper.TryGetValueFromDictionary(Of Long)(dictionary, "ReferenceID", Long.MinValue)
        _floatMovementSummaryID = DataHelper.TryGetValueFromDictionary(Of Long)(dictionary, "FloatMovementSummaryID", Long.MinValue)
        _syncId = DataHelper.TryGetValueFromDictionary(Of Guid)(dictionary, "SyncId", Guid.Empty)
        _managerFirstName = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "ManagerFirstName", String.Empty)
        _managerLastName = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "ManagerLastName", String.Empty)
        _teamMemberFirstName = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "TeamMemberFirstName", String.Empty)
        _teamMemberLastName = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "TeamMemberLastName", String.Empty)
        _floatMovementDate = DataHelper.TryGetValueFromDictionary(Of DateTime)(dictionary, "FloatMovementDate", MxConstants.DATETIME_NULL)
        _custom1 = DataHelper.TryGetValueFromDictionary(Of Double)(dictionary, "Custom1", Double.MinValue)
        _custom2 = DataHelper.TryGetValueFromDictionary(Of Double)(dictionary, "Custom2", Double.MinValue)
    End Sub

#End Region

#Region " Entity Items "

    ''' <summary>
    ''' Contains a <see cref="Generic.Dictionary"/> of the items
    ''' contained in this object
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            ' The dictionary is built once and reused until a setter changes a value and resets
            ' _items. This costs one build per change rather than one per read. It always has
            ' twenty-one entries, added in field order.
            If _items Is Nothing Then
                _items = New System.Collections.Generic.Dictionary(Of String, Object)()

                ' Value-type fields are boxed into the dictionary. Editing an entry does not
                ' change the object's field, and the edited value stays in Items only until a
                ' setter clears the cache.
                _items.Add("FloatMovementID", _floatMovementID)
                _items.Add("EntityID", _entityID)
                _items.Add("FloatMovementTypeID", _floatMovementTypeID)
                _items.Add("StoreTimestamp", _storeTimestamp)
                _items.Add("Amount", _amount)
                _items.Add("ExpectedAmount", _expectedAmount)
                _items.Add("RunningTotal", _runningTotal)
                _items.Add("ManagerID", _managerID)
                _items.Add("TeamMemberID", _teamMemberID)
                _items.Add("WitnessName", _witnessName)
                _items.Add("Variance", _variance)
                _items.Add("ReferenceID", _referenceID)
                _items.Add("FloatMovementSummaryID", _floatMovementSummaryID)
                _items.Add("SyncId", _syncId)
                _items.Add("ManagerFirstName", _managerFirstName)
                _items.Add("ManagerLastName", _managerLastName)
                _items.Add("TeamMemberFirstName", _teamMemberFirstName)
                _items.Add("TeamMemberLastName", _teamMemberLastName)
                _items.Add("FloatMovementDate", _floatMovementDate)
                _items.Add("Custom1", _custom1)
                _items.Add("Custom2", _custom2)
            End If

            ' Returns the cached dictionary itself, so every caller sees the same instance,
            ' including any entries added or removed by another caller, until the next change
            ' clears it.
            Return _items
        End Get
    End Property

#End Region

#Region " Empty Instance "

    ''' <summary>
    ''' Backing field for Empty, shared by all callers and kept for the lifetime of the type once
    ''' created.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private Shared _empty As FloatMovement

    ''' <summary>
    ''' Returns an empty instance of a float movement object. This is useful so that you don't need
    ''' to construct a new instance of a FloatMovement object every time you want an instance of a
    ''' FloatMovement object with null values.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property Empty() As FloatMovement
        Get
            ' Created on first access, after which the same object is always returned, so a
            ' property set on it by one caller is seen by every later caller of Empty.
            If _empty Is Nothing Then
                _empty = New FloatMovement()

                ' Values go through the setters, so each one that differs from the type default
                ' raises PropertyChanged on the fresh instance. For example, FloatMovementID goes
                ' from 0 to Integer.MinValue and notifies, and WitnessName goes from Nothing to
                ' String.Empty and notifies.
                With _empty
                    .FloatMovementID = Integer.MinValue
                    .EntityID = Integer.MinValue
                    .FloatMovementTypeID = Short.MinValue
                    .StoreTimestamp = MxConstants.DATETIME_NULL
                    .Amount = Decimal.MinValue
                    .ExpectedAmount = Decimal.MinValue
                    .RunningTotal = Decimal.MinValue
                    .ManagerID = Long.MinValue
                    .TeamMemberID = Long.MinValue
                    .WitnessName = String.Empty
                    .Variance = Decimal.MinValue
                    .ReferenceID = Long.MinValue
                    .FloatMovementSummaryID = Long.MinValue
                    .SyncId = Guid.Empty
                    .ManagerFirstName = String.Empty
                    .ManagerLastName = String.Empty
                    .TeamMemberFirstName = String.Empty
                    .TeamMemberLastName = String.Empty
                    .FloatMovementDate = MxConstants.DATETIME_NULL
                    .Custom1 = Double.MinValue
                    .Custom2 = Double.MinValue
                End With
            End If
            Return _empty
        End Get
    End Property

#End Region

#Region " Property Information "

    ''' <summary>
    ''' Builds a new PropertyInfoCollection on every call by looking up each property of
    ''' FloatMovement by name. Type.GetProperty returns Nothing for a name with no matching public
    ''' property, so a renamed property's old string would yield Nothing here.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim properties As New PropertyInfoCollection()
        Dim entityType As Type = GetType(FloatMovement)

        ' Entries follow the same order as the fields, the constructors and the Items keys.
        properties.Add(entityType.GetProperty("FloatMovementID"))
        properties.Add(entityType.GetProperty("EntityID"))
        properties.Add(entityType.GetProperty("FloatMovementTypeID"))
        properties.Add(entityType.GetProperty("StoreTimestamp"))
        properties.Add(entityType.GetProperty("Amount"))
        properties.Add(entityType.GetProperty("ExpectedAmount"))
        properties.Add(entityType.GetProperty("RunningTotal"))
        properties.Add(entityType.GetProperty("ManagerID"))
        properties.Add(entityType.GetProperty("TeamMemberID"))
        properties.Add(entityType.GetProperty("WitnessName"))
        properties.Add(entityType.GetProperty("Variance"))
        properties.Add(entityType.GetProperty("ReferenceID"))
        properties.Add(entityType.GetProperty("FloatMovementSummaryID"))
        properties.Add(entityType.GetProperty("SyncId"))
        properties.Add(entityType.GetProperty("ManagerFirstName"))
        properties.Add(entityType.GetProperty("ManagerLastName"))
        properties.Add(entityType.GetProperty("TeamMemberFirstName"))
        properties.Add(entityType.GetProperty("TeamMemberLastName"))
        properties.Add(entityType.GetProperty("FloatMovementDate"))
        properties.Add(entityType.GetProperty("Custom1"))
        properties.Add(entityType.GetProperty("Custom2"))

        Return properties
    End Function

    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        ' Returns PropertyInformation's result unchanged, a fresh collection on each call;
        ' FloatMovementList.CreateReader passes it to MxBusinessObjectDataReader.
        Return PropertyInformation()
    End Function

#End Region

End Class
