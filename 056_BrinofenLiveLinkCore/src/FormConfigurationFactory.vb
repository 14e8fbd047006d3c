' Builds a dictionary of enabled window configurations keyed by form type, and defines the window
' configuration for the DORLEZA controller. CreateConfiguration creates each configuration object
' and passes it to AddConfiguration, which keeps it only when it is non-null and reports Enabled.
' The DORLEZA configuration receives two consumer objects through write-only properties, and
' LoadForm passes them into the controller it builds, so they must be set before LoadForm runs.
' LoadForm then hands RunDORLEZAController to StartFormThread. That thread takes a single-instance
' mutex, runs the controller form, and finally disposes the controller and releases the mutex.
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.EasyClock
Imports Brinofen.POS.Common
Imports Brinofen.POS.Compris
Imports Brinofen.POS.ZKSoftware
Imports Brinofen.DORLEZA
Imports System.Diagnostics
Imports System.Threading

Public Class FormConfigurationFactory

  ''' <summary>
  ''' Every call creates fresh configuration objects, whose constructors read their flags at that
  ''' moment, so a type disabled in configuration is simply missing from the result. For example,
  ''' with DorlezaEnabled False the DORLEZAController key is absent.
  ''' </summary>
  Public Shared Function CreateConfiguration() As Dictionary(Of LiveLinkFormType, ILiveLinkFormConfiguration)
    Dim formConfigurationList As New Dictionary(Of LiveLinkFormType, ILiveLinkFormConfiguration)

    AddConfiguration(LiveLinkFormType.EasyClock, New EasyClockFormConfiguration, formConfigurationList)
    AddConfiguration(LiveLinkFormType.ComprisActiveX, New ComprisActiveXFormConfiguration, formConfigurationList)
    AddConfiguration(LiveLinkFormType.DORLEZAController, New DORLEZAControllerFormConfiguration, formConfigurationList)
    AddConfiguration(LiveLinkFormType.ZKFingerprintUsers, New ZKFormConfiguration, formConfigurationList)

    Return formConfigurationList
  End Function

  ''' <summary>
  ''' Dictionary.Add throws on a duplicate key, so each form type may be registered only once in
  ''' CreateConfiguration.
  ''' </summary>
  Private Shared Sub AddConfiguration(formType As LiveLinkFormType, formConfiguration As ILiveLinkFormConfiguration, _
                                      formConfigurationList As Dictionary(Of LiveLinkFormType, ILiveLinkFormConfiguration))
    If (formConfiguration IsNot Nothing) Then
      If (formConfiguration.Enabled) Then
        formConfigurationList.Add(formType, formConfiguration)
      End If
    End If
  End Sub

End Class

''' <summary>
''' Window configuration for the DORLEZA controller. _autoShow is False, so it is never shown
''' automatically.
''' </summary>
Public Class DORLEZAControllerFormConfiguration
  Inherits FormConfigurationBase

  ''' <summary>
  ''' Created by LoadForm and cleared by RunDORLEZAController once the form closes.
  ''' </summary>
  Private _dorlezaController As DORLEZAController
  Private _consumerPOSControl As DORLEZA.Consumer.POSControlResponse
  Private _consumerRDSDisplay As DORLEZA.Consumer.POSControlResponse

  ''' <summary>
  ''' Stays Nothing unless assigned before LoadForm, and in that case Nothing is passed to the
  ''' controller.
  ''' </summary>
  Public WriteOnly Property ConsumerPOSControl As DORLEZA.Consumer.POSControlResponse
    Set(ByVal value As DORLEZA.Consumer.POSControlResponse)
      _consumerPOSControl = value
    End Set
  End Property
  Public WriteOnly Property ConsumerRDSDisplay As DORLEZA.Consumer.POSControlResponse
    Set(ByVal value As DORLEZA.Consumer.POSControlResponse)
      _consumerRDSDisplay = value
    End Set
  End Property

  Public Sub New()
    _enabled = LiveLinkConfiguration.DorlezaEnabled
    _autoShow = False
    _formType = LiveLinkFormType.DORLEZAController
  End Sub

  Public Overrides Sub LoadForm(entityID As Long, entity As String, sessionKey As String, identity As String)
    Try

      modLiveLink.LogEvent(EventLogEntryType.Information, "Loading DORLEZA Controller")
      ' The controller is built on the calling thread, but its message loop runs on the thread
      ' started below.
      _dorlezaController = New DORLEZAController(_consumerPOSControl, _consumerRDSDisplay, _
                                         LiveLinkConfiguration.DorlezaDMCServerPort, LiveLinkConfiguration.AccessCode, _
                                         LiveLinkConfiguration.AccessCodeCaseSensitive, LiveLinkConfiguration.DorlezaDayOpenTimeout, _
                                         LiveLinkConfiguration.DorlezaDayCloseTimeout, LiveLinkConfiguration.DorlezaEmployeeUpdateTimeout)
      ' RunDORLEZAController blocks in Application.Run until the controller form closes.
      StartFormThread(AddressOf RunDORLEZAController)
    Catch ex As Exception
      modLiveLink.LogEvent(EventLogEntryType.Error, "Exception occurred creating DORLEZA controller application. Exception: {0}", ex.ToString())
    End Try
  End Sub

  Private Sub RunDORLEZAController()
    Dim hasLock As Boolean = False
    Dim OneInstanceMutex As Threading.Mutex
    ' Local copy, so the Finally block disposes exactly the instance this thread ran, even if
    ' LoadForm has since stored a newer one.
    Dim controller As DORLEZAController = _dorlezaController
    Try
      ' hasLock is set ByRef. When another instance already holds the mutex, the form is not run
      ' and only a warning is logged, but the controller is still disposed below.
      OneInstanceMutex = DORLEZAController.GetMutexLock(hasLock)
      If (hasLock) Then
        If (OneInstanceMutex IsNot Nothing) Then
          System.Windows.Forms.Application.Run(controller)
          modLiveLink.LogEvent(EventLogEntryType.Information, "DORLEZA Controller closed")
        End If
      Else
        modLiveLink.LogEvent(EventLogEntryType.Warning, "DORLEZA Controller is already open")
      End If
    Catch ex As Exception
      modLiveLink.LogEvent(EventLogEntryType.Error, "Exception occurred in DORLEZA Controller applciation. Exception: {0}", ex.ToString())
    Finally
      If (controller IsNot Nothing) Then
        controller.Dispose()
      End If
      ' The field is cleared only while it still points at this instance, so a controller created
      ' by a later LoadForm is not lost.
      If (_dorlezaController Is controller) Then
        _dorlezaController = Nothing
      End If
      ' Runs after disposal on every path, with hasLock telling it whether this thread took
      ' ownership.
      DORLEZAController.ReleaseMutexLock(hasLock, OneInstanceMutex)
    End Try
  End Sub

End Class
