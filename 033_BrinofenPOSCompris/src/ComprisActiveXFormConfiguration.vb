' Form configuration for the Compris ActiveX form. It is enabled only when both Compris flags are
' set and is never shown automatically. On LoadForm it obtains the shared controller from the
' configured settings and starts that controller's form routine on a thread provided by the base
' class.
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common

Public Class ComprisActiveXFormConfiguration
    Inherits FormConfigurationBase

    ''' <summary>
    ''' Keeps the controller after a load so it stays referenced beyond the local variable in
    ''' LoadForm.
    ''' </summary>
    Private _controllerInstance As ComprisPOSActiveXSingleton

    Public Sub New()
        ' And on Booleans does not short-circuit, so both configuration properties are always
        ' read.
        _enabled = LiveLinkConfiguration.ComprisEnabled And LiveLinkConfiguration.ComprisActiveAvailable
        _autoShow = False
        _formType = LiveLinkFormType.ComprisActiveX
    End Sub

    Public Overrides Sub LoadForm(ByVal entityID As Long, ByVal entity As String, ByVal sessionKey As String, ByVal identity As String)
        ' Every setting is passed on each call. If the factory returns Nothing, no form thread is
        ' started.
        Dim controllerInstance As ComprisPOSActiveXSingleton = ComprisPOSActiveXSingleton.GetInstance(LiveLinkConfiguration.ComprisActiveMeKeySOD, LiveLinkConfiguration.ComprisActiveMeKeyEOD, _
                                                                        LiveLinkConfiguration.ComprisActiveAccessCode, _
                                                                        LiveLinkConfiguration.ComprisActiveScriptPreSOD, _
                                                                        LiveLinkConfiguration.ComprisActiveScriptPostSOD, _
                                                                        LiveLinkConfiguration.ComprisActiveScriptPreEOD, _
                                                                        LiveLinkConfiguration.ComprisActiveScriptPostEOD, _
                                                                        LiveLinkConfiguration.ComprisActiveRegisterCount, _
                                                                        LiveLinkConfiguration.LogoImage, _
                                                                        LiveLinkConfiguration.LogoColor)

        If controllerInstance IsNot Nothing Then
            Try
                _controllerInstance = controllerInstance
                ' The field is set before the thread starts. A failure to start is logged as a
                ' warning and not rethrown, so LoadForm still returns normally.
                MyBase.StartFormThread(AddressOf controllerInstance.RunComprisPOSActiveXForm)
            Catch ex As Exception
                LogEvent("Error creating new thread for ComprisPOSActiveX." & vbCrLf & vbCrLf & "Error: " & ex.Message, EventLogEntryType.Warning)
            End Try
        End If

    End Sub


End Class
