Namespace BaseSystem.Rules
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Enumerates the possible levels of rulesets
    ''' </summary>
    ''' <remarks>
    ''' Ordered in hierarchy
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Enum RulesetLevel
        Employee ' 0 is default integer value 
        Entity
        Zone
        ''' <summary>
        ''' Global is 3; a new level goes after it so stored integers keep their meaning.
        ''' </summary>
        [Global]
        ' WARNING: MUST NOT OVERWRITE INTEGER VALUES, If missing enum use new value...
    End Enum
End Namespace
