Imports Brinofen.BusinessObjects
Imports RENVATEC.Utilities

Namespace Global.Brinofen.Data

''' <summary>
''' Installs the back-office (MxClient) database objects that this assembly holds as embedded .sql
''' scripts, through Brinofen.Common's DbInstaller, which records the installed version.
''' </summary>
Public NotInheritable Class DbInstaller

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Runs the scripts unless this version is already installed.
    ''' </summary>
    Public Shared Sub VersionCheckInstall(ByVal connectionString As String, ByVal application As MxClientApplication)
        Dim result As String = Nothing
        Dim logMessages As List(Of String) = Nothing
        Common.Data.DbInstaller.VersionCheckInstall(GetType(DbInstaller).Assembly, connectionString, result, logMessages)
        For Each message As String In logMessages
            MxLogger.LogInformationToTrace("{0}: {1}", application, message)
        Next
    End Sub

    ''' <summary>
    ''' Runs the scripts even when this version is recorded as installed.
    ''' </summary>
    Public Shared Sub Install(ByVal connectionString As String, ByVal application As MxClientApplication)
        Using connection As New SqlClient.SqlConnection(connectionString)
            connection.Open()
            Using command As New SqlClient.SqlCommand("IF OBJECT_ID(N'dbo.tbDbInstallerVersion', N'U') IS NOT NULL DELETE FROM dbo.tbDbInstallerVersion WHERE AssemblyName = @AssemblyName", connection)
                command.Parameters.AddWithValue("@AssemblyName", GetType(DbInstaller).Assembly.GetName().Name)
                command.ExecuteNonQuery()
            End Using
        End Using
        VersionCheckInstall(connectionString, application)
    End Sub

End Class

End Namespace
