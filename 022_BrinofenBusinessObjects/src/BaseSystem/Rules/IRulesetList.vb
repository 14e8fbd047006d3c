Imports Brinofen.Common.Domain
Imports Brinofen.BusinessObjects.Labour

Namespace BaseSystem.Rules
    ''' <summary>
    ''' A rule group carries only a name and whether it is an override.
    ''' </summary>
    Public Interface ILabourRuleGroup
        Property Name() As String
        Property IsOverride() As Boolean
    End Interface

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Defines the interface for a business logic rule set. 
    ''' A rule set validates a target type T, where T is an enterprise class, and returns an enumeration among various levels
    ''' </summary>
    ''' <remarks>
    ''' Service can have more than one concurrent threads whereas
    ''' Each Ruleset is unique to each thread because it uses a 
    ''' sequential processing model.         
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Interface ILabourRuleset

#Region "Properties"
        ''' <summary>
        ''' Ruleset owner level
        ''' </summary>
        ReadOnly Property Level() As RulesetLevel

        ''' <summary>
        ''' Ruleset owner rule Module
        ''' </summary>
        Property RuleModule() As RuleModule

        ''' <summary>
        ''' Ruleset owner Employee
        ''' </summary>
        Property EmployeeId() As Int64?

        ''' <summary>
        ''' Ruleset owner Entity
        ''' </summary>
        Property EntityId() As Int64?

        ''' <summary>
        ''' Ruleset owner Zone
        ''' </summary>
        Property ZoneId() As Integer?

        ''' <summary>
        ''' The LabourRulesetId of the this ruleset object
        ''' </summary>
        Property LabourRulesetId() As Integer?

        ''' <summary>
        ''' The name of this rule set
        ''' </summary> 
        Property Name() As String

        ''' <summary>
        ''' RuleGroups and Analyser are read-only here; implementers supply them, and callers cannot
        ''' replace them through this interface.
        ''' </summary>
        ReadOnly Property RuleGroups As RuleGroupCollection
        ''' <summary>
        ''' ILabourAnalyser is marked non-re-entrant and not thread-safe, which is why each ruleset
        ''' is meant to be used by one thread at a time.
        ''' </summary>
        ReadOnly Property Analyser() As ILabourAnalyser

        ReadOnly Property CacheKey() As String

#End Region

#Region "Methods"

        ''' <summary>
        ''' Validates the subject object given the conditions and the actions (templates) of this rule set. 
        ''' </summary> 
        Function Validate(Of T As Brinofen.Common.Domain.IValidatable)(ByVal subject As T) As Boolean

#End Region

    End Interface

End Namespace
