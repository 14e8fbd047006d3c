' Client-side SOAP proxy for a store back-office web service, where each operation has a blocking
' call and an event-based asynchronous pair. The synchronous functions pass their arguments in
' order to Invoke and cast the first returned object to the declared result type. The asynchronous
' overloads create one completion callback delegate per operation the first time it is needed and
' reuse it for every later call. They hand that callback and the caller's user state to
' InvokeAsync, and the callback then raises the matching Completed event with the results, any
' error and the cancel flag.
Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace eRetailer
    
    Partial Public Class eRetailer
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' These completion events follow the same pattern as InvalidateTravelPathCacheCompleted,
        ''' which the callback below raises after an asynchronous call finishes.
        ''' </summary>
        Public Event GetOfflineCashupInfoCompleted As GetOfflineCashupInfoCompletedEventHandler
        
        Public Event GetOfflineCashupInfoByIDCompleted As GetOfflineCashupInfoByIDCompletedEventHandler
        
        Public Event ValidateTimeBanditCompleted As ValidateTimeBanditCompletedEventHandler
        
        Public Event ValidateTimePunchCompleted As ValidateTimePunchCompletedEventHandler
        
        Public Event AttemptTimePunchOverrideCompleted As AttemptTimePunchOverrideCompletedEventHandler
        
        Public Event AttemptTimePunchOverrideZkServerCompleted As AttemptTimePunchOverrideZkServerCompletedEventHandler
        
        Public Event SendOfflineCashupInfoCompleted As SendOfflineCashupInfoCompletedEventHandler
        
        Public Event SaveTrafficDataCompleted As SaveTrafficDataCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/InvalidateTravelPathCache", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function InvalidateTravelPathCache(ByVal data As String, ByVal headerData As String, ByVal securityCode As String, ByVal clientCode As String) As <System.Xml.Serialization.XmlElementAttribute("InvalidateTravelPathCacheResult")> Boolean
            ' Invoke finds this method's SOAP attribute by the name string, so the name must match
            ' the method and the array order must match the parameter order; a server fault comes
            ' back as a SoapException, not as a False result.
            Dim results() As Object = Me.Invoke("InvalidateTravelPathCache", New Object() {data, headerData, securityCode, clientCode})
            ' CType on a null element yields False instead of throwing, so a missing result reads
            ' the same as False.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub InvalidateTravelPathCacheAsync(ByVal data As String, ByVal headerData As String, ByVal securityCode As String, ByVal clientCode As String)
            ' Passing Nothing as the user state means the completion args carry no caller token.
            Me.InvalidateTravelPathCacheAsync(data, headerData, securityCode, clientCode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub InvalidateTravelPathCacheAsync(ByVal data As String, ByVal headerData As String, ByVal securityCode As String, ByVal clientCode As String, ByVal userState As Object)
            ' The delegate is built only once and kept in the field, so repeated asynchronous
            ' calls share the same callback.
            If (Me.InvalidateTravelPathCacheOperationCompleted Is Nothing) Then
                Me.InvalidateTravelPathCacheOperationCompleted = AddressOf Me.OnInvalidateTravelPathCacheOperationCompleted
            End If
            ' The call returns at once; the callback runs later on the synchronization context
            ' captured when the call started, and it carries this user state.
            Me.InvokeAsync("InvalidateTravelPathCache", New Object() {data, headerData, securityCode, clientCode}, Me.InvalidateTravelPathCacheOperationCompleted, userState)
        End Sub
        
        Private Sub OnInvalidateTravelPathCacheOperationCompleted(ByVal arg As Object)
            ' With no subscriber attached, the result is dropped and no event args are built.
            If (Not (Me.InvalidateTravelPathCacheCompletedEvent) Is Nothing) Then
                ' The arg is the completion data from InvokeAsync; Results holds the return value
                ' at index zero, and Error is set instead when the call failed.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The user state given to the Async overload comes back here, so handlers can tell
                ' overlapping calls apart.
                RaiseEvent InvalidateTravelPathCacheCompleted(Me, New InvalidateTravelPathCacheCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/Get_NewDataStatus", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Get_NewDataStatus(ByVal ClientID As String, ByVal SecurityCode As String, ByVal StoreID As String, ByVal DataCode As String) As <System.Xml.Serialization.XmlElementAttribute("Get_NewDataStatusResult")> Integer
            Dim results() As Object = Me.Invoke("Get_NewDataStatus", New Object() {ClientID, SecurityCode, StoreID, DataCode})
            ' As with the Boolean call above, a null first element converts to 0 rather than
            ' throwing.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub Get_NewDataStatusAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal StoreID As String, ByVal DataCode As String)
            Me.Get_NewDataStatusAsync(ClientID, SecurityCode, StoreID, DataCode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub Get_NewDataStatusAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal StoreID As String, ByVal DataCode As String, ByVal userState As Object)
            ' The callback delegate is created once and reused for every call, in the same way as
            ' for the cache call.
            If (Me.Get_NewDataStatusOperationCompleted Is Nothing) Then
                Me.Get_NewDataStatusOperationCompleted = AddressOf Me.OnGet_NewDataStatusOperationCompleted
            End If
            ' The same user-state rules apply here as for InvalidateTravelPathCacheAsync.
            Me.InvokeAsync("Get_NewDataStatus", New Object() {ClientID, SecurityCode, StoreID, DataCode}, Me.Get_NewDataStatusOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
