Imports System.Threading

''' <summary>
''' Base for launchable forms. Nothing here assigns _formType, _enabled or _autoShow, so they
''' stay at EasyClock and False unless a subclass sets them.
''' </summary>
Public MustInherit Class FormConfigurationBase
    Implements ILiveLinkFormConfiguration

    ''' <summary>Form type </summary>
    Protected _formType As LiveLinkFormType
    ''' <summary>Form Enabled flag </summary>
    Protected _enabled As Boolean
    ''' <summary>Show Automatically on app start flag </summary>
    Protected _autoShow As Boolean
    ''' <summary>
    ''' Starts False and is only changed through AutoShowComplete by callers.
    ''' </summary>
    Protected _autoShowComplete As Boolean = False
    ''' <summary>Form thread </summary>
    Protected _formThread As Thread


    ''' <summary>Autoshow complete flag </summary>
    Public Property AutoShowComplete As Boolean Implements ILiveLinkFormConfiguration.AutoShowComplete
        Get
            Return _autoShowComplete
        End Get
        Set(value As Boolean)
            _autoShowComplete = value
        End Set
    End Property

    Public ReadOnly Property AutoShow As Boolean Implements ILiveLinkFormConfiguration.AutoShow
        Get
            Return _autoShow
        End Get
    End Property
    ''' <summary>Flag whether this form is enabled </summary>
    Public ReadOnly Property Enabled As Boolean Implements ILiveLinkFormConfiguration.Enabled
        Get
            Return _enabled
        End Get
    End Property
    ''' <summary>Form type </summary>
    Public ReadOnly Property FormType As LiveLinkFormType Implements ILiveLinkFormConfiguration.FormType
        Get
            Return _formType
        End Get
    End Property

    ''' <summary>Form thread </summary>
    Public Property FormThread As Thread Implements ILiveLinkFormConfiguration.FormThread
        Get
            Return _formThread
        End Get
        Set(value As Thread)
            _formThread = value
        End Set
    End Property

    ''' <summary>
    ''' A Nothing delegate is ignored, and FormThread stays unchanged. Each call replaces the
    ''' _formThread reference without stopping a thread started earlier.
    ''' </summary>
    Protected Sub StartFormThread(threadStarter As ThreadStart)

        If Not (threadStarter Is Nothing) Then
            _formThread = New Thread(threadStarter)
            ' The apartment state must be set before Start, because SetApartmentState throws
            ' once the thread is running. STA is what WinForms and ActiveX controls need.
            _formThread.SetApartmentState(ApartmentState.STA)
            ' A background thread: a window's loop left waiting (its end taken by a dialog's loop at
            ' the stop) does not keep the process alive.
            _formThread.IsBackground = True
            ' The thread takes the enum member name, e.g. "EasyClock", not the EnumClassName
            ' text.
            _formThread.Name = _formType.ToString()
            _formThread.Start()
        End If

    End Sub

    ''' <summary>
    ''' entityID is Long here, while the import Start, Stop and KeepAlive take Integer.
    ''' </summary>
    Public MustOverride Sub LoadForm(entityID As Long, entity As String, sessionKey As String, identity As String) Implements ILiveLinkFormConfiguration.LoadForm

End Class
