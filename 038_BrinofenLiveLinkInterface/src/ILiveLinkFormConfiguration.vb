''' <summary>
''' Contract for forms launched from the client. FormThread is read-write, and
''' FormConfigurationBase overwrites it on every StartFormThread.
''' </summary>
Public Interface ILiveLinkFormConfiguration

    ''' <summary>Form type </summary>
    ReadOnly Property FormType As LiveLinkFormType
    ''' <summary>Flag whether this form is enabled </summary>
    ReadOnly Property Enabled As Boolean
    ''' <summary>Show on startup </summary>
    ReadOnly Property AutoShow As Boolean
    ''' <summary>Flag whether auto show has completed </summary>
    Property AutoShowComplete As Boolean
    ''' <summary>Form thread </summary>
    Property FormThread As Threading.Thread
    ''' <summary>Display the form </summary>
    Sub LoadForm(entityID As Long, entity As String, sessionKey As String, identity As String)


End Interface
