Imports System.Data.SqlClient
Imports Brinofen.Data

Public NotInheritable Class TimeZoneOffsetService

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The time zone offset of every entity: table TimeZones keyed by EntityID, kept in
    ''' ServiceCache once read.
    ''' </summary>
    Public Shared Function LoadEntityTimeZones(Optional ByVal transaction As SqlTransaction = Nothing) As DataSet
        Dim ds As DataSet = ServiceCache.GetTimeZones()
        If ds Is Nothing Then
            ds = SettingsData.qryRENVATECTimeZoneOffset_ListEntityTimeZones("TimeZones", Nothing, transaction)
            Dim table As DataTable = ds.Tables("TimeZones")
            table.PrimaryKey = New DataColumn() {table.Columns("EntityID")}
            ServiceCache.InsertTimeZones(ds)
        End If
        Return ds
    End Function

End Class
