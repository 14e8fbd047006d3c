' Acts as a client proxy for a SOAP web service binding, inheriting request sending and response
' parsing from SoapHttpClientProtocol. The constructor reads the endpoint from application
' settings and picks a credential mode. The shadowed Url and UseDefaultCredentials properties then
' share the useDefaultCredentialsSetExplicitly flag to decide whether a change of endpoint should
' turn default credentials off. Each remote operation has a SendOrPostCallback field and a
' Completed event with the same name stem. Option Strict Off permits late binding and implicit
' narrowing conversions anywhere in the file.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace eRetailer
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="eRetailerSoap", [Namespace]:="http://demo.obletia.net/WebServices/eRetailer"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EntityBase))>  _
    Partial Public Class eRetailer
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Callback holders, one per remote operation, each a SendOrPostCallback delegate that
        ''' takes a single Object state argument; every field name pairs with the Completed event of
        ''' the same operation declared further down.
        ''' </summary>
        Private InvalidateTravelPathCacheOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Get_NewDataStatusOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Get_MenuItemsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Get_LoyaltyDataOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Get_LoyaltyPointsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Send_LoyaltyDataOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Send_LoyaltyPointsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Send_AwakeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Get_QuestUpdatesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Get_QuestUpdatesByTitleOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Send_QuestUpdateDoneOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RequestLeaseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SendElectronicOrderOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Send_POSData2OperationCompleted As System.Threading.SendOrPostCallback
        
        Private Send_POSData21OperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetrieveMessageOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetrieveMessage1OperationCompleted As System.Threading.SendOrPostCallback
        
        Private Get_POSConfigurationDataOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ClearPendingUpdatesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DataToBeDeletedOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Send_POSConfigReceivedOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Label_GetDepartmentsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Label_GetStoreDepartmentsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Label_GetItemsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Label_GetItemsLabelOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PingOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PingEnhancedOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ListStoresOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetStoreOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUsersOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUserWithJobsAndRolesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetJobsAndRolesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetProductionInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetrieveFileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetOfflineCashupSettingsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetOfflineCashupInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetOfflineCashupInfoByIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateTimeBanditOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateTimePunchOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AttemptTimePunchOverrideOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AttemptTimePunchOverrideZkServerOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SendOfflineCashupInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SaveTrafficDataOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SaveFutureOrdersDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether the credential mode was chosen on purpose: it becomes True once the
        ''' UseDefaultCredentials setter runs or when the constructor's endpoint is not local, and
        ''' it is False only when the constructor enabled default credentials by itself for a local
        ''' endpoint.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' The endpoint comes from application settings, so pointing the client at another
            ' server means changing that setting, or assigning Url afterwards.
            Me.Url = Global.Brinofen.POS.Common.My.MySettings.Default.Mx_POS_Common_eRetailer_eRetailer
            ' For a local file-system endpoint, default credentials are enabled automatically and
            ' the flag stays False, so a later move to a remote Url can undo that choice; any
            ' other endpoint marks the choice explicit and leaves the inherited credential setting
            ' untouched.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the inherited Url so that switching endpoints can also reset credentials that
        ''' were enabled implicitly.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are cleared only when all three conditions hold: the current
                ' Url is local, the constructor set the credentials implicitly, and the new value
                ' is not local. Example: construct with a local Url and then assign a remote one,
                ' and UseDefaultCredentials drops to False. Had the caller set
                ' UseDefaultCredentials before that assignment, it would be kept.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' The base Url is assigned after the check because the check must test the old
                ' endpoint, not the new one.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property only so it can record that the caller picked a credential
        ''' mode.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any assignment marks the choice explicit, even one that repeats the current
                ' value, so later Url changes leave the credentials alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Completion events, paired by name with the callback fields above, each declared with its
        ''' own handler delegate type.
        ''' </summary>
        Public Event InvalidateTravelPathCacheCompleted As InvalidateTravelPathCacheCompletedEventHandler
        
        Public Event Get_NewDataStatusCompleted As Get_NewDataStatusCompletedEventHandler
        
        Public Event Get_MenuItemsCompleted As Get_MenuItemsCompletedEventHandler
        
        Public Event Get_LoyaltyDataCompleted As Get_LoyaltyDataCompletedEventHandler
        
        Public Event Get_LoyaltyPointsCompleted As Get_LoyaltyPointsCompletedEventHandler
        
        Public Event Send_LoyaltyDataCompleted As Send_LoyaltyDataCompletedEventHandler
        
        Public Event Send_LoyaltyPointsCompleted As Send_LoyaltyPointsCompletedEventHandler
        
        Public Event Send_AwakeCompleted As Send_AwakeCompletedEventHandler
        
        Public Event Get_QuestUpdatesCompleted As Get_QuestUpdatesCompletedEventHandler
        
        Public Event Get_QuestUpdatesByTitleCompleted As Get_QuestUpdatesByTitleCompletedEventHandler
        
        Public Event Send_QuestUpdateDoneCompleted As Send_QuestUpdateDoneCompletedEventHandler
        
        Public Event RequestLeaseCompleted As RequestLeaseCompletedEventHandler
        
    End Class
    
End Namespace
