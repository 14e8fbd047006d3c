Imports System.IO
Imports Brinofen.Configuration

''' <summary>
''' Gives a test the appSettings it names in the running program's .config (under the xunit runner:
''' this test assembly's own .config), and puts the file back afterwards.
''' </summary>
Public Class RunningConfig
    Implements IDisposable

    Private Shared ReadOnly ConfigFile As String = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile
    Private ReadOnly _original As String = If(File.Exists(ConfigFile), File.ReadAllText(ConfigFile), Nothing)

    Public Sub New(ParamArray settings As String())
        Dim keys As New Text.StringBuilder()
        For i As Integer = 0 To settings.Length - 1 Step 2
            keys.AppendFormat("<add key=""{0}"" value=""{1}"" />", settings(i), Security.SecurityElement.Escape(settings(i + 1)))
        Next
        File.WriteAllText(ConfigFile, "<?xml version=""1.0"" encoding=""utf-8""?><configuration><appSettings>" & keys.ToString() & "</appSettings></configuration>")
        MxAppSettingsBase.Refresh()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _original Is Nothing Then File.Delete(ConfigFile) Else File.WriteAllText(ConfigFile, _original)
        MxAppSettingsBase.Refresh()
    End Sub
End Class
