Imports System.Data.SqlClient
Imports Brinofen.BusinessObjects
Imports Brinofen.Data

''' <summary>
''' The system settings row, replaced as a whole from offline settings.
''' </summary>
Public NotInheritable Class SystemService

    Private Sub New()
    End Sub

    Public Shared Function DeleteAll(ByVal transaction As SqlTransaction) As Integer
        Return SettingsData.qryRENVATECSystem_DeleteAll(transaction)
    End Function

    Public Shared Function Insert(ByVal system As MxSystem, ByVal transaction As SqlTransaction) As Integer
        Return SettingsData.qryRENVATECSystem_Insert(system, transaction)
    End Function

End Class
