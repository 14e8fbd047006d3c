Imports MxClient.BusinessObjects
Imports MxClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class NewEntry
    Inherits System.Windows.Forms.Form

    Dim CurrentFocus As Object
    Dim bKeyboardToggle As Boolean
    ''' <summary>
    ''' Shared by the MICROS and PIXELPOINT cases. When a date is formatted with it, MMM gives the
    ''' abbreviated month name of the culture used, not a month number.
    ''' </summary>
    Private Const SybaseDateFormat As String = "yyyy/MMM/dd HH:mm:ss"
    Private sDateFormat As String
    Private sEntityID As String
    Private sEntityName As String
    Private sPOSType As String
    Private bUseODBC As Boolean

    Private sLogoImage As String
    Private sLogoColor As String

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents LabelSite As System.Windows.Forms.Label
    Friend WithEvents ButtonQ As System.Windows.Forms.Button
    Friend WithEvents ButtonW As System.Windows.Forms.Button
    Friend WithEvents ButtonE As System.Windows.Forms.Button
    Friend WithEvents ButtonR As System.Windows.Forms.Button
    Friend WithEvents ButtonT As System.Windows.Forms.Button
    Friend WithEvents ButtonY As System.Windows.Forms.Button
    Friend WithEvents ButtonU As System.Windows.Forms.Button
    Friend WithEvents ButtonI As System.Windows.Forms.Button
    Friend WithEvents ButtonO As System.Windows.Forms.Button
    Friend WithEvents ButtonP As System.Windows.Forms.Button
    Friend WithEvents ButtonA As System.Windows.Forms.Button
    Friend WithEvents LabelLastName As System.Windows.Forms.Label
    Friend WithEvents ButtonS As System.Windows.Forms.Button
    Friend WithEvents ButtonD As System.Windows.Forms.Button
    Friend WithEvents ButtonF As System.Windows.Forms.Button
    Friend WithEvents ButtonG As System.Windows.Forms.Button
    Friend WithEvents ButtonH As System.Windows.Forms.Button
    Friend WithEvents ButtonJ As System.Windows.Forms.Button
    Friend WithEvents ButtonK As System.Windows.Forms.Button
    Friend WithEvents ButtonL As System.Windows.Forms.Button
    Friend WithEvents ButtonZ As System.Windows.Forms.Button
    Friend WithEvents ButtonX As System.Windows.Forms.Button
    Friend WithEvents ButtonC As System.Windows.Forms.Button
    Friend WithEvents ButtonV As System.Windows.Forms.Button
    Friend WithEvents ButtonB As System.Windows.Forms.Button
    Friend WithEvents ButtonN As System.Windows.Forms.Button
    Friend WithEvents ButtonM As System.Windows.Forms.Button
    Friend WithEvents ButtonAt As System.Windows.Forms.Button

    ''' <summary>
    ''' This overload leaves the entity, POS, ODBC, logo and date-format fields at their defaults
    ''' (Nothing or False). Only the other constructor fills them.
    ''' </summary>
    Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(EntityID As String, EntityName As String, POSType As String, UseODBC As Boolean, LogoImage As String, LogoColor As String)

        ' Every field, including sDateFormat, is set before InitializeComponent. Anything that
        ' runs during designer setup therefore already sees these values.
        sEntityID = EntityID
        sEntityName = EntityName
        sPOSType = POSType
        sLogoImage = LogoImage
        sLogoColor = LogoColor
        bUseODBC = UseODBC

        ' Only the exact values "MICROS" and "PIXELPOINT" get the year-first format. Any other POS
        ' type, including Nothing or an empty string, falls to Case Else and gets the day-first
        ' format.
        Select Case sPOSType
            Case "MICROS", "PIXELPOINT"
                sDateFormat = SybaseDateFormat
            Case Else
                sDateFormat = "dd-MMM-yyyy HH:mm:ss"
        End Select

        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is only created when the designer adds non-control components. The check
        ' stops a null dereference when it was never created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
