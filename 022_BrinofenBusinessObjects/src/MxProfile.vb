' Wraps an ASP.NET ProfileBase and forwards nearly every member to it, adding typed BusinessUser
' and Contact properties that read and write the wrapped profile's "BusinessUser" and
' "ExternalUser" entries. The shared Current and CurrentExternal properties find the active
' profile in two steps. First they try the HTTP request's profile, used only when a request
' exists, the profile property is configured and the stored user has a nonzero ID. Otherwise they
' use the Profile held by an MxPrincipal on Thread.CurrentPrincipal. CurrentUser,
' CurrentExternalUser and CurrentOrSystemUser build on those lookups to give the requesting user,
' Nothing, or the system user.
Imports System.Web
Imports System.Web.Profile

''' <summary>Our replacement for the .NET ProfileBase class</summary>
Public Class MxProfile

    ''' <summary>
    ''' Every instance member reads and writes through this wrapped profile; only the constructors
    ''' assign it.
    ''' </summary>
    Private _profileBase As ProfileBase

    ''' <summary>Default constructor</summary>
    Public Sub New()
        ' Creates a fresh ProfileBase of its own instead of taking the request's profile.
        _profileBase = New ProfileBase
    End Sub

    ''' <summary>Constructs against an existing ProfileBase object</summary>
    Public Sub New(ByVal profileBase As ProfileBase)
        _profileBase = profileBase
    End Sub

    ''' <summary>The business user of this profile</summary>
    Public Overridable Property BusinessUser() As BusinessUser
        Get
            ' DirectCast passes a stored Nothing through unchanged but throws InvalidCastException
            ' if the stored value is some other type.
            Return DirectCast(GetPropertyValue("BusinessUser"), BusinessUser)
        End Get
        Set(ByVal value As BusinessUser)
            SetPropertyValue("BusinessUser", value)
        End Set
    End Property

    ''' <summary>The current MxProfile</summary>
    ''' <remarks>First, try and return the normal WebProfile. Then, try for the thread principal</remarks>
    Public Shared ReadOnly Property Current() As MxProfile
        Get
            ' ProfileBase.Properties is the shared profile schema; its indexer gives Nothing for a
            ' name that isn't defined, so sites without a "BusinessUser" profile property skip
            ' straight to the thread principal.
            If HttpContext.Current IsNot Nothing AndAlso System.Web.Profile.ProfileBase.Properties("BusinessUser") IsNot Nothing Then
                Dim webProfile As New MxProfile(HttpContext.Current.Profile)
                ' A web profile whose user has UserID 0 counts as no signed-in user, so control
                ' falls through to the thread principal rather than returning it.
                If webProfile.BusinessUser.UserID <> 0 Then

                Return webProfile
                End If
            End If

            ' TryCast gives Nothing for any principal that isn't an MxPrincipal, which leads to
            ' the final Return Nothing.
            Dim principal As MxPrincipal = TryCast(System.Threading.Thread.CurrentPrincipal, MxPrincipal)

            If principal IsNot Nothing Then
                ' Unlike the web branch, the principal's profile is returned without checking its
                ' UserID.
                Return principal.Profile
            End If

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns the current BusinessUser object or Nothing if the call is coming from the web service.
    ''' </summary>
    ''' <value>The user making the request.</value>
    Public Shared ReadOnly Property CurrentUser() As BusinessUser
        Get
            ' Each mention of Current reruns the whole lookup and builds a new wrapper on the web
            ' path. A user with UserID 0 yields Nothing here, the same as having no profile at
            ' all.
            If Current IsNot Nothing AndAlso Current.BusinessUser.UserID <> 0 Then
                Return Current.BusinessUser

            End If

            Return Nothing
        End Get
    End Property

    ''' <summary>The external user of this profile</summary>
    Public Overridable Property Contact() As Contact
        Get
            Return DirectCast(GetPropertyValue("ExternalUser"), Contact)
        End Get
        Set(ByVal value As Contact)
            SetPropertyValue("ExternalUser", value)
        End Set
    End Property

    ''' <summary>The current external MxProfile</summary>
    ''' <remarks>First, try and return the normal WebProfile. Then, try for the thread principal</remarks>
    Public Shared ReadOnly Property CurrentExternal() As MxProfile
        Get
            ' Same lookup as Current, but keyed on the "ExternalUser" profile property and on
            ' ContactID.
            If HttpContext.Current IsNot Nothing AndAlso System.Web.Profile.ProfileBase.Properties("ExternalUser") IsNot Nothing Then
                Dim webProfile As New MxProfile(HttpContext.Current.Profile)
                If webProfile.Contact.ContactID <> 0 Then

                    Return webProfile
                End If
            End If

            Dim principal As MxPrincipal = TryCast(System.Threading.Thread.CurrentPrincipal, MxPrincipal)

            If principal IsNot Nothing Then
                ' Off the web, an MxPrincipal holds a single MxProfile, so this returns the same
                ' object that Current does.
                Return principal.Profile
            End If

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns the current external user (Contact) or Nothing if there is none.
    ''' </summary>
    ''' <value>The external user making the request.</value>
    Public Shared ReadOnly Property CurrentExternalUser() As Contact
        Get
            ' ContactID 0 is treated as no external user, just as UserID 0 is in CurrentUser.
            If CurrentExternal IsNot Nothing AndAlso CurrentExternal.Contact.ContactID <> 0 Then
                Return CurrentExternal.Contact
            End If

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns either the current CurrentUser or Brinofen.BusinessObjects.BusinessUser.System
    ''' </summary>
    Public Shared ReadOnly Property CurrentOrSystemUser() As BusinessUser
        Get
            ' CurrentUser is evaluated twice on the non-Nothing path, so the lookup runs twice.
            Return If(CurrentUser IsNot Nothing, CurrentUser, Brinofen.BusinessObjects.BusinessUser.System)
        End Get
    End Property

    Public Overridable ReadOnly Property ProfileBase() As System.Web.Profile.ProfileBase
        Get
            Return _profileBase
        End Get
    End Property

    ''' <summary>
    ''' Default property, so callers can write profile("Name") to reach the wrapped profile's
    ''' indexer.
    ''' </summary>
    Default Public Overridable Property Item(ByVal propertyName As String) As Object
        Get
            Return _profileBase.Item(propertyName)
        End Get
        Set(ByVal value As Object)
            _profileBase.Item(propertyName) = value
        End Set
    End Property

    Public Overridable ReadOnly Property UserName() As String
        Get
            Return _profileBase.UserName
        End Get
    End Property

    Public Overridable ReadOnly Property IsAnonymous() As Boolean
        Get
            Return _profileBase.IsAnonymous
        End Get
    End Property

    Public Overridable ReadOnly Property IsDirty() As Boolean
        Get
            Return _profileBase.IsDirty
        End Get
    End Property

    Public Overridable ReadOnly Property LastActivityDate() As Date
        Get
            Return _profileBase.LastActivityDate
        End Get
    End Property

    Public Overridable ReadOnly Property LastUpdatedDate() As Date
        Get
            Return _profileBase.LastUpdatedDate
        End Get
    End Property

    Public Overridable ReadOnly Property Providers() As System.Configuration.SettingsProviderCollection
        Get
            Return _profileBase.Providers
        End Get
    End Property

    Public Overridable ReadOnly Property PropertyValues() As System.Configuration.SettingsPropertyValueCollection
        Get
            Return _profileBase.PropertyValues
        End Get
    End Property

    Public Overridable ReadOnly Property Context() As System.Configuration.SettingsContext
        Get
            Return _profileBase.Context
        End Get
    End Property

    Public Overridable ReadOnly Property IsSynchronized() As Boolean
        Get
            Return _profileBase.IsSynchronized
        End Get
    End Property

    ''' <summary>
    ''' Shared and schema-wide: every instance sees the same configured property definitions.
    ''' </summary>
    Public Shared ReadOnly Property Properties() As System.Configuration.SettingsPropertyCollection
        Get
            Return System.Web.Profile.ProfileBase.Properties
        End Get
    End Property

    ''' <summary>
    ''' Ignores this instance and wraps a new ProfileBase created for the given user name.
    ''' </summary>
    Public Overridable Function GetProfile(ByVal username As String) As MxProfile
        Return New MxProfile(System.Web.Profile.ProfileBase.Create(username))
    End Function

    Public Overridable Function GetPropertyValue(ByVal propertyName As String) As Object
        Return _profileBase.GetPropertyValue(propertyName)
    End Function

    Public Overridable Sub SetPropertyValue(ByVal propertyName As String, ByVal propertyValue As Object)
        _profileBase.SetPropertyValue(propertyName, propertyValue)
    End Sub

    Public Overridable Function GetProfileGroup(ByVal groupName As String) As System.Web.Profile.ProfileGroupBase
        Return _profileBase.GetProfileGroup(groupName)
    End Function

    ''' <summary>
    ''' Forwards straight to the wrapped profile; this wrapper keeps no state of its own to reset.
    ''' </summary>
    Public Overridable Sub Initialize(ByVal username As String, ByVal isAuthenticated As Boolean)
        _profileBase.Initialize(username, isAuthenticated)
    End Sub

    Public Overridable Sub [Save]()
        _profileBase.Save()
    End Sub

    Public Overridable Sub Initialize(ByVal context As System.Configuration.SettingsContext, ByVal properties As System.Configuration.SettingsPropertyCollection, ByVal providers As System.Configuration.SettingsProviderCollection)
        _profileBase.Initialize(context, properties, providers)
    End Sub

    Public Shared Function Synchronized(ByVal settingsBase As System.Configuration.SettingsBase) As System.Configuration.SettingsBase
        Return Global.System.Configuration.SettingsBase.Synchronized(settingsBase)
    End Function

    ''' <summary>
    ''' Returns a raw ProfileBase, not an MxProfile; pass it to New MxProfile(...) to get the typed
    ''' BusinessUser and Contact properties.
    ''' </summary>
    Public Shared Function Create(ByVal userName As String) As System.Web.Profile.ProfileBase
        Return Global.System.Web.Profile.ProfileBase.Create(userName)
    End Function

    Public Shared Function Create(ByVal userName As String, ByVal isAuthenticated As Boolean) As System.Web.Profile.ProfileBase
        Return Global.System.Web.Profile.ProfileBase.Create(userName, isAuthenticated)
    End Function

End Class
