' Hosts a TimeClock form behind IEasyClock and allows only one host object at a time. GetInstance
' stores the settings, and Show later passes them to a new TimeClock and runs it with
' Application.Run. The form's user-sync event is raised again to IEasyClock listeners.
' ReloadUserList calls into the running form from other threads. Closing the form releases the
' instance so that GetInstance can build a new one.
Imports Brinofen.POS.Common

Public Class TimeClockSingleton
    Implements IEasyClock


    Private WithEvents MyTimeClock As TimeClock
    ''' <summary>
    ''' Holds the single live instance; it is Nothing before the first GetInstance and after
    ''' ReleaseInstance.
    ''' </summary>
    Private Shared WithEvents MyInstance As TimeClockSingleton

    Private _uniqueID As String
    Private _sessionKey As String
    Private _entityID As String
    Private _entityName As String
    Private _useODBC As Boolean
    Private _loginTimeWindow As Integer
    Private _allowBreaks As Boolean
    Private _allowNewEmployees As Boolean
    ''' <summary>
    ''' Defaults to True and is copied onto the form only inside Show, so a change made after Show
    ''' does not reach the form.
    ''' </summary>
    Private _allowClose As Boolean = True
    Private _logoImage As String
    Private _logoColor As String
    Private _posType As String
    Public Event TimeClockSyncLocalUsers() Implements IEasyClock.TimeClockSyncLocalUsers

    Private Sub New()

    End Sub

    Private Sub New(ByVal UniqueID As String, ByVal SessionKey As String, ByVal EntityID As String, _
                    ByVal EntityName As String, ByVal POSType As String, ByVal UseODBC As String, _
                    ByVal LoginTimeWindow As Integer, ByVal AllowBreaks As Boolean, _
                    ByVal AllowNewEmployees As Boolean, LogoImage As String, LogoColor As String)
        _uniqueID = UniqueID
        _sessionKey = SessionKey
        _entityID = EntityID
        _entityName = EntityName
        ' CBool accepts "True"/"False" or numeric text ("0" gives False, "1" gives True); any
        ' other text throws. Show turns it back into "True"/"False" with CStr.
        _useODBC = CBool(UseODBC)
        _loginTimeWindow = LoginTimeWindow
        _allowBreaks = AllowBreaks
        _allowNewEmployees = AllowNewEmployees
        _logoImage = LogoImage
        _logoColor = LogoColor
        _posType = POSType

    End Sub


    Public Shared Function GetInstance(ByVal UniqueID As String, _
              ByVal SessionKey As String, _
              ByVal EntityID As String, _
              ByVal EntityName As String, _
              ByVal POSType As String, _
              ByVal UseODBC As String, _
              ByVal LoginTimeWindow As Integer, _
              ByVal AllowBreaks As Boolean, _
              ByVal AllowNewEmployees As Boolean, _
              LogoImage As String, _
              LogoColor As String) As TimeClockSingleton
        If MyInstance Is Nothing Then
            MyInstance = New TimeClockSingleton(UniqueID, SessionKey, EntityID, EntityName, POSType, UseODBC, LoginTimeWindow, AllowBreaks, AllowNewEmployees, LogoImage, LogoColor)
            Return MyInstance
        Else
            ' While an instance exists, a second caller gets Nothing, not the existing instance.
            Return Nothing
        End If
    End Function

    Public Property AllowClose As Boolean Implements IEasyClock.AllowClose
        Get
            Return _allowClose
        End Get
        Set(value As Boolean)
            _allowClose = value
        End Set
    End Property


    Private Sub RaiseTimeClockSyncLocalUsers() Handles MyTimeClock.TimeClockSyncLocalUsers
        RaiseEvent TimeClockSyncLocalUsers()
    End Sub


    Public Function ReloadUserList() As Boolean Implements IEasyClock.ReloadUserList
        Dim result As Boolean = True

        Try
            If MyTimeClock IsNot Nothing Then
                ' Invoke runs the reload on the thread that owns the form and waits for it to
                ' finish.
                MyTimeClock.Invoke(New TimeClock.ReloadFormUserList(AddressOf MyTimeClock.ReloadUserList))

            Else
                ' The form has not been created yet because Show has not run.
                result = False
            End If
        Catch ex As Exception
            LogEvent("Exception: ReloadUserList - " & ex.Message, EventLogEntryType.Error, 0)
            result = False
        End Try

        Return result
    End Function


    Public Shared Sub ReleaseInstance()

        MyInstance = Nothing

    End Sub

    Public Sub Show() Implements IEasyClock.Show
        MyTimeClock = New TimeClock(_uniqueID, _sessionKey, _entityID, _entityName, _posType, CStr(_useODBC), _loginTimeWindow, _allowBreaks, _allowNewEmployees, _logoImage, _logoColor)
        MyTimeClock.AllowClose = _allowClose

        ' Blocks here, running the form's message loop, until the form closes.
        Application.Run(MyTimeClock)


        ' Clears the singleton once the form has closed, so the next GetInstance builds a fresh
        ' instance.
        ReleaseInstance()

    End Sub

End Class
