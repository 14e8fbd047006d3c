Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace eRetailer
    
    Partial Public Class eRetailer
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Runs when an asynchronous Get_NewDataStatus call finishes, whether it succeeded, failed
        ''' or was cancelled. It turns the untyped state object that InvokeAsync hands back into the
        ''' typed Get_NewDataStatusCompleted event.
        ''' </summary>
        Private Sub OnGet_NewDataStatusOperationCompleted(ByVal arg As Object)
            ' This tests the event's backing field, so the completion event is raised only when a
            ' handler is attached. With no handler, the result and any error from the call are
            ' dropped.
            If (Not (Me.Get_NewDataStatusCompletedEvent) Is Nothing) Then
                ' InvokeAsync delivers its outcome as an InvokeCompletedEventArgs boxed in Object.
                ' This cast recovers Results, Error, Cancelled and UserState together, so each one
                ' reaches the handler from the same completion.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are passed along with the results, so a handler must check
                ' them before reading the result.
                RaiseEvent Get_NewDataStatusCompleted(Me, New Get_NewDataStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/Get_MenuItems", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Get_MenuItems(ByVal ClientID As String, ByVal SecurityCode As String, ByVal DataFormat As String, ByVal StoreID As String) As System.Data.DataSet
            ' The array order must match this method's parameter order, because Invoke matches the
            ' values to the message parameters by position. SOAP faults and transport failures are
            ' thrown to the caller from here rather than returned.
            Dim results() As Object = Me.Invoke("Get_MenuItems", New Object() {ClientID, SecurityCode, DataFormat, StoreID})
            ' The first element of results is the return value. If the service sent no DataSet,
            ' the cast yields Nothing.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub Get_MenuItemsAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal DataFormat As String, ByVal StoreID As String)
            ' This forwards Nothing as userState, so calls started this way carry no state to tell
            ' their completions apart.
            Me.Get_MenuItemsAsync(ClientID, SecurityCode, DataFormat, StoreID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub Get_MenuItemsAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal DataFormat As String, ByVal StoreID As String, ByVal userState As Object)
            ' The callback delegate is created on the first async call and reused for every later
            ' one.
            If (Me.Get_MenuItemsOperationCompleted Is Nothing) Then
                ' AddressOf binds to this instance, so the cached delegate always routes
                ' completions back to this proxy's Get_MenuItemsCompleted event and not to another
                ' proxy object.
                Me.Get_MenuItemsOperationCompleted = AddressOf Me.OnGet_MenuItemsOperationCompleted
            End If
            ' InvokeAsync returns at once. The callback runs when the response arrives and is
            ' posted through the synchronization context current when the call was made, so in a
            ' UI app it runs on the UI thread. A non-Nothing userState must be unique among calls
            ' still pending on this proxy, and it is the key CancelAsync uses.
            Me.InvokeAsync("Get_MenuItems", New Object() {ClientID, SecurityCode, DataFormat, StoreID}, Me.Get_MenuItemsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for Get_MenuItemsAsync. It runs once for each finished call and
        ''' wraps the raw results array in Get_MenuItemsCompletedEventArgs, so subscribers get the
        ''' reply in typed form.
        ''' </summary>
        Private Sub OnGet_MenuItemsOperationCompleted(ByVal arg As Object)
            ' VB creates the Get_MenuItemsCompletedEvent field for the event. Testing it skips
            ' building the event args when nobody has subscribed. A handler attached after the
            ' call ends never sees that completion.
            If (Not (Me.Get_MenuItemsCompletedEvent) Is Nothing) Then
                ' The arg object comes from the framework's async machinery, not from callers, so
                ' the cast matches what InvokeAsync supplies for every operation in this class.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UserState is the same object the caller passed to Get_MenuItemsAsync. A handler
                ' can use it to tell which of several pending menu requests this result belongs
                ' to.
                RaiseEvent Get_MenuItemsCompleted(Me, New Get_MenuItemsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/Get_LoyaltyData", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Get_LoyaltyData(ByVal ClientID As String, ByVal SecurityCode As String, ByVal DataFormat As String, ByVal StoreID As String, ByVal CustomerID As String) As System.Data.DataSet
            ' Five values go out in declared order: client, security code, format, store and
            ' customer. CustomerID is the only field beyond what Get_MenuItems sends, and swapping
            ' two of these strings would still compile.
            Dim results() As Object = Me.Invoke("Get_LoyaltyData", New Object() {ClientID, SecurityCode, DataFormat, StoreID, CustomerID})
            ' results(0) holds the deserialized DataSet. An empty or missing result element leaves
            ' it Nothing, so callers should test it before reading tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub Get_LoyaltyDataAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal DataFormat As String, ByVal StoreID As String, ByVal CustomerID As String)
            ' Forwarding overload. Because userState is Nothing, the caller has no token to pass
            ' to CancelAsync for this particular loyalty-data request.
            Me.Get_LoyaltyDataAsync(ClientID, SecurityCode, DataFormat, StoreID, CustomerID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub Get_LoyaltyDataAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal DataFormat As String, ByVal StoreID As String, ByVal CustomerID As String, ByVal userState As Object)
            ' Each operation keeps its own callback field, so a Get_LoyaltyData completion can
            ' never be delivered through another operation's callback.
            If (Me.Get_LoyaltyDataOperationCompleted Is Nothing) Then
                ' The delegate is stored once and reused for the rest of this proxy object's life.
                Me.Get_LoyaltyDataOperationCompleted = AddressOf Me.OnGet_LoyaltyDataOperationCompleted
            End If
            ' The argument array mirrors the synchronous Get_LoyaltyData call exactly. The reply
            ' DataSet reaches subscribers only through Get_LoyaltyDataCompleted.
            Me.InvokeAsync("Get_LoyaltyData", New Object() {ClientID, SecurityCode, DataFormat, StoreID, CustomerID}, Me.Get_LoyaltyDataOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Callback for Get_LoyaltyDataAsync that converts the framework's completion object into
        ''' Get_LoyaltyDataCompleted.
        ''' </summary>
        Private Sub OnGet_LoyaltyDataOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the loyalty DataSet and any fault from the call are dropped
            ' silently.
            If (Not (Me.Get_LoyaltyDataCompletedEvent) Is Nothing) Then
                ' Recovers the InvokeCompletedEventArgs that InvokeAsync boxed as Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled travel with Results, so a subscriber must check them before
                ' reading the DataSet.
                RaiseEvent Get_LoyaltyDataCompleted(Me, New Get_LoyaltyDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/Get_LoyaltyPoints", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Get_LoyaltyPoints(ByVal ClientID As String, ByVal SecurityCode As String, ByVal StoreID As String, ByVal CustomerID As String) As Single
            ' No DataFormat goes out here, unlike the DataSet operations. Only the four
            ' identifiers are sent, in the order declared.
            Dim results() As Object = Me.Invoke("Get_LoyaltyPoints", New Object() {ClientID, SecurityCode, StoreID, CustomerID})
            ' The balance is a Single, so fractional points survive. Values beyond about seven
            ' significant digits lose precision.
            Return CType(results(0),Single)
        End Function
        
        '''<remarks/>
        Public Overloads Sub Get_LoyaltyPointsAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal StoreID As String, ByVal CustomerID As String)
            ' Starts the points lookup with no user state, so overlapping untagged calls cannot be
            ' told apart in the completion event.
            Me.Get_LoyaltyPointsAsync(ClientID, SecurityCode, StoreID, CustomerID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub Get_LoyaltyPointsAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal StoreID As String, ByVal CustomerID As String, ByVal userState As Object)
            ' Lazy creation keeps one callback delegate per operation for this proxy instead of
            ' allocating a new one on every call.
            If (Me.Get_LoyaltyPointsOperationCompleted Is Nothing) Then
                ' Bound to this instance's OnGet_LoyaltyPointsOperationCompleted.
                Me.Get_LoyaltyPointsOperationCompleted = AddressOf Me.OnGet_LoyaltyPointsOperationCompleted
            End If
            ' Returns at once. The Single balance arrives later inside
            ' Get_LoyaltyPointsCompletedEventArgs and not as a return value.
            Me.InvokeAsync("Get_LoyaltyPoints", New Object() {ClientID, SecurityCode, StoreID, CustomerID}, Me.Get_LoyaltyPointsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Callback for Get_LoyaltyPointsAsync. It raises Get_LoyaltyPointsCompleted with the raw
        ''' results wrapped in typed event args.
        ''' </summary>
        Private Sub OnGet_LoyaltyPointsOperationCompleted(ByVal arg As Object)
            ' Skips all work when no handler is attached to Get_LoyaltyPointsCompleted.
            If (Not (Me.Get_LoyaltyPointsCompletedEvent) Is Nothing) Then
                ' Unboxes the completion data that the framework passed as Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Cancelled is True only for a call that was cancelled through its userState. In
                ' that case the results should not be read.
                RaiseEvent Get_LoyaltyPointsCompleted(Me, New Get_LoyaltyPointsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/Send_LoyaltyData", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Send_LoyaltyData(ByVal ClientID As String, ByVal SecurityCode As String, ByVal DataFormat As String, ByVal WSDataSet As System.Data.DataSet, ByVal StoreID As String) As Integer
            ' The proxy serializes WSDataSet into the request body as XML without compressing it.
            ' A DataSet with many rows therefore makes a correspondingly large SOAP message.
            Dim results() As Object = Me.Invoke("Send_LoyaltyData", New Object() {ClientID, SecurityCode, DataFormat, WSDataSet, StoreID})
            ' For an Object source, CType to Integer converts Nothing to 0. A missing result
            ' therefore reads as 0 rather than raising an error.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub Send_LoyaltyDataAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal DataFormat As String, ByVal WSDataSet As System.Data.DataSet, ByVal StoreID As String)
            ' Forwarding overload with no user state, which gives the caller no handle for
            ' cancelling this upload.
            Me.Send_LoyaltyDataAsync(ClientID, SecurityCode, DataFormat, WSDataSet, StoreID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub Send_LoyaltyDataAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal DataFormat As String, ByVal WSDataSet As System.Data.DataSet, ByVal StoreID As String, ByVal userState As Object)
            ' Send_LoyaltyData has its own callback field, separate from those of the other
            ' operations.
            If (Me.Send_LoyaltyDataOperationCompleted Is Nothing) Then
                ' The delegate is created once and reused by later uploads from this proxy.
                Me.Send_LoyaltyDataOperationCompleted = AddressOf Me.OnSend_LoyaltyDataOperationCompleted
            End If
            ' The DataSet reference is placed into the argument array for the background request.
            ' Changing its rows before the completion event fires may change what gets serialized.
            Me.InvokeAsync("Send_LoyaltyData", New Object() {ClientID, SecurityCode, DataFormat, WSDataSet, StoreID}, Me.Send_LoyaltyDataOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Callback for Send_LoyaltyDataAsync that raises Send_LoyaltyDataCompleted carrying the
        ''' service's Integer reply.
        ''' </summary>
        Private Sub OnSend_LoyaltyDataOperationCompleted(ByVal arg As Object)
            ' No subscriber means the upload's outcome, including any fault, goes unseen.
            If (Not (Me.Send_LoyaltyDataCompletedEvent) Is Nothing) Then
                ' Casts the framework-supplied state object back to InvokeCompletedEventArgs.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds the Integer reply in its first slot. Error and Cancelled must be
                ' checked first.
                RaiseEvent Send_LoyaltyDataCompleted(Me, New Send_LoyaltyDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/Send_LoyaltyPoints", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Send_LoyaltyPoints(ByVal ClientID As String, ByVal SecurityCode As String, ByVal StoreID As String, ByVal CustomerID As String, ByVal AddOrRedeem As String, ByVal LoyaltyPoints As Single) As Integer
            ' LoyaltyPoints travels as a Single with about seven significant digits. AddOrRedeem
            ' is passed through unchecked, so no value is rejected on this side.
            Dim results() As Object = Me.Invoke("Send_LoyaltyPoints", New Object() {ClientID, SecurityCode, StoreID, CustomerID, AddOrRedeem, LoyaltyPoints})
            ' As with the other Integer operations, a Nothing result converts to 0 instead of
            ' failing.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub Send_LoyaltyPointsAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal StoreID As String, ByVal CustomerID As String, ByVal AddOrRedeem As String, ByVal LoyaltyPoints As Single)
            ' Forwards with userState Nothing, so this points update cannot be singled out for
            ' cancellation.
            Me.Send_LoyaltyPointsAsync(ClientID, SecurityCode, StoreID, CustomerID, AddOrRedeem, LoyaltyPoints, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub Send_LoyaltyPointsAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal StoreID As String, ByVal CustomerID As String, ByVal AddOrRedeem As String, ByVal LoyaltyPoints As Single, ByVal userState As Object)
            ' Caches the completion delegate for Send_LoyaltyPoints on first use.
            If (Me.Send_LoyaltyPointsOperationCompleted Is Nothing) Then
                ' Bound to this proxy's own callback method.
                Me.Send_LoyaltyPointsOperationCompleted = AddressOf Me.OnSend_LoyaltyPointsOperationCompleted
            End If
            ' The Single LoyaltyPoints value is boxed into the argument array. It goes out in the
            ' same sixth position as in the synchronous call, after AddOrRedeem.
            Me.InvokeAsync("Send_LoyaltyPoints", New Object() {ClientID, SecurityCode, StoreID, CustomerID, AddOrRedeem, LoyaltyPoints}, Me.Send_LoyaltyPointsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Callback for Send_LoyaltyPointsAsync that raises Send_LoyaltyPointsCompleted.
        ''' </summary>
        Private Sub OnSend_LoyaltyPointsOperationCompleted(ByVal arg As Object)
            ' A points change sent with no handler attached gives the caller no way to learn
            ' whether the service accepted it.
            If (Not (Me.Send_LoyaltyPointsCompletedEvent) Is Nothing) Then
                ' Unboxes the completion data.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the Integer reply, any error, the cancel flag and the caller's state for
                ' the handler.
                RaiseEvent Send_LoyaltyPointsCompleted(Me, New Send_LoyaltyPointsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/Send_Awake", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Send_Awake(ByVal ClientID As String, ByVal SecurityCode As String, ByVal DataFormat As String, ByVal sStoreID As String, ByVal myIdentity As String, ByVal datetimestamp As String, ByVal TotalRecords As String, ByVal UnSyncedRecords As String, ByVal DateLastRecord As String, ByVal DateLastSyncedRecord As String, ByVal AppVersion As String) As Integer
            ' Every count and date here is a string, so the caller decides their formatting.
            ' Nothing in this method converts or validates them.
            Dim results() As Object = Me.Invoke("Send_Awake", New Object() {ClientID, SecurityCode, DataFormat, sStoreID, myIdentity, datetimestamp, TotalRecords, UnSyncedRecords, DateLastRecord, DateLastSyncedRecord, AppVersion})
            ' The Integer reply passes through unchanged. A Nothing result would read as 0.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub Send_AwakeAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal DataFormat As String, ByVal sStoreID As String, ByVal myIdentity As String, ByVal datetimestamp As String, ByVal TotalRecords As String, ByVal UnSyncedRecords As String, ByVal DateLastRecord As String, ByVal DateLastSyncedRecord As String, ByVal AppVersion As String)
            ' All eleven string parameters are forwarded in order. For example, swapping
            ' TotalRecords and UnSyncedRecords would still compile but would report the counts
            ' reversed.
            Me.Send_AwakeAsync(ClientID, SecurityCode, DataFormat, sStoreID, myIdentity, datetimestamp, TotalRecords, UnSyncedRecords, DateLastRecord, DateLastSyncedRecord, AppVersion, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub Send_AwakeAsync(ByVal ClientID As String, ByVal SecurityCode As String, ByVal DataFormat As String, ByVal sStoreID As String, ByVal myIdentity As String, ByVal datetimestamp As String, ByVal TotalRecords As String, ByVal UnSyncedRecords As String, ByVal DateLastRecord As String, ByVal DateLastSyncedRecord As String, ByVal AppVersion As String, ByVal userState As Object)
            ' Send_Awake gets its own cached callback, created on the first async call.
            If (Me.Send_AwakeOperationCompleted Is Nothing) Then
                ' Bound to OnSend_AwakeOperationCompleted on this instance.
                Me.Send_AwakeOperationCompleted = AddressOf Me.OnSend_AwakeOperationCompleted
            End If
            ' The eleven values go into the array in the same order as the synchronous Send_Awake,
            ' since Invoke matches them to the message by position.
            Me.InvokeAsync("Send_Awake", New Object() {ClientID, SecurityCode, DataFormat, sStoreID, myIdentity, datetimestamp, TotalRecords, UnSyncedRecords, DateLastRecord, DateLastSyncedRecord, AppVersion}, Me.Send_AwakeOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Callback for Send_AwakeAsync that raises Send_AwakeCompleted with the service's Integer
        ''' reply.
        ''' </summary>
        Private Sub OnSend_AwakeOperationCompleted(ByVal arg As Object)
            ' When nothing subscribes, a failed call goes unnoticed because no exception is thrown
            ' in async mode.
            If (Not (Me.Send_AwakeCompletedEvent) Is Nothing) Then
                ' Recovers the InvokeCompletedEventArgs passed as Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Builds Send_AwakeCompletedEventArgs from the four parts of the completion.
                RaiseEvent Send_AwakeCompleted(Me, New Send_AwakeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/Get_QuestUpdates", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Get_QuestUpdates() As QuestUpdate()
            ' New Object(-1) {} is an empty array with upper bound -1 and length 0. The operation
            ' takes no parameters, and the argument count must still match the signature.
            Dim results() As Object = Me.Invoke("Get_QuestUpdates", New Object(-1) {})
            ' An absent result element deserializes to Nothing rather than an empty array, so test
            ' for Nothing before iterating the QuestUpdate array.
            Return CType(results(0),QuestUpdate())
        End Function
        
        '''<remarks/>
        Public Overloads Sub Get_QuestUpdatesAsync()
            ' Starts the parameterless fetch with no user state.
            Me.Get_QuestUpdatesAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub Get_QuestUpdatesAsync(ByVal userState As Object)
            ' Get_QuestUpdates has its own callback field, so its completions stay separate from
            ' those of Get_QuestUpdatesByTitle.
            If (Me.Get_QuestUpdatesOperationCompleted Is Nothing) Then
                ' Cached for reuse by later calls from this proxy.
                Me.Get_QuestUpdatesOperationCompleted = AddressOf Me.OnGet_QuestUpdatesOperationCompleted
            End If
            ' The empty argument array matches the parameterless operation, as in the synchronous
            ' call.
            Me.InvokeAsync("Get_QuestUpdates", New Object(-1) {}, Me.Get_QuestUpdatesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Callback for Get_QuestUpdatesAsync that raises Get_QuestUpdatesCompleted with the
        ''' QuestUpdate array wrapped in typed args.
        ''' </summary>
        Private Sub OnGet_QuestUpdatesOperationCompleted(ByVal arg As Object)
            ' Does nothing when no handler is attached.
            If (Not (Me.Get_QuestUpdatesCompletedEvent) Is Nothing) Then
                ' Casts the framework's completion object back to its real type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results(0) inside the args can be Nothing, as in the synchronous call.
                RaiseEvent Get_QuestUpdatesCompleted(Me, New Get_QuestUpdatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/Get_QuestUpdatesByTitle", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Get_QuestUpdatesByTitle(ByVal Title As String) As QuestUpdate()
            ' Title is the only argument and is sent as given. No trimming or matching rules are
            ' applied on this side.
            Dim results() As Object = Me.Invoke("Get_QuestUpdatesByTitle", New Object() {Title})
            ' As with Get_QuestUpdates, the array may be Nothing when the response carries no
            ' result element.
            Return CType(results(0),QuestUpdate())
        End Function
        
        '''<remarks/>
        Public Overloads Sub Get_QuestUpdatesByTitleAsync(ByVal Title As String)
            ' Forwards the title with no user state attached.
            Me.Get_QuestUpdatesByTitleAsync(Title, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub Get_QuestUpdatesByTitleAsync(ByVal Title As String, ByVal userState As Object)
            ' Uses a separate callback field from the unfiltered Get_QuestUpdates, so the two
            ' fetches raise different events.
            If (Me.Get_QuestUpdatesByTitleOperationCompleted Is Nothing) Then
                ' Created on the first call and reused afterward.
                Me.Get_QuestUpdatesByTitleOperationCompleted = AddressOf Me.OnGet_QuestUpdatesByTitleOperationCompleted
            End If
            ' The single Title value goes into a one-element argument array for the background
            ' request.
            Me.InvokeAsync("Get_QuestUpdatesByTitle", New Object() {Title}, Me.Get_QuestUpdatesByTitleOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Callback for Get_QuestUpdatesByTitleAsync that raises Get_QuestUpdatesByTitleCompleted.
        ''' </summary>
        Private Sub OnGet_QuestUpdatesByTitleOperationCompleted(ByVal arg As Object)
            ' Skips event construction when nobody subscribed.
            If (Not (Me.Get_QuestUpdatesByTitleCompletedEvent) Is Nothing) Then
                ' Unboxes the completion data from InvokeAsync.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The caller's UserState is handed back, so concurrent lookups for different
                ' titles can be told apart if each call passes a distinct state.
                RaiseEvent Get_QuestUpdatesByTitleCompleted(Me, New Get_QuestUpdatesByTitleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/Send_QuestUpdateDone", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub Send_QuestUpdateDone(ByVal PosQuestUpdateQueueId As Long)
            ' The operation returns no value, but the call still blocks until the response arrives
            ' and throws on a fault.
            Me.Invoke("Send_QuestUpdateDone", New Object() {PosQuestUpdateQueueId})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub Send_QuestUpdateDoneAsync(ByVal PosQuestUpdateQueueId As Long)
            ' Forwards the queue id as a Long with no user state.
            Me.Send_QuestUpdateDoneAsync(PosQuestUpdateQueueId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub Send_QuestUpdateDoneAsync(ByVal PosQuestUpdateQueueId As Long, ByVal userState As Object)
            ' The Send_QuestUpdateDone callback field is filled on first use.
            If (Me.Send_QuestUpdateDoneOperationCompleted Is Nothing) Then
                ' Bound to this proxy's completion method.
                Me.Send_QuestUpdateDoneOperationCompleted = AddressOf Me.OnSend_QuestUpdateDoneOperationCompleted
            End If
            ' The Long id is boxed into a one-element array. The operation returns nothing, so the
            ' completion reports only success, failure or cancellation.
            Me.InvokeAsync("Send_QuestUpdateDone", New Object() {PosQuestUpdateQueueId}, Me.Send_QuestUpdateDoneOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Callback for Send_QuestUpdateDoneAsync. It raises Send_QuestUpdateDoneCompleted without
        ''' any typed result wrapper.
        ''' </summary>
        Private Sub OnSend_QuestUpdateDoneOperationCompleted(ByVal arg As Object)
            ' Without a subscriber, a failure to mark the queue entry goes unseen.
            If (Not (Me.Send_QuestUpdateDoneCompletedEvent) Is Nothing) Then
                ' The Results array in invokeArgs is not passed on, because there is no return
                ' value to carry.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Since the operation returns nothing, plain AsyncCompletedEventArgs carries only
                ' the error, the cancel flag and the user state.
                RaiseEvent Send_QuestUpdateDoneCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/RequestLease", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RequestLease(ByVal UniqueId As String, ByVal Challenge As String, ByVal Version As String) As LiveLinkResponse
            ' UniqueId is the same kind of identifier passed first to both Send_POSData2 overloads
            ' and to RetrieveMessage.
            Dim results() As Object = Me.Invoke("RequestLease", New Object() {UniqueId, Challenge, Version})
            ' The LiveLinkResponse result may be Nothing if the response has no result element, so
            ' callers should check it before use.
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RequestLeaseAsync(ByVal UniqueId As String, ByVal Challenge As String, ByVal Version As String)
            ' Starts the lease request with no user state attached.
            Me.RequestLeaseAsync(UniqueId, Challenge, Version, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RequestLeaseAsync(ByVal UniqueId As String, ByVal Challenge As String, ByVal Version As String, ByVal userState As Object)
            ' RequestLease keeps its own cached callback field.
            If (Me.RequestLeaseOperationCompleted Is Nothing) Then
                ' The delegate is bound once to this instance's completion method.
                Me.RequestLeaseOperationCompleted = AddressOf Me.OnRequestLeaseOperationCompleted
            End If
            ' UniqueId, Challenge and Version are sent in the same order as the synchronous
            ' RequestLease.
            Me.InvokeAsync("RequestLease", New Object() {UniqueId, Challenge, Version}, Me.RequestLeaseOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Callback for RequestLeaseAsync that raises RequestLeaseCompleted with the
        ''' LiveLinkResponse inside typed args.
        ''' </summary>
        Private Sub OnRequestLeaseOperationCompleted(ByVal arg As Object)
            ' Skips the event when no handler is attached.
            If (Not (Me.RequestLeaseCompletedEvent) Is Nothing) Then
                ' Recovers the completion data boxed as Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers must check Error and Cancelled before reading the response.
                RaiseEvent RequestLeaseCompleted(Me, New RequestLeaseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/SendElectronicOrder", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>  _
        Public Function SendElectronicOrder(ByVal orderNumber As Long, ByVal entityId As Integer) As Boolean
            ' The Boolean is whatever the service returned. Transport failures and SOAP faults are
            ' thrown, not reported as False.
            Dim results() As Object = Me.Invoke("SendElectronicOrder", New Object() {orderNumber, entityId})
            ' Because CType converts a Nothing Object to False, an empty result element would look
            ' the same as an explicit False reply.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SendElectronicOrderAsync(ByVal orderNumber As Long, ByVal entityId As Integer)
            ' Forwards order number and entity id with no user state.
            Me.SendElectronicOrderAsync(orderNumber, entityId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SendElectronicOrderAsync(ByVal orderNumber As Long, ByVal entityId As Integer, ByVal userState As Object)
            ' SendElectronicOrder gets its own callback field, created on the first async call.
            If (Me.SendElectronicOrderOperationCompleted Is Nothing) Then
                ' Bound to this proxy's OnSendElectronicOrderOperationCompleted.
                Me.SendElectronicOrderOperationCompleted = AddressOf Me.OnSendElectronicOrderOperationCompleted
            End If
            ' The Long and the Integer are boxed into the argument array in declared order.
            Me.InvokeAsync("SendElectronicOrder", New Object() {orderNumber, entityId}, Me.SendElectronicOrderOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Callback for SendElectronicOrderAsync that raises SendElectronicOrderCompleted with the
        ''' Boolean reply wrapped in typed args.
        ''' </summary>
        Private Sub OnSendElectronicOrderOperationCompleted(ByVal arg As Object)
            ' Without a handler, the outcome of the order submission is lost.
            If (Not (Me.SendElectronicOrderCompletedEvent) Is Nothing) Then
                ' Casts the framework-supplied state back to InvokeCompletedEventArgs.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes Results, Error, Cancelled and UserState through unchanged.
                RaiseEvent SendElectronicOrderCompleted(Me, New SendElectronicOrderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/SendPosDataCompressed", RequestElementName:="SendPosDataCompressed", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseElementName:="SendPosDataCompressedResponse", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Send_POSData2(ByVal UniqueId As String, ByVal SessionKey As String, ByVal DataFormat As String, <System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal CompressedDataSet() As Byte, ByVal StoreID As Integer, ByVal POSType As String) As <System.Xml.Serialization.XmlElement("SendPosDataCompressedResult")> LiveLinkResponse
            ' This overload has no MessageName, so "Send_POSData2" resolves to it and goes out as
            ' the SendPosDataCompressed element with the bytes base64-encoded. Nothing is
            ' compressed here, so CompressedDataSet must already hold the compressed payload.
            ' Base64 turns n bytes into about 4n/3 characters on the wire; for example, 3,000
            ' bytes become 4,000 characters.
            Dim results() As Object = Me.Invoke("Send_POSData2", New Object() {UniqueId, SessionKey, DataFormat, CompressedDataSet, StoreID, POSType})
            ' The response element is read as SendPosDataCompressedResult and may deserialize to
            ' Nothing.
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub Send_POSData2Async(ByVal UniqueId As String, ByVal SessionKey As String, ByVal DataFormat As String, ByVal CompressedDataSet() As Byte, ByVal StoreID As Integer, ByVal POSType As String)
            ' Forwards to the compressed-upload async overload with no user state.
            Me.Send_POSData2Async(UniqueId, SessionKey, DataFormat, CompressedDataSet, StoreID, POSType, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub Send_POSData2Async(ByVal UniqueId As String, ByVal SessionKey As String, ByVal DataFormat As String, ByVal CompressedDataSet() As Byte, ByVal StoreID As Integer, ByVal POSType As String, ByVal userState As Object)
            ' This callback field serves only the compressed upload. The DataSet upload uses
            ' Send_POSData21OperationCompleted instead.
            If (Me.Send_POSData2OperationCompleted Is Nothing) Then
                ' Bound once to OnSend_POSData2OperationCompleted.
                Me.Send_POSData2OperationCompleted = AddressOf Me.OnSend_POSData2OperationCompleted
            End If
            ' This uses the same "Send_POSData2" message name as the synchronous compressed call,
            ' so it also goes out as SendPosDataCompressed.
            Me.InvokeAsync("Send_POSData2", New Object() {UniqueId, SessionKey, DataFormat, CompressedDataSet, StoreID, POSType}, Me.Send_POSData2OperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Callback for the compressed upload that raises Send_POSData2Completed, never
        ''' Send_POSData21Completed.
        ''' </summary>
        Private Sub OnSend_POSData2OperationCompleted(ByVal arg As Object)
            ' Skips the work when no handler is attached to the compressed-upload event.
            If (Not (Me.Send_POSData2CompletedEvent) Is Nothing) Then
                ' Unboxes the completion data.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the LiveLinkResponse reply for handlers of the compressed upload.
                RaiseEvent Send_POSData2Completed(Me, New Send_POSData2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.WebMethodAttribute(MessageName:="Send_POSData21"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/SendPosData", RequestElementName:="SendPosData", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseElementName:="SendPosDataResponse", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Send_POSData2(ByVal UniqueId As String, ByVal SessionKey As String, ByVal DataFormat As String, ByVal WSDataSet As System.Data.DataSet, ByVal StoreID As Integer, ByVal POSType As String) As <System.Xml.Serialization.XmlElement("SendPosDataResult")> LiveLinkResponse
            ' The name given to Invoke is the MessageName "Send_POSData21", not the method name.
            ' Both overloads are called Send_POSData2, and the proxy tells them apart only by
            ' message name. Passing "Send_POSData2" here would bind the arguments to the
            ' compressed overload's SendPosDataCompressed mapping instead of SendPosData.
            Dim results() As Object = Me.Invoke("Send_POSData21", New Object() {UniqueId, SessionKey, DataFormat, WSDataSet, StoreID, POSType})
            ' The reply is read from the SendPosDataResult element and can be Nothing when that
            ' element is absent.
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub Send_POSData21Async(ByVal UniqueId As String, ByVal SessionKey As String, ByVal DataFormat As String, ByVal WSDataSet As System.Data.DataSet, ByVal StoreID As Integer, ByVal POSType As String)
            ' The DataSet upload's async methods carry the 21 suffix, so callers choose this path
            ' by name and must subscribe to Send_POSData21Completed to see its result.
            Me.Send_POSData21Async(UniqueId, SessionKey, DataFormat, WSDataSet, StoreID, POSType, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub Send_POSData21Async(ByVal UniqueId As String, ByVal SessionKey As String, ByVal DataFormat As String, ByVal WSDataSet As System.Data.DataSet, ByVal StoreID As Integer, ByVal POSType As String, ByVal userState As Object)
            ' Kept separate from the compressed upload's field, so each upload kind keeps its own
            ' callback.
            If (Me.Send_POSData21OperationCompleted Is Nothing) Then
                ' Bound to OnSend_POSData21OperationCompleted on this instance.
                Me.Send_POSData21OperationCompleted = AddressOf Me.OnSend_POSData21OperationCompleted
            End If
            ' The async DataSet upload also uses the "Send_POSData21" message name. It has its own
            ' callback field and completion event, kept apart from the compressed overload's.
            Me.InvokeAsync("Send_POSData21", New Object() {UniqueId, SessionKey, DataFormat, WSDataSet, StoreID, POSType}, Me.Send_POSData21OperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Callback for Send_POSData21Async that raises Send_POSData21Completed with the
        ''' LiveLinkResponse.
        ''' </summary>
        Private Sub OnSend_POSData21OperationCompleted(ByVal arg As Object)
            ' A handler attached only to Send_POSData2Completed will not hear about DataSet
            ' uploads, because this event is checked instead.
            If (Not (Me.Send_POSData21CompletedEvent) Is Nothing) Then
                ' Recovers the InvokeCompletedEventArgs from the boxed state.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Builds Send_POSData21CompletedEventArgs from the completion's four parts.
                RaiseEvent Send_POSData21Completed(Me, New Send_POSData21CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/RetrieveMessageWithDataSet", RequestElementName:="RetrieveMessageWithDataSet", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseElementName:="RetrieveMessageWithDataSetResponse", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetrieveMessage(ByVal UniqueId As String, ByVal SessionKey As String, ByVal MessageId As Integer, ByVal ClientResponse As Integer, <System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal CompressedDataSet() As Byte) As <System.Xml.Serialization.XmlElement("RetrieveMessageWithDataSetResult")> LiveLinkResponse
            ' On the wire this operation is RetrieveMessageWithDataSet, set by the element names
            ' on the attribute. Invoke still finds the mapping through the method name
            ' "RetrieveMessage", so renaming the method means changing this string too.
            ' CompressedDataSet is sent base64-encoded exactly as given.
            Dim results() As Object = Me.Invoke("RetrieveMessage", New Object() {UniqueId, SessionKey, MessageId, ClientResponse, CompressedDataSet})
            ' The reply comes from the RetrieveMessageWithDataSetResult element and may be
            ' Nothing. MessageId and ClientResponse are sent as given, without range checks here.
            Return CType(results(0),LiveLinkResponse)
        End Function
        
    End Class
    
End Namespace
