Imports Brinofen.BusinessObjects
Imports Brinofen.Data

Public NotInheritable Class CurrencyService

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The currency of the entity, or Nothing when it has none.
    ''' </summary>
    Public Shared Function GetByEntity(ByVal entityID As Long) As CurrencyInfo
        Using reader As IDataReader = SettingsData.qryRENVATECCurrency_GetByEntityID_Reader(entityID)
            Return If(reader.Read(), New CurrencyInfo(reader, False), Nothing)
        End Using
    End Function

End Class
