Imports Brinofen.BusinessObjects
Imports Brinofen.Data

Public NotInheritable Class MXDayRulesService

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The entity's trading day rule. An entity with none gets a new, empty rule (IsNew).
    ''' </summary>
    Public Shared Function GetRuleByEntityID(ByVal entityID As Long) As MxDayRule
        Using reader As IDataReader = SettingsData.qryMMSMXDayRules_GetByEntityID_Reader(entityID)
            If reader.Read() Then Return New MxDayRule(reader, False)
        End Using
        Dim rule As New MxDayRule()
        rule.EntityID = entityID
        rule.IsNew = True
        Return rule
    End Function

End Class
