Imports Brinofen.BusinessObjects
Imports Brinofen.Data

Public NotInheritable Class CashupSettingsService

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The entity's cash-up settings, or Nothing when it has none.
    ''' </summary>
    Public Shared Function GetByEntityID(ByVal entityID As Long) As CashUpSettings
        Using reader As IDataReader = SettingsData.qryRENVATECCashUpSettings_GetByEntityID_Reader(entityID)
            Return If(reader.Read(), New CashUpSettings(reader, False), Nothing)
        End Using
    End Function

    ''' <summary>
    ''' True when the deposit's entity lets the POS id stand as the register number and the
    ''' deposit is for a POS register (a register number above 0).
    ''' </summary>
    Public Shared Function CheckAllowPosIDAsRegisterNumberAndIsPollPosRegister(ByVal deposit As TransactionCashDeposit) As Boolean
        Dim settings As CashUpSettings = GetByEntityID(deposit.EntityID)
        Return settings IsNot Nothing AndAlso settings.AllowPosIDAsRegisterNumber AndAlso deposit.RegisterNumber > 0
    End Function

End Class
