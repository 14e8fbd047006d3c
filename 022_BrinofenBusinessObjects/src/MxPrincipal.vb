Imports System.Security.Principal

''' <summary>
''' MxPrincipal is an implementation of IPrincipal that we set to the Thread.CurrentPrincipal.
''' It returns an Brinofen.BusinessObjects.MxIdentity when Thread.CurrentPrincipal.Identity is queried and
''' an Brinofen.BusinessObjects.MxProfile object when Thread.CurrentPrincipal.GetProfile() is called.
''' When we set the Thread.CurrentPrincipal in the Authentication class it allows us to follow
''' 'chain of responsibility object oriented design pattern'  principle by making Thread.CurrentPrincipal available for all
''' applications.
''' </summary>
''' <remarks></remarks>
Public Class MxPrincipal
    Implements IPrincipal

    Private _identity As IIdentity
    Private _mxProfile As MxProfile

    ''' <summary>
    ''' Both arguments are stored as given, and Identity and Profile return them unchanged,
    ''' including Nothing.
    ''' </summary>
    Public Sub New(ByVal identity As IIdentity, ByVal mxProfile As MxProfile)
        Me._identity = identity
        Me._mxProfile = mxProfile
    End Sub

    ''' <summary>
    ''' Return our future MxProfile and subsequently into the future our Data Dictionary
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Profile() As MxProfile
        Get
            Return Me._mxProfile
        End Get
    End Property

    Public ReadOnly Property Identity() As System.Security.Principal.IIdentity Implements System.Security.Principal.IPrincipal.Identity
        Get
            Return Me._identity
        End Get
    End Property

    Public Function IsInRole(ByVal role As String) As Boolean Implements System.Security.Principal.IPrincipal.IsInRole
        ' Every role check fails for this principal, so code that authorizes through IsInRole
        ' denies all roles.
        Return False
    End Function
End Class
