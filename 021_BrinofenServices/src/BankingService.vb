Imports Brinofen.BusinessObjects
Imports Brinofen.Data

Public NotInheritable Class BankingService

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The entity's banking settings; the defaults when it has none.
    ''' </summary>
    Public Shared Function BankingSettings_ListByEntityID(ByVal entityID As Long) As BankingSettings
        Using reader As IDataReader = SettingsData.qryRENVATECBankingSettings_ListByEntityID_Reader(entityID)
            Return If(reader.Read(), New BankingSettings(reader, False), New BankingSettings())
        End Using
    End Function

End Class
