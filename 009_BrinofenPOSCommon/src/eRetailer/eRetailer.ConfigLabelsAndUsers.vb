' Client-side SOAP calls to a remote retail service, covering message retrieval, POS configuration
' sync, label data lookups, store and user queries, and two connectivity pings. Most operations
' come as a blocking function plus a pair of async overloads. The blocking form passes its
' arguments to the inherited Invoke and casts the first returned object. The async form goes
' through InvokeAsync with a completion callback that is created once per operation and kept in an
' instance field. That callback wraps the framework's completion data in the operation's own event
' args and raises the matching Completed event, so all async calls on one instance share those
' fields and events.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace eRetailer
    
    Partial Public Class eRetailer
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Overloads Sub RetrieveMessageAsync(ByVal UniqueId As String, ByVal SessionKey As String, ByVal MessageId As Integer, ByVal ClientResponse As Integer, ByVal CompressedDataSet() As Byte)
            ' The short overload passes Nothing as userState, so a RetrieveMessageCompleted
            ' handler sees a null UserState and cannot tell apart two calls started this way.
            Me.RetrieveMessageAsync(UniqueId, SessionKey, MessageId, ClientResponse, CompressedDataSet, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RetrieveMessageAsync(ByVal UniqueId As String, ByVal SessionKey As String, ByVal MessageId As Integer, ByVal ClientResponse As Integer, ByVal CompressedDataSet() As Byte, ByVal userState As Object)
            ' The completion delegate is built only on the first async call and then reused by
            ' every later call on this instance, so no new delegate is allocated per request.
            If (Me.RetrieveMessageOperationCompleted Is Nothing) Then
                Me.RetrieveMessageOperationCompleted = AddressOf Me.OnRetrieveMessageOperationCompleted
            End If
            ' Five values are sent under the operation name "RetrieveMessage", including the
            ' compressed byte array. InvokeAsync binds them by position, so their order must match
            ' the parameter order registered for that name.
            Me.InvokeAsync("RetrieveMessage", New Object() {UniqueId, SessionKey, MessageId, ClientResponse, CompressedDataSet}, Me.RetrieveMessageOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when InvokeAsync finishes. The framework hands it an InvokeCompletedEventArgs boxed
        ''' as Object, which is what the cast below relies on.
        ''' </summary>
        Private Sub OnRetrieveMessageOperationCompleted(ByVal arg As Object)
            ' RetrieveMessageCompletedEvent is the hidden delegate field that VB generates for the
            ' RetrieveMessageCompleted event. When no handler is attached it is Nothing, and the
            ' outcome of the call, including any error, is dropped without notice.
            If (Not (Me.RetrieveMessageCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed on unchanged. Pulling the
                ' typed return value out of the raw Results array is left to the event args type.
                RaiseEvent RetrieveMessageCompleted(Me, New RetrieveMessageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.WebMethodAttribute(MessageName:="RetrieveMessage1"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/RetrieveMessage", RequestElementName:="RetrieveMessage", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseElementName:="RetrieveMessageResponse", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetrieveMessage(ByVal UniqueId As String, ByVal SessionKey As String, ByVal MessageId As Integer, ByVal ClientResponse As Integer) As <System.Xml.Serialization.XmlElementAttribute("RetrieveMessageResult")> LiveLinkResponse
            ' Invoke looks up the operation by its MessageName, which the WebMethod attribute sets
            ' to "RetrieveMessage1", not by the function name. RequestElementName still keeps the
            ' XML element on the wire as RetrieveMessage.
            Dim results() As Object = Me.Invoke("RetrieveMessage1", New Object() {UniqueId, SessionKey, MessageId, ClientResponse})
            ' Invoke puts the return value at index 0, followed by any out parameters. A SOAP
            ' fault is thrown from Invoke before this cast runs, and an absent result casts to
            ' Nothing.
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RetrieveMessage1Async(ByVal UniqueId As String, ByVal SessionKey As String, ByVal MessageId As Integer, ByVal ClientResponse As Integer)
            ' Passes Nothing as userState. These four arguments have the same shape as the
            ' synchronous RetrieveMessage, not RetrieveMessageAsync, which also takes a byte
            ' array.
            Me.RetrieveMessage1Async(UniqueId, SessionKey, MessageId, ClientResponse, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RetrieveMessage1Async(ByVal UniqueId As String, ByVal SessionKey As String, ByVal MessageId As Integer, ByVal ClientResponse As Integer, ByVal userState As Object)
            ' This callback field is separate from RetrieveMessageOperationCompleted, so
            ' completions of this variant raise only RetrieveMessage1Completed and never
            ' RetrieveMessageCompleted.
            If (Me.RetrieveMessage1OperationCompleted Is Nothing) Then
                Me.RetrieveMessage1OperationCompleted = AddressOf Me.OnRetrieveMessage1OperationCompleted
            End If
            ' Uses "RetrieveMessage1", the same message name as the blocking RetrieveMessage, so
            ' both travel as the same four-value request.
            Me.InvokeAsync("RetrieveMessage1", New Object() {UniqueId, SessionKey, MessageId, ClientResponse}, Me.RetrieveMessage1OperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion target for RetrieveMessage1Async only. It converts the framework argument and
        ''' forwards it to subscribers, if there are any.
        ''' </summary>
        Private Sub OnRetrieveMessage1OperationCompleted(ByVal arg As Object)
            ' With no subscriber the completed result is dropped, because the event field is
            ' Nothing and nothing else stores the outcome.
            If (Not (Me.RetrieveMessage1CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetrieveMessage1Completed(Me, New RetrieveMessage1CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/Get_POSConfigurationData", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Get_POSConfigurationData(ByVal ClientID As String, ByVal SecurityCode As String, ByVal DataFormat As String, ByVal StoreID As String) As System.Data.DataSet
            ' StoreID is sent as a String here, while ClearPendingUpdates and
            ' Label_GetStoreDepartments take it as an Integer. DataFormat is passed through
            ' unchanged, and the four values go in declaration order.
            Dim results() As Object = Me.Invoke("Get_POSConfigurationData", New Object() {ClientID, SecurityCode, DataFormat, StoreID})
            ' CType of Nothing to DataSet yields Nothing, so callers must check the result before
            ' reading its Tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub Get_POSConfigurationDataAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal DataFormat As String, ByVal StoreID As String)
            ' Same call with userState Nothing, so the completion handler cannot match the reply
            ' to a particular request.
            Me.Get_POSConfigurationDataAsync(ClientID, SecurityCode, DataFormat, StoreID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub Get_POSConfigurationDataAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal DataFormat As String, ByVal StoreID As String, ByVal userState As Object)
            ' The callback is created lazily on first use. Because it lives in a field, every
            ' overlapping configuration request on this instance completes through the same
            ' delegate.
            If (Me.Get_POSConfigurationDataOperationCompleted Is Nothing) Then
                Me.Get_POSConfigurationDataOperationCompleted = AddressOf Me.OnGet_POSConfigurationDataOperationCompleted
            End If
            ' Argument order matches the blocking Get_POSConfigurationData exactly, since both use
            ' the same operation name.
            Me.InvokeAsync("Get_POSConfigurationData", New Object() {ClientID, SecurityCode, DataFormat, StoreID}, Me.Get_POSConfigurationDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnGet_POSConfigurationDataOperationCompleted(ByVal arg As Object)
            ' Skips raising when nothing is subscribed. Any error in the completion data is then
            ' never seen.
            If (Not (Me.Get_POSConfigurationDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw results are wrapped unchanged, and the DataSet is extracted later by the
                ' event args type.
                RaiseEvent Get_POSConfigurationDataCompleted(Me, New Get_POSConfigurationDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/ClearPendingUpdates", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ClearPendingUpdates(ByVal ClientID As String, ByVal SecurityCode As String, ByVal StoreID As Integer) As Boolean
            ' ClearPendingUpdates is one of three calls here that take StoreID as an Integer. The
            ' value is sent exactly as given, so 0 goes over the wire as 0.
            Dim results() As Object = Me.Invoke("ClearPendingUpdates", New Object() {ClientID, SecurityCode, StoreID})
            ' If the reply carries no value, CType(Nothing, Boolean) yields False. An empty reply
            ' therefore looks the same to the caller as a reported False.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ClearPendingUpdatesAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal StoreID As Integer)
            ' Delegates with a Nothing userState to the full async overload.
            Me.ClearPendingUpdatesAsync(ClientID, SecurityCode, StoreID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ClearPendingUpdatesAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal StoreID As Integer, ByVal userState As Object)
            ' The cached delegate means the AddressOf target is bound once per instance for this
            ' operation.
            If (Me.ClearPendingUpdatesOperationCompleted Is Nothing) Then
                Me.ClearPendingUpdatesOperationCompleted = AddressOf Me.OnClearPendingUpdatesOperationCompleted
            End If
            ' The three values go positionally in the same order as the blocking call, so
            ' reordering parameters in one place but not the other would mis-send StoreID.
            Me.InvokeAsync("ClearPendingUpdates", New Object() {ClientID, SecurityCode, StoreID}, Me.ClearPendingUpdatesOperationCompleted, userState)
        End Sub
        
        Private Sub OnClearPendingUpdatesOperationCompleted(ByVal arg As Object)
            ' ClearPendingUpdatesCompletedEvent is Nothing until a handler is added with
            ' AddHandler or Handles.
            If (Not (Me.ClearPendingUpdatesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean outcome stays inside Results until the event args type reads it.
                RaiseEvent ClearPendingUpdatesCompleted(Me, New ClearPendingUpdatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/DataToBeDeleted", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DataToBeDeleted(ByVal ClientID As String, ByVal SecurityCode As String, ByVal sStoreID As String) As Integer
            ' sStoreID is a String here even though ClearPendingUpdates takes an Integer store id.
            ' Callers convert as each signature requires.
            Dim results() As Object = Me.Invoke("DataToBeDeleted", New Object() {ClientID, SecurityCode, sStoreID})
            ' CType(Nothing, Integer) yields 0, so an empty reply reads as a count or code of 0.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DataToBeDeletedAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal sStoreID As String)
            ' Passes Nothing as userState.
            Me.DataToBeDeletedAsync(ClientID, SecurityCode, sStoreID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DataToBeDeletedAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal sStoreID As String, ByVal userState As Object)
            ' First async use of DataToBeDeleted creates and stores the callback, and later uses
            ' reuse it.
            If (Me.DataToBeDeletedOperationCompleted Is Nothing) Then
                Me.DataToBeDeletedOperationCompleted = AddressOf Me.OnDataToBeDeletedOperationCompleted
            End If
            ' Positional arguments must stay in the order ClientID, SecurityCode, sStoreID to
            ' match the blocking form.
            Me.InvokeAsync("DataToBeDeleted", New Object() {ClientID, SecurityCode, sStoreID}, Me.DataToBeDeletedOperationCompleted, userState)
        End Sub
        
        Private Sub OnDataToBeDeletedOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the integer result of the async call is discarded.
            If (Not (Me.DataToBeDeletedCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The error, cancel flag and user state from the framework are forwarded without
                ' inspection.
                RaiseEvent DataToBeDeletedCompleted(Me, New DataToBeDeletedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/Send_POSConfigReceived", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Send_POSConfigReceived(ByVal ClientID As String, ByVal SecurityCode As String, ByVal DataFormat As String, ByVal sStoreID As String) As Integer
            ' Sends the same four-value shape as Get_POSConfigurationData, except the store id
            ' parameter is named sStoreID.
            Dim results() As Object = Me.Invoke("Send_POSConfigReceived", New Object() {ClientID, SecurityCode, DataFormat, sStoreID})
            ' An empty reply converts to 0 through CType, the same as an explicit 0 from the
            ' service.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub Send_POSConfigReceivedAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal DataFormat As String, ByVal sStoreID As String)
            ' Delegates with userState Nothing.
            Me.Send_POSConfigReceivedAsync(ClientID, SecurityCode, DataFormat, sStoreID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub Send_POSConfigReceivedAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal DataFormat As String, ByVal sStoreID As String, ByVal userState As Object)
            ' This callback field is per operation, so Send_POSConfigReceived completions never
            ' reach another operation's handler.
            If (Me.Send_POSConfigReceivedOperationCompleted Is Nothing) Then
                Me.Send_POSConfigReceivedOperationCompleted = AddressOf Me.OnSend_POSConfigReceivedOperationCompleted
            End If
            ' The argument order matches the blocking Send_POSConfigReceived call.
            Me.InvokeAsync("Send_POSConfigReceived", New Object() {ClientID, SecurityCode, DataFormat, sStoreID}, Me.Send_POSConfigReceivedOperationCompleted, userState)
        End Sub
        
        Private Sub OnSend_POSConfigReceivedOperationCompleted(ByVal arg As Object)
            ' The event is raised only when at least one handler exists.
            If (Not (Me.Send_POSConfigReceivedCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The integer result stays inside Results until the event args type reads it.
                RaiseEvent Send_POSConfigReceivedCompleted(Me, New Send_POSConfigReceivedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/Label_GetDepartments", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Label_GetDepartments(ByVal ClientID As String, ByVal SecurityCode As String) As System.Data.DataSet
            ' Only the two credential values are sent, with no store or entity filter.
            Dim results() As Object = Me.Invoke("Label_GetDepartments", New Object() {ClientID, SecurityCode})
            ' Returns Nothing if the reply carries no DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub Label_GetDepartmentsAsync(ByVal ClientID As String, ByVal SecurityCode As String)
            ' Passes Nothing as userState.
            Me.Label_GetDepartmentsAsync(ClientID, SecurityCode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub Label_GetDepartmentsAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal userState As Object)
            ' The label department callback is created once and then reused.
            If (Me.Label_GetDepartmentsOperationCompleted Is Nothing) Then
                Me.Label_GetDepartmentsOperationCompleted = AddressOf Me.OnLabel_GetDepartmentsOperationCompleted
            End If
            ' The two-element array matches the two parameters of Label_GetDepartments.
            Me.InvokeAsync("Label_GetDepartments", New Object() {ClientID, SecurityCode}, Me.Label_GetDepartmentsOperationCompleted, userState)
        End Sub
        
        Private Sub OnLabel_GetDepartmentsOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the department data from an async call is lost.
            If (Not (Me.Label_GetDepartmentsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Label_GetDepartmentsCompleted(Me, New Label_GetDepartmentsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/Label_GetStoreDepartments", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Label_GetStoreDepartments(ByVal ClientID As String, ByVal SecurityCode As String, ByVal StoreID As Integer) As System.Data.DataSet
            ' StoreID is an Integer here, unlike the String store id used by
            ' Get_POSConfigurationData.
            Dim results() As Object = Me.Invoke("Label_GetStoreDepartments", New Object() {ClientID, SecurityCode, StoreID})
            ' The cast to DataSet passes Nothing through unchanged.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub Label_GetStoreDepartmentsAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal StoreID As Integer)
            ' Delegates with userState Nothing.
            Me.Label_GetStoreDepartmentsAsync(ClientID, SecurityCode, StoreID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub Label_GetStoreDepartmentsAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal StoreID As Integer, ByVal userState As Object)
            ' This field is separate from the Label_GetDepartments callback, so the two label
            ' queries raise separate events.
            If (Me.Label_GetStoreDepartmentsOperationCompleted Is Nothing) Then
                Me.Label_GetStoreDepartmentsOperationCompleted = AddressOf Me.OnLabel_GetStoreDepartmentsOperationCompleted
            End If
            ' The order is ClientID, SecurityCode, StoreID, the same as the blocking call.
            Me.InvokeAsync("Label_GetStoreDepartments", New Object() {ClientID, SecurityCode, StoreID}, Me.Label_GetStoreDepartmentsOperationCompleted, userState)
        End Sub
        
        Private Sub OnLabel_GetStoreDepartmentsOperationCompleted(ByVal arg As Object)
            ' Checks the hidden event field so that RaiseEvent only runs when a handler exists.
            If (Not (Me.Label_GetStoreDepartmentsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the framework completion data unchanged.
                RaiseEvent Label_GetStoreDepartmentsCompleted(Me, New Label_GetStoreDepartmentsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/Label_GetItems", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Label_GetItems(ByVal ClientID As String, ByVal SecurityCode As String, ByVal sDepartmentID As String, ByVal sEntityID As String) As System.Data.DataSet
            ' Both the department id and the entity id are sent as strings, exactly as the caller
            ' formats them.
            Dim results() As Object = Me.Invoke("Label_GetItems", New Object() {ClientID, SecurityCode, sDepartmentID, sEntityID})
            ' The result may be Nothing when the reply has no DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub Label_GetItemsAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal sDepartmentID As String, ByVal sEntityID As String)
            ' Passes Nothing as userState.
            Me.Label_GetItemsAsync(ClientID, SecurityCode, sDepartmentID, sEntityID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub Label_GetItemsAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal sDepartmentID As String, ByVal sEntityID As String, ByVal userState As Object)
            ' Creates the Label_GetItems callback on first use only.
            If (Me.Label_GetItemsOperationCompleted Is Nothing) Then
                Me.Label_GetItemsOperationCompleted = AddressOf Me.OnLabel_GetItemsOperationCompleted
            End If
            ' Four positional values in the same order as the blocking Label_GetItems.
            Me.InvokeAsync("Label_GetItems", New Object() {ClientID, SecurityCode, sDepartmentID, sEntityID}, Me.Label_GetItemsOperationCompleted, userState)
        End Sub
        
        Private Sub OnLabel_GetItemsOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the item data is discarded.
            If (Not (Me.Label_GetItemsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Label_GetItemsCompleted(Me, New Label_GetItemsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/Label_GetItemsLabel", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Label_GetItemsLabel(ByVal ClientID As String, ByVal SecurityCode As String, ByVal sItemsList As String, ByVal sEntityID As String) As System.Data.DataSet
            ' sItemsList is one string, so any list format the caller builds is sent as-is without
            ' splitting or validation on this side.
            Dim results() As Object = Me.Invoke("Label_GetItemsLabel", New Object() {ClientID, SecurityCode, sItemsList, sEntityID})
            ' Casts the first result to a DataSet, which gives Nothing for an empty reply.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub Label_GetItemsLabelAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal sItemsList As String, ByVal sEntityID As String)
            ' Delegates with userState Nothing.
            Me.Label_GetItemsLabelAsync(ClientID, SecurityCode, sItemsList, sEntityID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub Label_GetItemsLabelAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal sItemsList As String, ByVal sEntityID As String, ByVal userState As Object)
            ' The label-detail callback is cached per instance.
            If (Me.Label_GetItemsLabelOperationCompleted Is Nothing) Then
                Me.Label_GetItemsLabelOperationCompleted = AddressOf Me.OnLabel_GetItemsLabelOperationCompleted
            End If
            ' The array order must match the parameters ClientID, SecurityCode, sItemsList,
            ' sEntityID.
            Me.InvokeAsync("Label_GetItemsLabel", New Object() {ClientID, SecurityCode, sItemsList, sEntityID}, Me.Label_GetItemsLabelOperationCompleted, userState)
        End Sub
        
        Private Sub OnLabel_GetItemsLabelOperationCompleted(ByVal arg As Object)
            ' The event is raised only when handlers exist.
            If (Not (Me.Label_GetItemsLabelCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Label_GetItemsLabelCompleted(Me, New Label_GetItemsLabelCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/Ping", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Ping() As Boolean
            ' New Object(-1) {} declares an upper bound of -1, which gives an empty array of zero
            ' elements, since Ping takes no parameters.
            Dim results() As Object = Me.Invoke("Ping", New Object(-1) {})
            ' A missing value casts to False, so a False reply and an empty reply are
            ' indistinguishable here.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub PingAsync()
            ' Delegates with userState Nothing.
            Me.PingAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PingAsync(ByVal userState As Object)
            ' The Ping callback is created once on first async use.
            If (Me.PingOperationCompleted Is Nothing) Then
                Me.PingOperationCompleted = AddressOf Me.OnPingOperationCompleted
            End If
            ' Like the blocking Ping, it sends an empty argument array.
            Me.InvokeAsync("Ping", New Object(-1) {}, Me.PingOperationCompleted, userState)
        End Sub
        
        Private Sub OnPingOperationCompleted(ByVal arg As Object)
            ' With no PingCompleted handler, the result of the async ping is never observed.
            If (Not (Me.PingCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PingCompleted(Me, New PingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/PingEnhanced", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PingEnhanced() As EnhancedPingResponse
            ' Uses the same empty argument array as Ping but expects a structured
            ' EnhancedPingResponse instead of a Boolean.
            Dim results() As Object = Me.Invoke("PingEnhanced", New Object(-1) {})
            ' Yields Nothing if the reply has no response element.
            Return CType(results(0),EnhancedPingResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub PingEnhancedAsync()
            ' Passes Nothing as userState.
            Me.PingEnhancedAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PingEnhancedAsync(ByVal userState As Object)
            ' A separate cached callback keeps PingEnhanced completions apart from Ping
            ' completions.
            If (Me.PingEnhancedOperationCompleted Is Nothing) Then
                Me.PingEnhancedOperationCompleted = AddressOf Me.OnPingEnhancedOperationCompleted
            End If
            Me.InvokeAsync("PingEnhanced", New Object(-1) {}, Me.PingEnhancedOperationCompleted, userState)
        End Sub
        
        Private Sub OnPingEnhancedOperationCompleted(ByVal arg As Object)
            ' Raises the event only when something is subscribed.
            If (Not (Me.PingEnhancedCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PingEnhancedCompleted(Me, New PingEnhancedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/ListStores", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ListStores(ByVal UniqueId As String, ByVal SessionKey As String) As LiveLinkResponse
            ' Like the other LiveLinkResponse calls, it authenticates with UniqueId and SessionKey
            ' rather than ClientID and SecurityCode.
            Dim results() As Object = Me.Invoke("ListStores", New Object() {UniqueId, SessionKey})
            ' Takes the response object from index 0 of Invoke's results.
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ListStoresAsync(ByVal UniqueId As String, ByVal SessionKey As String)
            ' Delegates with userState Nothing.
            Me.ListStoresAsync(UniqueId, SessionKey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ListStoresAsync(ByVal UniqueId As String, ByVal SessionKey As String, ByVal userState As Object)
            ' The ListStores callback is created lazily and reused.
            If (Me.ListStoresOperationCompleted Is Nothing) Then
                Me.ListStoresOperationCompleted = AddressOf Me.OnListStoresOperationCompleted
            End If
            ' Two positional values in the same order as the blocking call.
            Me.InvokeAsync("ListStores", New Object() {UniqueId, SessionKey}, Me.ListStoresOperationCompleted, userState)
        End Sub
        
        Private Sub OnListStoresOperationCompleted(ByVal arg As Object)
            ' With no handler, the store list from an async call is discarded.
            If (Not (Me.ListStoresCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ListStoresCompleted(Me, New ListStoresCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/GetStore", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetStore(ByVal UniqueId As String, ByVal SessionKey As String, ByVal EntityID As Integer) As LiveLinkResponse
            ' EntityID is an Integer and is sent after the session pair.
            Dim results() As Object = Me.Invoke("GetStore", New Object() {UniqueId, SessionKey, EntityID})
            ' Returns the LiveLinkResponse, or Nothing if the reply is empty.
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetStoreAsync(ByVal UniqueId As String, ByVal SessionKey As String, ByVal EntityID As Integer)
            ' Delegates with userState Nothing.
            Me.GetStoreAsync(UniqueId, SessionKey, EntityID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetStoreAsync(ByVal UniqueId As String, ByVal SessionKey As String, ByVal EntityID As Integer, ByVal userState As Object)
            ' This callback field is distinct from the ListStores one, so the two store queries
            ' raise separate events.
            If (Me.GetStoreOperationCompleted Is Nothing) Then
                Me.GetStoreOperationCompleted = AddressOf Me.OnGetStoreOperationCompleted
            End If
            ' The order is UniqueId, SessionKey, EntityID, the same as GetStore.
            Me.InvokeAsync("GetStore", New Object() {UniqueId, SessionKey, EntityID}, Me.GetStoreOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetStoreOperationCompleted(ByVal arg As Object)
            ' Raises GetStoreCompleted only when a handler is attached.
            If (Not (Me.GetStoreCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetStoreCompleted(Me, New GetStoreCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/GetUsers", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUsers(ByVal UniqueId As String, ByVal SessionKey As String, ByVal sEntityID As Integer) As LiveLinkResponse
            ' sEntityID is declared as an Integer despite its prefix, so callers must pass a
            ' number, not text.
            Dim results() As Object = Me.Invoke("GetUsers", New Object() {UniqueId, SessionKey, sEntityID})
            ' The first result is cast to LiveLinkResponse.
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetUsersAsync(ByVal UniqueId As String, ByVal SessionKey As String, ByVal sEntityID As Integer)
            ' Delegates with userState Nothing.
            Me.GetUsersAsync(UniqueId, SessionKey, sEntityID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetUsersAsync(ByVal UniqueId As String, ByVal SessionKey As String, ByVal sEntityID As Integer, ByVal userState As Object)
            ' The GetUsers callback is cached on first use.
            If (Me.GetUsersOperationCompleted Is Nothing) Then
                Me.GetUsersOperationCompleted = AddressOf Me.OnGetUsersOperationCompleted
            End If
            ' Three positional values in the same order as the blocking GetUsers.
            Me.InvokeAsync("GetUsers", New Object() {UniqueId, SessionKey, sEntityID}, Me.GetUsersOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetUsersOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the user data is dropped.
            If (Not (Me.GetUsersCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUsersCompleted(Me, New GetUsersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/GetUserWithJobsAndRoles", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserWithJobsAndRoles(ByVal UniqueId As String, ByVal SessionKey As String, ByVal sEntityID As Integer) As LiveLinkResponse
            ' Sends the same three-value shape as GetUsers but names a different operation, so the
            ' response contents may differ while the wrapper type stays LiveLinkResponse.
            Dim results() As Object = Me.Invoke("GetUserWithJobsAndRoles", New Object() {UniqueId, SessionKey, sEntityID})
            ' Index 0 holds the return value, which is cast to LiveLinkResponse.
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetUserWithJobsAndRolesAsync(ByVal UniqueId As String, ByVal SessionKey As String, ByVal sEntityID As Integer)
            ' Forwards the three arguments with userState Nothing, so completion handlers receive
            ' a null UserState.
            Me.GetUserWithJobsAndRolesAsync(UniqueId, SessionKey, sEntityID, Nothing)
        End Sub
    End Class
    
End Namespace
