Imports System.Globalization
Imports System.IO
Imports System.ServiceProcess
Imports System.Threading
Imports Brinofen.Common.LiveLink
Imports Brinofen.LiveLink.Interface
Imports CommandType = Brinofen.Common.LiveLink.WindowsService.LiveLinkServiceCommandType
Imports RENVATEC.Utilities

''' <summary>
''' LiveLink.exe: the MXLIVELINK service that runs the core. Under mono-service (or the Windows
''' service manager) it is a service; started by hand with /console it runs the same start in the
''' console until Ctrl+C or the core's shutdown file.
''' </summary>
Public Class LiveLinkCoreService
    Inherits ServiceBase

    Private Const ConsoleSwitch As String = "/console"
    ' /form:<LiveLinkFormType> opens that enabled window at the start, as AutoShow does.
    Private Const FormSwitch As String = "/form:"

    Private _core As LiveLinkCore
    Private ReadOnly _stopped As New ManualResetEvent(False)
    Private _inConsole As Boolean
    Private _formKeys As String() = {}

    Public Sub New()
        ServiceName = WindowsService.LiveLinkServiceName
    End Sub

    Public Shared Sub Main(ByVal args() As String)
        Dim service As New LiveLinkCoreService()
        If args.Contains(ConsoleSwitch, StringComparer.OrdinalIgnoreCase) Then
            service._inConsole = True
            AddHandler Console.CancelKeyPress, Sub(sender, e)
                                                   e.Cancel = True
                                                   service._stopped.Set()
                                               End Sub
            service.OnStart(args.Where(Function(a) Not a.Equals(ConsoleSwitch, StringComparison.OrdinalIgnoreCase)).ToArray())
            service._stopped.WaitOne()
            service.OnStop()
        Else
            ServiceBase.Run(service)
        End If
    End Sub

    ''' <summary>
    ''' Builds the core (its command line carries the exe at [0], as ParseCommandLine expects),
    ''' registers the data repositories and starts the core on a worker thread.
    ''' </summary>
    Protected Overrides Sub OnStart(ByVal args() As String)
        Dim exe As String = Reflection.Assembly.GetExecutingAssembly().Location
        Brinofen.Data.LiveLink.LiveLinkFactory.RegisterRepositories()
        _formKeys = args.Where(Function(a) a.StartsWith(FormSwitch, StringComparison.OrdinalIgnoreCase)).Select(Function(a) a.Substring(FormSwitch.Length)).ToArray()
        _core = New LiveLinkCore({exe}.Concat(args.Where(Function(a) Not a.StartsWith(FormSwitch, StringComparison.OrdinalIgnoreCase))).ToArray(), Environment.CommandLine, Path.GetFileName(exe) & ".config", AddressOf SetStatus, AddressOf LogStatus)
        AddHandler _core.RestartEvent, AddressOf Core_RestartEvent
        AddHandler _core.ShutdownEvent, Sub() If _inConsole Then _stopped.Set() Else [Stop]()
        ThreadPool.QueueUserWorkItem(AddressOf StartCore)
    End Sub

    Private Sub StartCore(state As Object)
        ' As the core's own delayed start does, initialisation formats dates and numbers as en-AU.
        Thread.CurrentThread.CurrentCulture = RENVATEC.Utilities.General.CreateCulture("en-AU")
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-AU", False)
        Try
            If _core.Initialise() Then
                _core.Start()
                For Each form As ILiveLinkFormConfiguration In FormConfigurationFactory.CreateConfiguration().Values
                    Dim controller = TryCast(form, DORLEZAControllerFormConfiguration)
                    If controller IsNot Nothing AndAlso _core.ImportConfigurationList.ContainsKey(LiveLinkImportType.DORLEZA) Then
                        Dim dorleza = DirectCast(_core.ImportConfigurationList(LiveLinkImportType.DORLEZA), DorlezaConfiguration)
                        controller.ConsumerPOSControl = dorleza.ConsumerPOSControl
                        controller.ConsumerRDSDisplay = dorleza.ConsumerRDSDisplay
                    End If
                    Dim clock = TryCast(form, Brinofen.POS.EasyClock.EasyClockFormConfiguration)
                    If clock IsNot Nothing Then AddHandler clock.SyncLocalUsers, Sub()
                                                                                   _core.SyncLocalUsers()
                                                                                   clock.RefreshUserList()
                                                                               End Sub
                    If form.AutoShow OrElse _formKeys.Contains(form.FormType.ToString(), StringComparer.OrdinalIgnoreCase) Then form.LoadForm(_core.EntityID, _core.EntityName, _core.SessionKey, _core.LiveLinkID)
                Next
            End If
        Catch ex As Exception
            LogStatus("Error", "LiveLink failed to start: " & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Closes the open windows, each on its own thread (Mono closes them across threads unreliably):
    ''' ExitThread ends the window thread's message loop and closes its windows.
    ''' </summary>
    Protected Overrides Sub OnStop()
        _core.Stop()
        For Each window As Form In Application.OpenForms.Cast(Of Form).ToArray()
            window.BeginInvoke(New MethodInvoker(AddressOf Application.ExitThread))
        Next
    End Sub

    ''' <summary>
    ''' The service commands of 043 (ServiceController.ExecuteCommand) that the core answers.
    ''' </summary>
    Protected Overrides Sub OnCustomCommand(ByVal command As Integer)
        LogStatus("Command", CType(command, CommandType).ToString())
        Select Case CType(command, CommandType)
            Case CommandType.ImportData : _core.ForceImport()
            Case CommandType.SendData : _core.SendData()
            Case CommandType.SendSystemInfo : _core.SendSystemInfo()
            Case CommandType.ProcessAwake : _core.ProcessAwake(True)
            Case CommandType.RetrieveMessage : _core.RetrieveMessage()
            Case CommandType.RefreshEntity : _core.RefreshEntityID()
            Case CommandType.RecreateLiveLinkID : _core.RecreateLiveLinkID()
            Case CommandType.ReActivateLiveLink : _core.AutoActivateLiveLink()
            Case CommandType.RefreshConfiguration : _core.RefreshConfiguration()
            Case CommandType.ExpireLease : _core.ExpireLease()
            Case CommandType.SyncLocalUsers : _core.SyncLocalUsers()
        End Select
    End Sub

    ''' <summary>
    ''' The updater service (007) restarts this service on its command 129.
    ''' </summary>
    Private Sub Core_RestartEvent(ByVal sender As Object, ByVal args As EventArgs)
        Try
            Using updater As New ServiceController(WindowsService.LiveLinkServiceUpdaterName)
                updater.ExecuteCommand(CommandType.ServiceRestart)
            End Using
        Catch ex As Exception
            LogStatus("Error", "Restart request to the updater failed: " & ex.Message)
        End Try
    End Sub

    Private Sub SetStatus(ByVal status As String)
        LogStatus("Status", status)
    End Sub

    Private Sub LogStatus(ByVal type As String, ByVal detail As String)
        Console.WriteLine("{0:yyyy-MM-dd HH:mm:ss} {1}: {2}", Date.Now, type, detail)
        MxLogger.LogInformationToTrace("{0}: {1}", type, detail)
    End Sub

End Class
