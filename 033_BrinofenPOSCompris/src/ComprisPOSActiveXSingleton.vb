' Keeps one shared set of start-of-day and end-of-day settings and uses it to run a
' ComprisPOSActiveX form. GetInstance fills the shared slot only when it is empty.
' RunComprisPOSActiveXForm runs the form's message loop with the stored values, then empties the
' slot so that a new instance can be made.
Imports Brinofen.POS.Common

Public Class ComprisPOSActiveXSingleton

    ' Create singleton instance
    Private Shared MyInstance As ComprisPOSActiveXSingleton
    ' Variables related to object creation
    Private AccessCode As String
    Private LogoImage As String
    Private LogoColor As String
    Private MeKeySOD As Integer
    Private MeKeyEOD As Integer
    Private ScriptPreSOD As String
    Private ScriptPostSOD As String
    Private ScriptPreEOD As String
    Private ScriptPostEOD As String
    Private RegisterCount As Integer
    Private Sub New()

    End Sub
    Private Sub New(ByVal MeKeySOD As Integer, ByVal MeKeyEOD As Integer, ByVal AccessCode As String, ByVal ScriptPreSOD As String, ByVal ScriptPostSOD As String, ByVal ScriptPreEOD As String, ByVal ScriptPostEOD As String, ByVal RegisterCount As Integer, ByVal LogoImage As String, ByVal LogoColor As String)
        Me.MeKeySOD = MeKeySOD
        Me.MeKeyEOD = MeKeyEOD
        Me.AccessCode = AccessCode
        Me.RegisterCount = RegisterCount
        Me.LogoImage = LogoImage
        Me.LogoColor = LogoColor
        Me.ScriptPreSOD = ScriptPreSOD
        Me.ScriptPostSOD = ScriptPostSOD
        Me.ScriptPreEOD = ScriptPreEOD
        Me.ScriptPostEOD = ScriptPostEOD
    End Sub
    ''' <summary>
    ''' When an instance already exists, this returns Nothing rather than that instance, and the new
    ''' arguments are dropped; for example, a second call made before ReleaseInstance gets Nothing.
    ''' </summary>
    Public Overloads Shared Function GetInstance(ByVal MeKeySOD As Integer, ByVal MeKeyEOD As Integer, ByVal AccessCode As String, ByVal ScriptPreSOD As String, ByVal ScriptPostSOD As String, ByVal ScriptPreEOD As String, ByVal ScriptPostEOD As String, ByVal RegisterCount As Integer, ByVal LogoImage As String, ByVal LogoColor As String) As ComprisPOSActiveXSingleton
        If MyInstance Is Nothing Then
            MyInstance = New ComprisPOSActiveXSingleton(MeKeySOD, MeKeyEOD, AccessCode, ScriptPreSOD, ScriptPostSOD,
                                                        ScriptPreEOD, ScriptPostEOD, RegisterCount, LogoImage, LogoColor)
            Return MyInstance
        Else
            Return Nothing
        End If
    End Function
    Public Shared Sub ReleaseInstance()
        MyInstance = Nothing
    End Sub
    Public Sub RunComprisPOSActiveXForm()
        ' Application.Run blocks until the form closes.
        Windows.Forms.Application.Run(New ComprisPOSActiveX(Me.MeKeySOD, Me.MeKeyEOD, Me.AccessCode, Me.ScriptPreSOD, Me.ScriptPostSOD,
                                                            Me.ScriptPreEOD, Me.ScriptPostEOD, Me.RegisterCount, Me.LogoImage, Me.LogoColor))
        ' Runs only after the loop ends, so the slot stays taken while the form is open.
        ReleaseInstance()
    End Sub


End Class
