' Defines a labour ruleset, its rule groups, individual rules and the factory that builds them
' from the per-module rule configuration sections. A ruleset is built either from configuration by
' RuleFactory.CreateRuleset, or from a data row whose Ruledata XML is deserialised into rule
' groups by the RuleData setter. The group types listed under the module's active ruleset are the
' extra types for every XML round trip, so configuration must be readable before RuleData, Copy or
' SerialiseRuleGroups are used. Each rule group points back to its owning ruleset through Parent,
' and the factory, the RuleData setter and the collection helpers all set that link whenever they
' add a group.
Imports RENVATEC.Utilities
Imports Brinofen.Configuration.Rules
Imports Brinofen.Configuration.Labour
Imports Brinofen.Configuration.Inventory
Imports Brinofen.Configuration.Loyalty
Imports Brinofen.Configuration.Cash
Imports Brinofen.Common.Serialization
Imports Brinofen.Common.Domain
Imports Brinofen.BusinessObjects.Labour
Imports System.Configuration
Imports System.Xml
Imports System.Text
Imports Brinofen.Common.Collections

Namespace BaseSystem.Rules
#Region "LabourRuleSet"
    ''' <summary>
    ''' A ruleset scoped to at most one of zone, entity or employee, which holds named rule groups
    ''' and dispatches validation and processing to whichever groups support the subject's type.
    ''' </summary>
    <Serializable()> _
    Public Class LabourRulesetBase
        Inherits ValidatableEntityBase

        Implements ILabourRuleset

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Unset columns fall back to ModuleId 0 and Nothing. ZoneId is assigned before EntityId
        ''' and EmployeeId, so a row carrying more than one scope id throws
        ''' InvalidOperationException from the second scope setter. Assigning RuleData here also
        ''' replaces RuleGroups with the groups deserialised from the XML.
        ''' </summary>
        Public Sub New(reader As IDataReader)
            MyBase.New()
            Me.ModuleId = MxDataUtility.TryGetValueFromReader(reader, "ModuleId", 0)
            Me.LabourRulesetId = MxDataUtility.TryGetValueFromReader(reader, "RulesetId", CType(Nothing, Integer?))
            Me.ZoneId = MxDataUtility.TryGetValueFromReader(reader, "ZoneId", CType(Nothing, Integer?))
            Me.EntityId = MxDataUtility.TryGetValueFromReader(reader, "EntityId", CType(Nothing, Long?))
            Me.EmployeeId = MxDataUtility.TryGetValueFromReader(reader, "EmployeeId", CType(Nothing, Long?))
            Me.Name = MxDataUtility.TryGetValueFromReader(reader, "Name", CStr(Nothing))
            Me.RuleData = MxDataUtility.TryGetXmlValueFromReader(reader, "Ruledata", Nothing)
            Me.AnalyserType = MxDataUtility.TryGetValueFromReader(reader, "AnalyserType", CStr(Nothing))
        End Sub

        ''' <summary>
        ''' Only groups that implement IValidator(Of T) run; the others are skipped. The result is
        ''' True when the subject holds at least one validation result after all groups ran, which
        ''' also counts results it already held before the call.
        ''' </summary>
        Public Function [Validate](Of T As Brinofen.Common.Domain.IValidatable)(subject As T) As Boolean Implements ILabourRuleset.Validate
            For Each ruleGroup As RuleGroupBase In Me.RuleGroups
                Dim validatingRuleGroup As IValidator(Of T) = TryCast(ruleGroup, IValidator(Of T))
                If validatingRuleGroup IsNot Nothing Then
                    validatingRuleGroup.Validate(subject)
                End If
            Next
            Return subject.ValidationResults.Count > 0
        End Function


        ''' <summary>
        ''' Groups run in collection order, and groups that do not implement IRuleProcessor(Of T)
        ''' are skipped without error.
        ''' </summary>
        Public Sub ProcessRules(Of T)(subject As T)
            For Each ruleGroup As RuleGroupBase In Me.RuleGroups
                Dim ruleProcessor As IRuleProcessor(Of T) = TryCast(ruleGroup, IRuleProcessor(Of T))
                If ruleProcessor IsNot Nothing Then
                    ruleProcessor.Process(subject)
                End If
            Next
        End Sub

        Public Property ModuleId As Integer

        ''' <summary>
        ''' A typed view over ModuleId, so both properties always read the same stored value.
        ''' </summary>
        Public Property RuleModule As RuleModule Implements ILabourRuleset.RuleModule
            Get
                Return CType(Me.ModuleId, RuleModule)
            End Get
            Set(value As RuleModule)
                Me.ModuleId = value
            End Set
        End Property

        Public Property LabourRulesetId As Integer? Implements ILabourRuleset.LabourRulesetId

        ''' <summary>
        ''' Two Nothing operands are equal and exactly one Nothing is unequal. Otherwise the
        ''' rulesets are compared by their id text followed by the RuleData XML text; for example,
        ''' two instances with id 7 and identical XML are equal even though they are different
        ''' objects, and scope ids and Name play no part.
        ''' </summary>
        Public Shared Operator =(ruleSet1 As LabourRulesetBase, ruleSet2 As LabourRulesetBase) As Boolean
            If ruleSet1 Is Nothing AndAlso ruleSet2 IsNot Nothing OrElse
                ruleSet1 IsNot Nothing AndAlso ruleSet2 Is Nothing Then
                Return False
            ElseIf IsNothing(ruleSet1) AndAlso IsNothing(ruleSet2) Then
                Return True
            End If

            Return ruleSet1.LabourRulesetId.ToString() & If(ruleSet1.RuleData Is Nothing, String.Empty, ruleSet1.RuleData.Value.ToString()) = ruleSet2.LabourRulesetId.ToString() & If(ruleSet2.RuleData Is Nothing, String.Empty, ruleSet2.RuleData.Value.ToString())
        End Operator

        Public Shared Operator <>(ruleSet1 As LabourRulesetBase, ruleSet2 As LabourRulesetBase) As Boolean
            Return Not (ruleSet1 = ruleSet2)
        End Operator

        ''' <summary>
        ''' Built from the module, whichever scope id is set and the summed group key, which is
        ''' appended with no separator. For example, ModuleId 1, ZoneId 3 and a group key of 1234
        ''' give "LabourRulesetBase_ruleModule1_zone31234".
        ''' </summary>
        Public ReadOnly Property CacheKey As String Implements ILabourRuleset.CacheKey
            Get
                Dim sb As New StringBuilder()

                sb.Append("LabourRulesetBase")
                sb.AppendFormat("_ruleModule{0}", Me.ModuleId)
                If Me.ZoneId.HasValue Then
                    sb.AppendFormat("_zone{0}", Me.ZoneId.Value)
                End If
                If Me.EntityId.HasValue Then
                    sb.AppendFormat("_entity{0}", Me.EntityId.Value)
                End If
                If Me.EmployeeId.HasValue Then
                    sb.AppendFormat("_employee{0}", Me.EmployeeId.Value)
                End If
                sb.Append(Me.RuleGroups.Key)

                Return sb.ToString()
            End Get
        End Property

        ''' <summary>
        ''' RuleData. Shadow unserialised state. 
        ''' </summary>
        <NonSerialized> _
        Private _ruleData As SqlTypes.SqlXml
        ''' <summary>
        ''' Setting a non-Nothing value deserialises it with RuleGroupTypes as the known types,
        ''' replaces the whole RuleGroups collection and re-parents every group to this ruleset.
        ''' Setting Nothing clears only the stored XML and leaves the current groups in place.
        ''' </summary>
        <Xml.Serialization.XmlIgnore()> _
        Public Property RuleData As SqlTypes.SqlXml
            Get
                Return Me._ruleData
            End Get
            Set(value As SqlTypes.SqlXml)
                Me._ruleData = value
                If value IsNot Nothing Then
                    Me._ruleGroups = SerializationHelper.XmlDeserialise(Of RuleGroupCollection)(value.CreateReader(), Me.RuleGroupTypes.ToArray())
                    For Each rg As RuleGroupBase In Me._ruleGroups
                        rg.Parent = Me
                    Next
                End If
            End Set
        End Property

        Private _zone As Integer?
        ''' <summary>
        ''' The three scope setters enforce that at most one of ZoneId, EntityId and EmployeeId is
        ''' non-Nothing; setting any of them to Nothing is always allowed, so to switch scope the
        ''' old id must be cleared first.
        ''' </summary>
        Public Property ZoneId As Integer? Implements ILabourRuleset.ZoneId
            Get
                Return Me._zone
            End Get
            Set(value As Integer?)
                If value IsNot Nothing AndAlso (Me.EntityId IsNot Nothing OrElse Me.EmployeeId IsNot Nothing) Then
                    Me.ThrowExceptionForInvalidProperties()
                End If
                Me._zone = value
            End Set
        End Property

        ''' <summary>
        ''' Checked in the order employee, entity, zone, and Global when none is set; the setters
        ''' normally leave at most one id filled, so the order only decides ties that the setters
        ''' would reject.
        ''' </summary>
        Public ReadOnly Property Level As RulesetLevel Implements ILabourRuleset.Level
            Get
                If Me.EmployeeId IsNot Nothing Then
                    Return RulesetLevel.Employee
                ElseIf Me.EntityId IsNot Nothing Then
                    Return RulesetLevel.Entity
                ElseIf Me.ZoneId IsNot Nothing Then
                    Return RulesetLevel.Zone
                Else
                    Return RulesetLevel.Global
                End If
            End Get
        End Property

        Private _employeeId As Long?
        Public Property EmployeeId As Long? Implements ILabourRuleset.EmployeeId
            Get
                Return Me._employeeId
            End Get
            Set(value As Long?)
                If value IsNot Nothing AndAlso (Me.EntityId IsNot Nothing OrElse Me.ZoneId IsNot Nothing) Then
                    Me.ThrowExceptionForInvalidProperties()
                End If
                Me._employeeId = value
            End Set
        End Property

        Private _entityId As Long?
        Public Property EntityId As Long? Implements ILabourRuleset.EntityId
            Get
                Return Me._entityId
            End Get
            Set(value As Long?)
                If value IsNot Nothing AndAlso (Me.ZoneId IsNot Nothing OrElse Me.EmployeeId IsNot Nothing) Then
                    Me.ThrowExceptionForInvalidProperties()
                End If
                Me._entityId = value
            End Set
        End Property

		Private _ruleSetName As String
		Public Property Name() As String Implements ILabourRuleset.Name
			Get
				Return _ruleSetName
			End Get
			Set(ByVal value As String)
				_ruleSetName = value
			End Set
		End Property

        ''' <summary>
        ''' Created empty on first read so callers never see Nothing, and replaced wholesale
        ''' whenever RuleData is assigned.
        ''' </summary>
        Private _ruleGroups As RuleGroupCollection
        Public ReadOnly Property RuleGroups As RuleGroupCollection Implements ILabourRuleset.RuleGroups
            Get
                If Me._rulegroups Is Nothing Then
                    Me._rulegroups = New RuleGroupCollection()
                End If
                Return Me._rulegroups
            End Get
        End Property


        ''' <summary>
        ''' Makes a deep copy by XML-serialising this instance and reading it back with the
        ''' configured group types; RuleData is marked XmlIgnore, so it is not carried into the
        ''' copy.
        ''' </summary>
        Public Function Copy() As LabourRulesetBase
            Return SerializationHelper.XmlDeserialise(Of LabourRulesetBase)(CType(SerializationHelper.XmlSerialise(Of LabourRulesetBase)(Me, Me.RuleGroupTypes.ToArray()), IO.Stream), Me.RuleGroupTypes.ToArray())
        End Function

        ''' <summary>
        ''' Writes the groups selected for this ruleset's Level into RuleData; because the RuleData
        ''' setter deserialises any non-Nothing value it receives, RuleGroups is then rebuilt from
        ''' that serialised result.
        ''' </summary>
        Public Sub SerialiseRuleGroups()
            Me.RuleData = SerializationHelper.XmlSerialiseToSqlXml(Me.RuleGroups.FindByLevel(Me.[Level]), Me.RuleGroupTypes.ToArray)
        End Sub

        <NonSerialized()> _
        Private _analyser As ILabourAnalyser
        ''' <summary>
        ''' Created lazily from AnalyserType through RuleFactory and given a back-reference to this
        ''' ruleset; the cached instance is not serialised and is discarded whenever AnalyserType
        ''' changes.
        ''' </summary>
        Public ReadOnly Property Analyser As ILabourAnalyser Implements ILabourRuleset.Analyser
            Get
                If Me._analyser Is Nothing Then
                    _analyser = RuleFactory.CreateLabourAnalyser(Me.AnalyserType)
                    _analyser.Ruleset = Me
                End If
                Return Me._analyser
            End Get
        End Property

        Private _analyserType As String
        Public Property AnalyserType As String
            Get
                Return Me._analyserType
            End Get
            Set(value As String)
                Me._analyserType = value
                Me._analyser = Nothing
            End Set
        End Property

        Private _errors As New MxEventList()

        <NonSerialized()> _
        Private _extraTypes As List(Of Type)
		''' <summary>
		''' Read from the module's active ruleset configuration on first use and then cached, so
		''' changing RuleModule afterwards does not refresh the list.
		''' </summary>
		<Xml.Serialization.XmlIgnore()> _
		Public ReadOnly Property RuleGroupTypes() As List(Of Type)
			Get
				If Me._extraTypes Is Nothing Then
                    Me._extraTypes = RuleFactory.GetRuleGroupTypes(Me.RuleModule)
				End If

				Return Me._extraTypes
			End Get
		End Property

        Private Sub ThrowExceptionForInvalidProperties()
            Throw New InvalidOperationException("You may only set one or none of EmployeeId, EntityId and ZoneId")
        End Sub
    End Class
#End Region

#Region "RuleEntity"
    ''' <summary>
    ''' A single rule inside a rule group: its identifying parent key and name, descriptive text,
    ''' impact, overridability and threshold collection.
    ''' </summary>
    <Serializable()> _
    Public Class Rule
        Inherits EntityBase

        Private _thresholds As ThresholdCollection
        Public Property Thresholds As ThresholdCollection
            Get
				If _thresholds Is Nothing Then
					_thresholds = New ThresholdCollection
				End If
				Return _thresholds
            End Get
            Set(value As ThresholdCollection)
                _thresholds = value
            End Set
        End Property

        ''' <summary>
        ''' Lazily built snapshot behind Items; every property setter that changes a value clears it
        ''' so the next read rebuilds it from the current fields.
        ''' </summary>
        Private _items As Dictionary(Of String, Object)

        ''' <summary>
        ''' ParentKey. A foreign key to the parent RulegroupBase type.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _parentKey As Integer
        ''' <summary>
        ''' Each setter raises a change notification and clears the Items snapshot only when the
        ''' value actually differs, so assigning the current value again has no effect.
        ''' </summary>
        Public Overridable Property ParentKey As Integer
            Get
                Return Me._parentKey
            End Get
            Set(value As Integer)
                If Not value.Equals(Me._parentKey) Then
                    Me._parentKey = value
                    Me.OnPropertyChanged("ParentKey")
                    Me._items = Nothing
                End If
            End Set
        End Property


        ''' <summary>
        ''' Name.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _name As String
        Public Overridable Property Name As String
            Get
                Return Me._name
            End Get
            Set(value As String)
                ' True when the new value is non-Nothing and differs, or when it is Nothing while
                ' the current name is not; assigning Nothing twice does nothing.
                If Not value Is Nothing AndAlso Not value.Equals(Me._name) OrElse value Is Nothing AndAlso Not Me._name Is Nothing Then
                    Me._name = value
                    Me.OnPropertyChanged("Name")
                    Me._items = Nothing
                End If
            End Set
        End Property
        ''' <summary>
        ''' Description. Description of the rule.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _description As String
        Public Overridable Property Description As String
            Get
                Return Me._description
            End Get
            Set(value As String)
                If Not value Is Nothing AndAlso Not value.Equals(Me._description) OrElse value Is Nothing AndAlso Not Me._description Is Nothing Then
                    Me._description = value
                    Me.OnPropertyChanged("Description")
                    Me._items = Nothing
                End If
            End Set
        End Property
        ''' <summary>
        ''' Impact. Whether the rule is associated with an assessment of Impact.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _impact As RuleImpact = RuleImpact.None
        Public Overridable Property Impact As RuleImpact
            Get
                Return Me._impact
            End Get
            Set(value As RuleImpact)
                If Not value.Equals(Me._impact) Then
                    Me._impact = value
                    Me.OnPropertyChanged("Impact")
                    Me._items = Nothing
                End If
            End Set
        End Property
        ''' <summary>
        ''' IsOverridable. Whether the rule is overridable (e.g. by a supervisor in the rule GUI).
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _isOverridable As Boolean
        Public Overridable Property IsOverridable As Boolean
            Get
                Return Me._isOverridable
            End Get
            Set(value As Boolean)
                If Not value.Equals(Me._isOverridable) Then
                    Me._isOverridable = value
                    Me.OnPropertyChanged("IsOverridable")
                    Me._items = Nothing
                End If
            End Set
        End Property

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Assigns the fields directly, so no change notifications are raised during construction.
        ''' </summary>
        Public Sub New(parentKey As Integer, name As String, description As String, impact As RuleImpact, isOverridable As Boolean)
            Me._parentKey = parentKey
            Me._name = name
            Me._description = description
            Me._impact = impact
            Me._isOverridable = isOverridable
        End Sub

        ''' <summary>
        ''' Missing keys fall back to Integer.MinValue for the parent key, empty strings for the
        ''' text fields, RuleImpact.None and False, which are the same values used by Empty.
        ''' </summary>
        Public Sub New(dictionary As IDictionary)
            Me._parentKey = MxDataUtility.TryGetValueFromDictionary(dictionary, "ParentKey", Integer.MinValue)
            Me._name = MxDataUtility.TryGetValueFromDictionary(dictionary, "Name", String.Empty)
            Me._description = MxDataUtility.TryGetValueFromDictionary(dictionary, "Description", String.Empty)
            Me._impact = MxDataUtility.TryGetValueFromDictionary(dictionary, "Impact", RuleImpact.None)
            Me._isOverridable = MxDataUtility.TryGetValueFromDictionary(dictionary, "IsOverridable", False)
        End Sub

		''' <summary>
		''' Holds only the five scalar properties; Thresholds is not part of this dictionary.
		''' </summary>
		<Xml.Serialization.XmlIgnore()> _
		Public Overrides ReadOnly Property Items As Dictionary(Of String, Object)
			Get
				If Me._items Is Nothing Then
					Me._items = New Dictionary(Of String, Object)
					Me._items.Add("ParentKey", Me._parentKey)
					Me._items.Add("Name", Me._name)
					Me._items.Add("Description", Me._description)
					Me._items.Add("Impact", Me._impact)
					Me._items.Add("IsOverridable", Me._isOverridable)
				End If
				Return Me._items
			End Get
		End Property

        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private Shared _empty As Rule
        ''' <summary>
        ''' Built once on first access and then shared by every caller, so every caller receives the
        ''' same instance.
        ''' </summary>
        Public Shared ReadOnly Property Empty() As Rule
            Get
                If _empty Is Nothing Then
                    _empty = New Rule
                    With _empty
                        .ParentKey = Integer.MinValue
                        .Name = String.Empty
                        .Description = String.Empty
                        .Impact = RuleImpact.None
                        .IsOverridable = False
                    End With
                End If
                Return _empty
            End Get
        End Property

        ''' <summary>
        ''' Looks up the five scalar properties by reflection in a fixed order;
        ''' ReaderPropertyInformation returns the same list.
        ''' </summary>
        Public Shared Function PropertyInformation() As PropertyInfoCollection
            Dim pic As New PropertyInfoCollection

            'Properties
            Dim type As Type = GetType(Rule)

            pic.Add(type.GetProperty("ParentKey"))
            pic.Add(type.GetProperty("Name"))
            pic.Add(type.GetProperty("Description"))
            pic.Add(type.GetProperty("Impact"))
            pic.Add(type.GetProperty("IsOverridable"))

            Return pic
        End Function

        Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
            Return PropertyInformation()
        End Function

        ''' <summary>
        ''' Identifies a rule within its group by parent key and name, for example ParentKey 12 and
        ''' Name "MaxHours" give "|12|MaxHours"; description, impact and thresholds do not affect
        ''' it.
        ''' </summary>
        Public ReadOnly Property Key() As String
            Get
                Dim sb As New StringBuilder()
                sb.AppendFormat("|{0}", Me.ParentKey)
                sb.AppendFormat("|{0}", Me.Name)

                Return (sb.ToString)
            End Get
        End Property

    End Class
#End Region

#Region "RuleFactory"
    ''' <summary>
    ''' Builds rulesets, rule groups and analysers from the rule configuration section that belongs
    ''' to each rule module.
    ''' </summary>
    Public Class RuleFactory
        ''' <summary>
        ''' Fails with a configuration error when no analyser type is configured, then instantiates
        ''' that type.
        ''' </summary>
        Public Shared Function CreateLabourAnalyser(configElement As RulesetConfigurationElement) As ILabourAnalyser
            If configElement.LabourAnalyserType Is Nothing Then
                Throw New ConfigurationErrorsException("There is no LabourAnalyser type defined.")
            End If

            Return CreateLabourAnalyser(configElement.LabourAnalyserType)
        End Function

        ''' <summary>
        ''' Resolves the name with Type.GetType before instantiating, and this is the path the lazy
        ''' Analyser property takes with the stored AnalyserType.
        ''' </summary>
        Public Shared Function CreateLabourAnalyser(analyserType As String) As ILabourAnalyser
            Return CreateLabourAnalyser(Type.GetType(analyserType))
        End Function

        ''' <summary>
        ''' The configured type needs a public parameterless constructor, and the created object
        ''' must implement ILabourAnalyser.
        ''' </summary>
        Public Shared Function CreateLabourAnalyser(analyserType As Type) As ILabourAnalyser
            Return Activator.CreateInstance(analyserType)
        End Function

        ''' <summary>
        ''' Maps each module to its own section type; a module value that matches no case returns
        ''' Nothing.
        ''' </summary>
        Public Shared Function GetRuleConfigurationSection(ruleModule As RuleModule) As RuleConfigurationSection
            Dim ret As RuleConfigurationSection = Nothing

            Select Case ruleModule
                Case RuleModule.Labour
                    ret = Configuration.ConfigurationHelper.GetSection(Of LabourConfigurationSection)()
                Case RuleModule.Inventory
                    ret = Configuration.ConfigurationHelper.GetSection(Of InventoryConfigurationSection)()
                Case RuleModule.Loyalty
                    ret = Configuration.ConfigurationHelper.GetSection(Of LoyaltyConfigurationSection)()
                Case RuleModule.Cash
                    ret = Configuration.ConfigurationHelper.GetSection(Of CashConfigurationSection)()
            End Select

            Return ret
        End Function

        ''' <summary>
        ''' Requires an ActiveRulesetName in the module's section, then finds that named ruleset and
        ''' builds it; a missing or unknown name raises ConfigurationErrorsException.
        ''' </summary>
        Public Shared Function CreateActiveRuleset(ruleModule As RuleModule) As ILabourRuleset
            Dim configurationSection As RuleConfigurationSection = GetRuleConfigurationSection(ruleModule)

            If String.IsNullOrEmpty(configurationSection.ActiveRulesetName) Then
                Throw New ConfigurationErrorsException("There is no ActiveRuleset defined.")
            End If

            Return CreateRuleset(ruleModule, GetRulesetConfig(ruleModule, configurationSection.ActiveRulesetName))
        End Function

        ''' <summary>
        ''' Applies the same active-ruleset checks as CreateActiveRuleset but only returns the
        ''' configured analyser's full type name.
        ''' </summary>
        Public Shared Function ActiveAnalyserType(ruleModule As RuleModule) As String
            Dim configurationSection As RuleConfigurationSection = GetRuleConfigurationSection(ruleModule)

            If String.IsNullOrEmpty(configurationSection.ActiveRulesetName) Then
                Throw New ConfigurationErrorsException("There is no ActiveRuleset defined.")
            End If

            Return GetRulesetConfig(ruleModule, configurationSection.ActiveRulesetName).LabourAnalyserType.FullName
        End Function

		''' <summary>
		''' Creates the configured ruleset type, then creates one group per configured group element
		''' in order, setting each group's parent before adding it. Name and module are assigned
		''' after the groups; AnalyserType is filled in only when the created object is exactly
		''' LabourRulesetBase, not a subclass of it.
		''' </summary>
		Public Shared Function CreateRuleset(ruleModule As RuleModule, configElement As RulesetConfigurationElement) As ILabourRuleset
			Dim laborRuleset As ILabourRuleset = Nothing

			laborRuleset = Activator.CreateInstance(configElement.RulesetType)
			For Each rg As RuleGroupConfigurationElement In configElement.RuleGroups
				Dim ruleGroup As RuleGroupBase = CreateRuleGroup(rg)
				ruleGroup.Parent = laborRuleset
				laborRuleset.RuleGroups.Add(ruleGroup)
			Next

            laborRuleset.Name = configElement.Name
            laborRuleset.RuleModule = ruleModule
            If laborRuleset.GetType() Is GetType(LabourRulesetBase) Then
                CType(laborRuleset, LabourRulesetBase).AnalyserType = configElement.LabourAnalyserType.FullName
            End If

			Return laborRuleset
		End Function

		''' <summary>
		''' Instantiates the configured group type and copies the configured name, which becomes the
		''' group's key in RuleGroupCollection.
		''' </summary>
		Public Shared Function CreateRuleGroup(rg As RuleGroupConfigurationElement) As RuleGroupBase
			Dim ruleGroup As RuleGroupBase = Activator.CreateInstance(rg.RuleGroupType)
			ruleGroup.Name = rg.Name
			Return ruleGroup
		End Function

		''' <summary>
		''' Returns an empty list when the module has no active ruleset, rather than Nothing.
		''' </summary>
		Public Shared Function GetRuleGroupTypes(ruleModule As RuleModule) As List(Of Type)
			Dim types As List(Of Type) = New List(Of Type)
            Dim rulesetConfig As RulesetConfigurationElement = GetRuleConfigurationSection(ruleModule).ActiveRuleset
			If rulesetConfig IsNot Nothing Then
				For Each rg As RuleGroupConfigurationElement In rulesetConfig.RuleGroups
					types.Add(rg.RuleGroupType)
				Next
			End If

			Return types
		End Function

		''' <summary>
		''' Adds a fresh group for each configured group name the ruleset lacks, matched by name,
		''' and leaves existing groups untouched; a Nothing ruleset or a module with no active
		''' ruleset does nothing.
		''' </summary>
		Public Shared Sub EnsureRulesetContainsAllConfiguredGroups(rs As LabourRulesetBase)
			If rs IsNot Nothing Then
                Dim rulesetConfig As RulesetConfigurationElement = GetRuleConfigurationSection(rs.RuleModule).ActiveRuleset
                If rulesetConfig IsNot Nothing Then
                    For Each rgConfig As RuleGroupConfigurationElement In rulesetConfig.RuleGroups
                        If Not rs.RuleGroups.Contains(rgConfig.Name) Then
                            Dim rg As RuleGroupBase = CreateRuleGroup(rgConfig)
                            rg.Parent = rs
                            rs.RuleGroups.Add(rg)
                        End If
                    Next
                End If
			End If
		End Sub

		''' <summary>
		''' Raises ConfigurationErrorsException naming the ruleset when the section has no entry
		''' with that name.
		''' </summary>
		Private Shared Function GetRulesetConfig(ruleModule As RuleModule, name As String) As RulesetConfigurationElement
			Dim configSection As RuleConfigurationSection = GetRuleConfigurationSection(ruleModule)

			If Not configSection.Rulesets.ContainsName(name) Then
                Throw New System.Configuration.ConfigurationErrorsException(String.Format("The ruleSet named ""{0}"" is not defined.", name))
			End If

			Return configSection.Rulesets.Item(name)
		End Function

        ''' <summary>
        ''' Parses the section's Version text as an integer, so a non-numeric value raises a
        ''' FormatException.
        ''' </summary>
        Public Shared Function LabourVersion(ruleModule As RuleModule) As Integer
            Return Integer.Parse(GetRuleConfigurationSection(ruleModule).Version)
        End Function

    End Class
#End Region

#Region "RuleGroupBase"
    ''' <summary>
    ''' Base for rule groups; identity comes from the concrete group type, not from the group's name
    ''' or contents.
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class RuleGroupBase
        Inherits ValidatableEntityBase

        Implements ILabourRuleGroup

        Private _cacheKey As Integer?

		Public Sub New()
			MyBase.New()
		End Sub

        Public Sub New(parent As ILabourRuleset)
            MyBase.New()
            Me.Parent = parent
        End Sub


        Protected Sub InitFromDictionary(dictionary As IDictionary)
            Me.Name = MxDataUtility.TryGetValueFromDictionary(dictionary, "Name", CStr(Nothing))
            Me.IsOverride = MxDataUtility.TryGetValueFromDictionary(dictionary, "IsOverride", False)
        End Sub

        ''' <summary>
        ''' XmlIgnore keeps XML serialisation from following this back-reference to the ruleset, so
        ''' the owner must set it again after deserialising, as the RuleData setter and the factory
        ''' do.
        ''' </summary>
        Private _parent As ILabourRuleset
        <Xml.Serialization.XmlIgnore()>
        Public Property Parent As ILabourRuleset
            Get
                Return Me._parent
            End Get
            Set(value As ILabourRuleset)
                Me._parent = value
            End Set
        End Property

        Public Property Name As String Implements ILabourRuleGroup.Name

        Public Property IsOverride As Boolean Implements ILabourRuleGroup.IsOverride

        Private _validationDirective As ValidationDirectiveCollection = New ValidationDirectiveCollection()

        Private _rules As RuleCollection
        Public Property Rules As RuleCollection
            Get
                If Me._rules Is Nothing Then
                    Me._rules = New RuleCollection
                End If
                Return Me._rules
            End Get
            Set(value As RuleCollection)
                Me._rules = value
            End Set
        End Property

        ''' <summary>
        ''' Does nothing here; derived groups may override it to add their own default rules.
        ''' </summary>
        Public Overridable Sub AddDefaultPolicy()

        End Sub

        ''' <summary>
        ''' Sum of the character codes of the concrete type's full name, computed once and cached.
        ''' For example, a type named "A.B" gives 65 + 46 + 66 = 177.
        ''' </summary>
        Public ReadOnly Property Key As Integer
            Get
                'Return value for key.
                If Not Me._cacheKey.HasValue Then
                    Me._cacheKey = 0
                    Dim name As String = Me.GetType().FullName
                    For i = 0 To name.Length - 1
                        Me._cacheKey += Asc(name(i))
                    Next
                End If

                Return Me._cacheKey.Value

            End Get
        End Property

        ''' <summary>
        ''' Two Nothing operands are equal. Two groups of the same runtime type are equal whatever
        ''' their names or rules, and groups of different types fall through to the Boolean default,
        ''' False.
        ''' </summary>
        Public Shared Operator =(a As RuleGroupBase, b As RuleGroupBase) As Boolean
            If ReferenceEquals(a, Nothing) Then
                Return ReferenceEquals(b, Nothing)
            ElseIf ReferenceEquals(b, Nothing) Then
                Return False
            ElseIf a.GetType() Is b.GetType() Then
                Return True
            End If

        End Operator

        Public Shared Operator <>(a As RuleGroupBase, b As RuleGroupBase) As Boolean
            Return Not (a = b)
        End Operator

        ''' <summary>
        ''' Equals and GetHashCode both use Key, so equality here also depends only on the concrete
        ''' group type.
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            Return Me.Key
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Return Me.GetHashCode() = obj.GetHashCode()
        End Function

        Public Overrides Function ToString() As String
            Return Me.Key.ToString()
        End Function

    End Class


    ''' <summary>
    ''' Rule groups keyed by group name, so adding a second group with a name already present throws
    ''' ArgumentException.
    ''' </summary>
    <Serializable()> _
    Public Class RuleGroupCollection
        Inherits KeyedCollection(Of String, RuleGroupBase)

        Private _parent As ILabourRuleset

        Protected Overrides Function GetKeyForItem(item As RuleGroupBase) As String
            Return item.Name
        End Function

        ''' <summary>
        ''' Sum of the members' type keys, so it does not depend on group order; groups keyed 177
        ''' and 300 give 477 either way. It feeds LabourRulesetBase.CacheKey.
        ''' </summary>
        Public ReadOnly Property Key As Integer
            Get
                Dim theKey As Integer
                For Each ruleGroup As RuleGroupBase In Me
                    theKey += ruleGroup.Key
                Next
                Return theKey
            End Get
        End Property

		Public Function FindByLevel(level As RulesetLevel) As RuleGroupCollection
            Return Nothing
		End Function

        ''' <summary>
        ''' Returns the first group whose type is exactly the given type, so subclasses do not
        ''' match; returns Nothing when no group matches.
        ''' </summary>
        Public Function FindByType(type As Type) As RuleGroupBase
            For Each rg As RuleGroupBase In Me
				If rg.GetType() Is type Then
					Return rg
				End If
            Next

			Return Nothing
        End Function

        ''' <summary>
        ''' Unlike the Type overload, this one also matches subclasses of T, and it returns the
        ''' first match in collection order.
        ''' </summary>
        Public Function FindByType(Of T As {New, RuleGroupBase})() As T
            For Each rg As RuleGroupBase In Me
                If TypeOf rg Is T Then
                    Return rg
                End If
            Next
            Return Nothing
        End Function

		''' <summary>
		''' Replaces the group stored under key at the same position and carries the old group's
		''' parent over; a missing key throws, and the new group is stored under its own Name, which
		''' may differ from key.
		''' </summary>
		Public Sub UpdateItem(key As String, newValue As RuleGroupBase)
            newValue.Parent = Me.Item(key).Parent
			Dim index As Integer = Me.IndexOf(Me.Item(key))
			Me.Remove(key)
			Me.Insert(index, newValue)
		End Sub
    End Class
#End Region
End Namespace
