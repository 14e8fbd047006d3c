Imports System.Data.SqlClient
Imports Brinofen.BusinessObjects
Imports Brinofen.Data
Imports RENVATEC.Utilities
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling

''' <summary>
''' Runs the client database install for an application, either through DbInstaller's version-check
''' path or directly, each with two overloads: one takes a connection string, the other builds a
''' SqlConnection only to read its string and forward it. MxException failures go to the handler
''' under "Service Policy" and are rethrown only when it returns True; other exceptions propagate
''' unchanged.
''' </summary>
Public Module DatabaseIntallerService
    Public Sub InstallMxClientDatabaseIfNotAlreadyInstalled(ByVal application As MxClientApplication)
        ' Only the connection string is used; the connection is not opened here.
        Dim sqlConnection As SqlConnection = DataUtility.CreateSqlConnection()
        InstallMxClientDatabaseIfNotAlreadyInstalled(application, sqlConnection.ConnectionString)
    End Sub

    Public Sub InstallMxClientDatabaseIfNotAlreadyInstalled(ByVal application As MxClientApplication, ByVal connectionString As String)
        Try
            DbInstaller.VersionCheckInstall(connectionString, application)
        Catch ex As MxException
            ' A bare Throw rethrows with the original stack trace; if the handler returns False,
            ' the method returns normally.
            If MxClientExceptionHandler.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
    End Sub

    Public Sub InstallMxClientDatabase(ByVal application As MxClientApplication)
        Dim sqlConnection As SqlConnection = DataUtility.CreateSqlConnection()
        InstallMxClientDatabase(application, sqlConnection.ConnectionString)
    End Sub

    Public Sub InstallMxClientDatabase(ByVal application As MxClientApplication, ByVal connectionString As String)
        Try
            ' This code runs no version check before calling Install.
            DbInstaller.Install(connectionString, application)
        Catch ex As MxException
            ' Same rule as above: a False result from the handler hides the failure.
            If MxClientExceptionHandler.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
    End Sub
End Module
