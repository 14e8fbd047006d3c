' Declares the controls and private state of a Windows Forms time-clock window, along with its
' Dispose override. The WithEvents control fields let handler methods bind with Handles clauses.
' The class implements DPFP.Capture.EventHandler, so an instance can be registered as the receiver
' of fingerprint reader callbacks. The private fields hold session identifiers, a manager
' override, login and authentication methods, a SignalR hub connection and proxy, a fingerprint
' reader with an identification helper, and the ID of a biometrically authenticated user.
Imports System.Globalization
Imports Microsoft.AspNet.SignalR.Client

Imports Brinofen.BusinessObjects
Imports Brinofen.BusinessObjects.Common
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.CacheManager

Imports MxClient.BusinessObjects

Namespace EasyClock
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UserClock
    Inherits System.Windows.Forms.Form
    Implements DPFP.Capture.EventHandler

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is declared WithEvents, so a method with a Handles clause stays attached
    ''' through the field: assigning a different control to one of these fields moves those handlers
    ''' onto the new control.
    ''' </summary>
    Friend WithEvents PanelUserPass As System.Windows.Forms.Panel
    Friend WithEvents PanelJobCode As System.Windows.Forms.Panel
    Friend WithEvents LabelLoginHelp As System.Windows.Forms.Label
    Friend WithEvents PictureBoxUserImage As System.Windows.Forms.PictureBox
    Friend WithEvents ComboBoxJobCode As System.Windows.Forms.ComboBox
    Friend WithEvents LabelJobCode As System.Windows.Forms.Label
    Friend WithEvents LabelJobHelp As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBoxClockInOut As System.Windows.Forms.GroupBox
    Friend WithEvents lbLine1 As System.Windows.Forms.Label
    Friend WithEvents tabControlMain As System.Windows.Forms.TabControl
    Friend WithEvents tabTimePunch As System.Windows.Forms.TabPage
    Friend WithEvents tabUsers As System.Windows.Forms.TabPage
    Friend WithEvents ButtonEndShift As System.Windows.Forms.Button
    Friend WithEvents ButtonStartShift As System.Windows.Forms.Button
    Friend WithEvents LabelDisplayDetails As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TimerDisplayReset As System.Windows.Forms.Timer
    Friend WithEvents TimerSecond As System.Windows.Forms.Timer
    Friend WithEvents GroupBoxDateTime As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxTime As System.Windows.Forms.TextBox
    Friend WithEvents LabelHeader As System.Windows.Forms.Label
    Friend WithEvents tabHistory As System.Windows.Forms.TabPage
    Friend WithEvents LabelHistoryHelp As System.Windows.Forms.Label
    Friend WithEvents PictureBoxHistory As System.Windows.Forms.PictureBox
    Friend WithEvents ButtonRefreshHistory As System.Windows.Forms.Button
    Friend WithEvents ListViewHistory As System.Windows.Forms.ListView
    Friend WithEvents colUser As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStartShift As System.Windows.Forms.ColumnHeader
    Friend WithEvents colEndShift As System.Windows.Forms.ColumnHeader
    Friend WithEvents colJob As System.Windows.Forms.ColumnHeader
    Friend WithEvents PanelStartEndButtons As System.Windows.Forms.Panel
    Friend WithEvents ComboBoxUserList As System.Windows.Forms.ComboBox
    Friend WithEvents PanelMessages As System.Windows.Forms.Panel
    Friend WithEvents ButtonStartBreak As System.Windows.Forms.Button
    Friend WithEvents ButtonEndBreak As System.Windows.Forms.Button
    Friend WithEvents PanelBreaks As System.Windows.Forms.Panel
    Friend WithEvents TimerEmployeeRefresh As System.Windows.Forms.Timer
    Friend WithEvents PanelJobRole As System.Windows.Forms.Panel
    Friend WithEvents ComboBoxRole As System.Windows.Forms.ComboBox
    Friend WithEvents LabelRole As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents ComboBoxJob As System.Windows.Forms.ComboBox
    Friend WithEvents LabelJob As System.Windows.Forms.Label
    Friend WithEvents PanelEmployeeID As System.Windows.Forms.Panel
    Friend WithEvents ButtonSearch As System.Windows.Forms.Button
    Friend WithEvents TextBoxEmployeeNumber As System.Windows.Forms.TextBox
    Friend WithEvents LabelEmployeeId As System.Windows.Forms.Label
    Friend WithEvents PanelUserLogin As System.Windows.Forms.Panel
    Friend WithEvents LabelUserName As System.Windows.Forms.Label
    Friend WithEvents TextBoxUserName As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxPassword As System.Windows.Forms.TextBox
    Friend WithEvents LabelPassword As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PanelRestPause As System.Windows.Forms.Panel
    Friend WithEvents ButtonRestPause As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TextBoxUserListDescription As System.Windows.Forms.TextBox
    Friend WithEvents PictureBoxUserList As System.Windows.Forms.PictureBox
    Friend WithEvents ButtonRefreshUsers As System.Windows.Forms.Button
    Friend WithEvents ListViewUsers As System.Windows.Forms.ListView
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenuStripUsers As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EnrollFingerprintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimerCheckSignalRConnection As System.Windows.Forms.Timer
    Friend WithEvents tpDiagnostics As System.Windows.Forms.TabPage
    Friend WithEvents pbSignalRState As System.Windows.Forms.PictureBox
    Friend WithEvents gbSignalR As System.Windows.Forms.GroupBox
    Friend WithEvents lblSignalRUrlHeading As System.Windows.Forms.Label
    Friend WithEvents lblSignalRConnectionStatus As System.Windows.Forms.Label
    Friend WithEvents lblSignalRUrl As System.Windows.Forms.Label
    Friend WithEvents lblConnectionStatusHeading As System.Windows.Forms.Label
    Friend WithEvents DeleteFingerprintDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Private _uniqueID As String
    Private _sessionKey As String
    Private _managerOverride As ManagerOverride

    Private _capturedTime As DateTime
    ''' <summary>
    ''' The double leading underscore is part of the name as declared. References must spell it
    ''' exactly, since it is a different identifier from one with a single underscore.
    ''' </summary>
    Private __managerOverrideDetail As String
    Private _entityID As Long
    Private _loginMethod As LoginMethod
    Private _authenticationMethod As AuthenticationMethod
    ''' <summary>
    ''' Because this is a Const, the value 3 is fixed at compile time and shared by every instance.
    ''' It cannot be changed at run time.
    ''' </summary>
    Private Const _displayResetMax As Int32 = 3
    ''' <summary>
    ''' This CodeDetail field stays Nothing until it is assigned. The constant below holds the
    ''' string "NONE" kept beside it.
    ''' </summary>
    Private _comboboxNoneOption As CodeDetail
    Private Const _comboboxNoneOptionValue As String = "NONE"
    ''' <summary>
    ''' RaiseEvent on this event calls every handler attached with AddHandler, or through a Handles
    ''' clause on a WithEvents reference to the form. If no handler is attached, RaiseEvent does
    ''' nothing.
    ''' </summary>
    Public Event TimeClockSyncLocalUsers As TimeClockSyncLocalUsersEventHandler
    Private _posType As String
    Private _useODBC As Boolean
    Private _dateFormat As String
    Private _commitTran As String

    ''' <summary>
    ''' In the SignalR client, a hub proxy is created from its connection with CreateHubProxy before
    ''' Start is called. So _hubProxy belongs to _signalRConnection, and replacing the connection
    ''' means creating a new proxy for it.
    ''' </summary>
    Private _signalRConnection As HubConnection
    Private _hubProxy As IHubProxy
    ''' <summary>
    ''' Because the form implements DPFP.Capture.EventHandler, it can be given to this Capture
    ''' object as the target for its reader events.
    ''' </summary>
    Private _reader As DPFP.Capture.Capture
    Private _identification As IdentificationWrapper
    ''' <summary>
    ''' As a Long field, this starts at 0 until a value is assigned.
    ''' </summary>
    Private _biometricAuthenticatedUserID As Long

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Form disposal still runs if disposing the
        ' component container throws. Without it, the window handle and base resources could be
        ' left undisposed.
        Try
            ' Components are disposed only when disposing is True, meaning the call came from
            ' Dispose rather than from the finalizer, where managed objects may already be gone.
            ' The Nothing check covers a form that never created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Passing disposing through lets the base class apply the same rule to its own managed
            ' and unmanaged cleanup.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
End Namespace
