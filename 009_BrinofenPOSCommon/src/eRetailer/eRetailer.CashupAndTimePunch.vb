' Forwards requests to a SOAP web service and returns each reply as a LiveLinkResponse. Most
' operations have three members: a blocking function that calls Invoke and casts the first result,
' a short async overload that forwards with a Nothing user state, and a full async overload that
' calls InvokeAsync with a completion callback created on first use. When a request finishes, that
' callback wraps the protocol's InvokeCompletedEventArgs in an operation-specific event-args
' object and raises the matching Completed event, but only if a handler is attached. Method-name
' strings, parameter arrays and SOAP attributes must stay aligned, because the message is built
' from the named method's signature and filled by position. Every call sends uniqueId and
' sessionKey first.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace eRetailer
    
    Partial Public Class eRetailer
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Overloads Sub GetUserWithJobsAndRolesAsync(ByVal UniqueId As String, ByVal SessionKey As String, ByVal sEntityID As Integer, ByVal userState As Object)
            ' The completion delegate is created on the first async call and kept in the field, so
            ' later calls reuse the same instance instead of allocating a new one each time.
            If (Me.GetUserWithJobsAndRolesOperationCompleted Is Nothing) Then
                Me.GetUserWithJobsAndRolesOperationCompleted = AddressOf Me.OnGetUserWithJobsAndRolesOperationCompleted
            End If
            ' InvokeAsync returns at once. The request runs in the background, and the callback is
            ' posted through the synchronization context captured at this point, so a call started
            ' on a UI thread reports back on that thread. The array is matched to the web method's
            ' parameters by position: UniqueId, SessionKey, then sEntityID.
            Me.InvokeAsync("GetUserWithJobsAndRoles", New Object() {UniqueId, SessionKey, sEntityID}, Me.GetUserWithJobsAndRolesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the protocol's completion notice. The arg is an InvokeCompletedEventArgs that
        ''' carries the results array, any error, the cancelled flag and the caller's user state.
        ''' </summary>
        Private Sub OnGetUserWithJobsAndRolesOperationCompleted(ByVal arg As Object)
            ' Visual Basic creates this hidden backing field for the event. It is Nothing while no
            ' handler is attached, and in that case no event-args object is built.
            If (Not (Me.GetUserWithJobsAndRolesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw results array is passed on unread, and the event-args type decides how
                ' its first element is exposed. An error or a cancellation travels inside the args
                ' instead of being thrown here.
                RaiseEvent GetUserWithJobsAndRolesCompleted(Me, New GetUserWithJobsAndRolesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/GetJobsAndRoles", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetJobsAndRoles(ByVal UniqueId As String, ByVal SessionKey As String) As LiveLinkResponse
            ' Invoke blocks the calling thread until the reply arrives or the request fails. A
            ' SOAP fault from the server surfaces as a SoapException and a transport failure as a
            ' WebException, and both propagate straight to the caller.
            Dim results() As Object = Me.Invoke("GetJobsAndRoles", New Object() {UniqueId, SessionKey})
            ' The returned array holds the web method's return value at index 0, followed by any
            ' out parameters; with none here it has one element. CType from Object to a class acts
            ' as a reference cast, so a Nothing element yields Nothing and any other type throws
            ' InvalidCastException.
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetJobsAndRolesAsync(ByVal UniqueId As String, ByVal SessionKey As String)
            ' Passing Nothing as the user state leaves the caller no distinct token to tell this
            ' call apart in the Completed handler or to target it with CancelAsync.
            Me.GetJobsAndRolesAsync(UniqueId, SessionKey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetJobsAndRolesAsync(ByVal UniqueId As String, ByVal SessionKey As String, ByVal userState As Object)
            ' Every GetJobsAndRoles async call on this instance reports through this one delegate.
            ' Only the user state distinguishes concurrent calls.
            If (Me.GetJobsAndRolesOperationCompleted Is Nothing) Then
                Me.GetJobsAndRolesOperationCompleted = AddressOf Me.OnGetJobsAndRolesOperationCompleted
            End If
            ' Only two arguments are sent, with no entity ID, unlike most operations here. The
            ' order must match the web method signature: UniqueId, then SessionKey.
            Me.InvokeAsync("GetJobsAndRoles", New Object() {UniqueId, SessionKey}, Me.GetJobsAndRolesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetJobsAndRolesOperationCompleted(ByVal arg As Object)
            ' When no handler is subscribed, the call completes silently, and that includes any
            ' error it carried.
            If (Not (Me.GetJobsAndRolesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied across in that constructor
                ' order. Swapping them would still compile but would misreport the outcome.
                RaiseEvent GetJobsAndRolesCompleted(Me, New GetJobsAndRolesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/GetProductionInfo", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProductionInfo(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal projectionDate As Date) As LiveLinkResponse
            ' projectionDate is sent as an XML dateTime. By default a Local value carries its UTC
            ' offset, a Utc value ends in Z, and an Unspecified value has no offset. So the Kind
            ' of the Date decides what the server receives; for example, 2:30 PM Local on a UTC+2
            ' machine goes out ending in +02:00.
            Dim results() As Object = Me.Invoke("GetProductionInfo", New Object() {uniqueId, sessionKey, entityID, projectionDate})
            ' The cast result is whatever the server put in the response element. It can be
            ' Nothing if that element was empty or nil.
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetProductionInfoAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal projectionDate As Date)
            ' A convenience overload that adds a Nothing user state. The Completed handler then
            ' sees Nothing in UserState for this call.
            Me.GetProductionInfoAsync(uniqueId, sessionKey, entityID, projectionDate, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetProductionInfoAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal projectionDate As Date, ByVal userState As Object)
            ' The first call assigns the delegate and later calls reuse it, so all
            ' GetProductionInfo completions arrive through one handler method.
            If (Me.GetProductionInfoOperationCompleted Is Nothing) Then
                Me.GetProductionInfoOperationCompleted = AddressOf Me.OnGetProductionInfoOperationCompleted
            End If
            ' Four values in signature order: uniqueId, sessionKey, entityID and projectionDate.
            ' The date is serialized with the same Kind rules as the blocking call.
            Me.InvokeAsync("GetProductionInfo", New Object() {uniqueId, sessionKey, entityID, projectionDate}, Me.GetProductionInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProductionInfoOperationCompleted(ByVal arg As Object)
            ' When no listener is attached, the completion is ignored and the result is discarded.
            If (Not (Me.GetProductionInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event-args object gets the whole results array, not just index 0. How the
                ' reply is read is left to that type.
                RaiseEvent GetProductionInfoCompleted(Me, New GetProductionInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/RetrieveFile", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetrieveFile(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal messageId As Integer) As LiveLinkResponse
            ' messageId is the fourth argument. The reply is the same LiveLinkResponse type that
            ' every function here returns, so whatever the server sends back is read from that
            ' object, not from a stream.
            Dim results() As Object = Me.Invoke("RetrieveFile", New Object() {uniqueId, sessionKey, entityID, messageId})
            ' The index-0 cast behaves as in the other blocking calls: a Nothing element yields
            ' Nothing, and a mismatched type throws InvalidCastException.
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RetrieveFileAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal messageId As Integer)
            ' Forwards with a Nothing user state. Two overlapping RetrieveFile calls made this way
            ' cannot be told apart in the handler.
            Me.RetrieveFileAsync(uniqueId, sessionKey, entityID, messageId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RetrieveFileAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal messageId As Integer, ByVal userState As Object)
            ' The delegate is created only once per proxy instance.
            If (Me.RetrieveFileOperationCompleted Is Nothing) Then
                Me.RetrieveFileOperationCompleted = AddressOf Me.OnRetrieveFileOperationCompleted
            End If
            ' entityID and messageId are both Integer, so swapping them in this array would
            ' compile and serialize without complaint, but the server would read each as the
            ' other.
            Me.InvokeAsync("RetrieveFile", New Object() {uniqueId, sessionKey, entityID, messageId}, Me.RetrieveFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetrieveFileOperationCompleted(ByVal arg As Object)
            ' This checks the backing field of RetrieveFileCompleted, so attaching a handler after
            ' the call starts but before it finishes still receives the event.
            If (Not (Me.RetrieveFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A failed request still raises the event; the failure arrives in invokeArgs.Error
                ' rather than as a thrown exception.
                RaiseEvent RetrieveFileCompleted(Me, New RetrieveFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/GetOfflineCashupSettings", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetOfflineCashupSettings(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal currentStoreTime As Date) As LiveLinkResponse
            ' currentStoreTime comes from the caller, and nothing here reads the local clock. The
            ' caller therefore controls which moment the server sees, including its DateTime Kind.
            Dim results() As Object = Me.Invoke("GetOfflineCashupSettings", New Object() {uniqueId, sessionKey, entityID, currentStoreTime})
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetOfflineCashupSettingsAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal currentStoreTime As Date)
            ' Short overload; it forwards all four values unchanged and adds Nothing as the user
            ' state.
            Me.GetOfflineCashupSettingsAsync(uniqueId, sessionKey, entityID, currentStoreTime, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetOfflineCashupSettingsAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal currentStoreTime As Date, ByVal userState As Object)
            ' Lazy assignment of the GetOfflineCashupSettings callback, shared by every async call
            ' of this operation on the instance.
            If (Me.GetOfflineCashupSettingsOperationCompleted Is Nothing) Then
                Me.GetOfflineCashupSettingsOperationCompleted = AddressOf Me.OnGetOfflineCashupSettingsOperationCompleted
            End If
            ' The argument order matches the blocking GetOfflineCashupSettings: uniqueId,
            ' sessionKey, entityID, currentStoreTime.
            Me.InvokeAsync("GetOfflineCashupSettings", New Object() {uniqueId, sessionKey, entityID, currentStoreTime}, Me.GetOfflineCashupSettingsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetOfflineCashupSettingsOperationCompleted(ByVal arg As Object)
            ' No event-args object is allocated unless a handler has subscribed.
            If (Not (Me.GetOfflineCashupSettingsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetOfflineCashupSettingsCompleted(Me, New GetOfflineCashupSettingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/GetOfflineCashupInfo", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetOfflineCashupInfo(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal currentStoreTime As Date) As LiveLinkResponse
            ' Sends the same four values as GetOfflineCashupSettings but names a different web
            ' method. Only the method-name string and the SOAP action distinguish the two
            ' requests.
            Dim results() As Object = Me.Invoke("GetOfflineCashupInfo", New Object() {uniqueId, sessionKey, entityID, currentStoreTime})
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetOfflineCashupInfoAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal currentStoreTime As Date)
            ' Short overload with a Nothing user state.
            Me.GetOfflineCashupInfoAsync(uniqueId, sessionKey, entityID, currentStoreTime, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetOfflineCashupInfoAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal currentStoreTime As Date, ByVal userState As Object)
            ' Creates the GetOfflineCashupInfo callback on first use and keeps it for later calls.
            If (Me.GetOfflineCashupInfoOperationCompleted Is Nothing) Then
                Me.GetOfflineCashupInfoOperationCompleted = AddressOf Me.OnGetOfflineCashupInfoOperationCompleted
            End If
            ' If the name string here differs from the blocking method's name, the protocol cannot
            ' find the matching SOAP metadata, so the two must stay identical.
            Me.InvokeAsync("GetOfflineCashupInfo", New Object() {uniqueId, sessionKey, entityID, currentStoreTime}, Me.GetOfflineCashupInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetOfflineCashupInfoOperationCompleted(ByVal arg As Object)
            ' Raises nothing when no handler is attached.
            If (Not (Me.GetOfflineCashupInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetOfflineCashupInfoCompleted(Me, New GetOfflineCashupInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/GetOfflineCashupInfoByID", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetOfflineCashupInfoByID(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal currentStoreTime As Date, ByVal id As Integer) As LiveLinkResponse
            ' Same as GetOfflineCashupInfo plus id, which goes last at index 4. The array
            ' therefore has five elements.
            Dim results() As Object = Me.Invoke("GetOfflineCashupInfoByID", New Object() {uniqueId, sessionKey, entityID, currentStoreTime, id})
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetOfflineCashupInfoByIDAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal currentStoreTime As Date, ByVal id As Integer)
            ' Forwards the five values with a Nothing user state, so the handler cannot match the
            ' result back to a particular id unless the caller uses the full overload.
            Me.GetOfflineCashupInfoByIDAsync(uniqueId, sessionKey, entityID, currentStoreTime, id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetOfflineCashupInfoByIDAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal currentStoreTime As Date, ByVal id As Integer, ByVal userState As Object)
            If (Me.GetOfflineCashupInfoByIDOperationCompleted Is Nothing) Then
                Me.GetOfflineCashupInfoByIDOperationCompleted = AddressOf Me.OnGetOfflineCashupInfoByIDOperationCompleted
            End If
            ' Passing the id itself, or an object holding it, as userState lets the Completed
            ' handler know which record each reply belongs to when several are in flight.
            Me.InvokeAsync("GetOfflineCashupInfoByID", New Object() {uniqueId, sessionKey, entityID, currentStoreTime, id}, Me.GetOfflineCashupInfoByIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetOfflineCashupInfoByIDOperationCompleted(ByVal arg As Object)
            ' The check and the raise are not synchronized, so a handler removed on another thread
            ' between them can still matter. Keep subscriptions stable while calls are pending.
            If (Not (Me.GetOfflineCashupInfoByIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetOfflineCashupInfoByIDCompleted(Me, New GetOfflineCashupInfoByIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/ValidateTimeBandit", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateTimeBandit(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal userId As Long, ByVal type As SimpleTimePunchType, ByVal clockTime As Date, ByVal jobId As Integer, ByVal breakLength As Integer, ByVal labourDay As Date) As LiveLinkResponse
            ' Ten arguments in signature order, at indexes 0 to 9. labourDay comes last at index
            ' 9, which is the only difference from the ValidateTimePunch array. userId is a Long
            ' sent as xs:long, so a value such as 5,000,000,000, above the Integer limit of
            ' 2,147,483,647, still fits.
            Dim results() As Object = Me.Invoke("ValidateTimeBandit", New Object() {uniqueId, sessionKey, entityID, posType, userId, type, clockTime, jobId, breakLength, labourDay})
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ValidateTimeBanditAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal userId As Long, ByVal type As SimpleTimePunchType, ByVal clockTime As Date, ByVal jobId As Integer, ByVal breakLength As Integer, ByVal labourDay As Date)
            ' Forwards all ten values with a Nothing user state.
            Me.ValidateTimeBanditAsync(uniqueId, sessionKey, entityID, posType, userId, type, clockTime, jobId, breakLength, labourDay, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ValidateTimeBanditAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal userId As Long, ByVal type As SimpleTimePunchType, ByVal clockTime As Date, ByVal jobId As Integer, ByVal breakLength As Integer, ByVal labourDay As Date, ByVal userState As Object)
            ' One delegate serves every ValidateTimeBandit async call on this instance.
            If (Me.ValidateTimeBanditOperationCompleted Is Nothing) Then
                Me.ValidateTimeBanditOperationCompleted = AddressOf Me.OnValidateTimeBanditOperationCompleted
            End If
            ' This array must list the same ten values in the same order as the blocking version.
            ' Swapping jobId and breakLength, both Integer, would compile and serialize, but the
            ' server would read each as the other.
            Me.InvokeAsync("ValidateTimeBandit", New Object() {uniqueId, sessionKey, entityID, posType, userId, type, clockTime, jobId, breakLength, labourDay}, Me.ValidateTimeBanditOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateTimeBanditOperationCompleted(ByVal arg As Object)
            ' Skips building the event args when nobody listens.
            If (Not (Me.ValidateTimeBanditCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results travel unread to ValidateTimeBanditCompletedEventArgs, which exposes the
                ' reply.
                RaiseEvent ValidateTimeBanditCompleted(Me, New ValidateTimeBanditCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/ValidateTimePunch", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateTimePunch(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal userId As Long, ByVal type As SimpleTimePunchType, ByVal clockTime As Date, ByVal jobId As Integer, ByVal breakLength As Integer) As LiveLinkResponse
            ' The type argument is an enum, and XmlSerializer writes enum values by member name
            ' rather than by number by default. Renaming a SimpleTimePunchType member therefore
            ' changes what is sent.
            Dim results() As Object = Me.Invoke("ValidateTimePunch", New Object() {uniqueId, sessionKey, entityID, posType, userId, type, clockTime, jobId, breakLength})
            ' The reply is cast from index 0 like every other blocking call here.
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ValidateTimePunchAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal userId As Long, ByVal type As SimpleTimePunchType, ByVal clockTime As Date, ByVal jobId As Integer, ByVal breakLength As Integer)
            ' Short overload with a Nothing user state for the nine-argument punch validation.
            Me.ValidateTimePunchAsync(uniqueId, sessionKey, entityID, posType, userId, type, clockTime, jobId, breakLength, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ValidateTimePunchAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal userId As Long, ByVal type As SimpleTimePunchType, ByVal clockTime As Date, ByVal jobId As Integer, ByVal breakLength As Integer, ByVal userState As Object)
            ' The callback is assigned once and reused.
            If (Me.ValidateTimePunchOperationCompleted Is Nothing) Then
                Me.ValidateTimePunchOperationCompleted = AddressOf Me.OnValidateTimePunchOperationCompleted
            End If
            ' The nine values run uniqueId through breakLength, with no labourDay, so this array
            ' is one shorter than the ValidateTimeBandit array.
            Me.InvokeAsync("ValidateTimePunch", New Object() {uniqueId, sessionKey, entityID, posType, userId, type, clockTime, jobId, breakLength}, Me.ValidateTimePunchOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateTimePunchOperationCompleted(ByVal arg As Object)
            ' Without a subscriber, the finished call is dropped here.
            If (Not (Me.ValidateTimePunchCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateTimePunchCompleted(Me, New ValidateTimePunchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/AttemptTimePunchOverride", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AttemptTimePunchOverride(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal managerId As Long, ByVal managerPassword As String, ByVal userId As Long, ByVal type As SimpleTimePunchType, ByVal clockTime As Date) As LiveLinkResponse
            ' managerId and managerPassword sit between posType and userId, at indexes 4 and 5.
            ' managerId and userId are both Long, so mixing them up would compile and be sent
            ' without any error here.
            Dim results() As Object = Me.Invoke("AttemptTimePunchOverride", New Object() {uniqueId, sessionKey, entityID, posType, managerId, managerPassword, userId, type, clockTime})
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AttemptTimePunchOverrideAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal managerId As Long, ByVal managerPassword As String, ByVal userId As Long, ByVal type As SimpleTimePunchType, ByVal clockTime As Date)
            ' Forwards the nine values with a Nothing user state.
            Me.AttemptTimePunchOverrideAsync(uniqueId, sessionKey, entityID, posType, managerId, managerPassword, userId, type, clockTime, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AttemptTimePunchOverrideAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal managerId As Long, ByVal managerPassword As String, ByVal userId As Long, ByVal type As SimpleTimePunchType, ByVal clockTime As Date, ByVal userState As Object)
            ' Creates the override callback on first use.
            If (Me.AttemptTimePunchOverrideOperationCompleted Is Nothing) Then
                Me.AttemptTimePunchOverrideOperationCompleted = AddressOf Me.OnAttemptTimePunchOverrideOperationCompleted
            End If
            ' The order must mirror the blocking call exactly: managerPassword is the only String
            ' after posType, but the server reads every slot by position.
            Me.InvokeAsync("AttemptTimePunchOverride", New Object() {uniqueId, sessionKey, entityID, posType, managerId, managerPassword, userId, type, clockTime}, Me.AttemptTimePunchOverrideOperationCompleted, userState)
        End Sub
        
        Private Sub OnAttemptTimePunchOverrideOperationCompleted(ByVal arg As Object)
            ' The event is raised only when a handler is attached.
            If (Not (Me.AttemptTimePunchOverrideCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AttemptTimePunchOverrideCompleted(Me, New AttemptTimePunchOverrideCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/AttemptTimePunchOverrideZkServer", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AttemptTimePunchOverrideZkServer(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal managerId As Long, ByVal userId As Long, ByVal type As SimpleTimePunchType, ByVal time As Date) As LiveLinkResponse
            ' Unlike AttemptTimePunchOverride, this request carries no password and names its
            ' timestamp time rather than clockTime. Its eight values run from uniqueId to time.
            Dim results() As Object = Me.Invoke("AttemptTimePunchOverrideZkServer", New Object() {uniqueId, sessionKey, entityID, posType, managerId, userId, type, time})
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AttemptTimePunchOverrideZkServerAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal managerId As Long, ByVal userId As Long, ByVal type As SimpleTimePunchType, ByVal time As Date)
            ' Short overload that adds a Nothing user state to the eight values.
            Me.AttemptTimePunchOverrideZkServerAsync(uniqueId, sessionKey, entityID, posType, managerId, userId, type, time, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AttemptTimePunchOverrideZkServerAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal managerId As Long, ByVal userId As Long, ByVal type As SimpleTimePunchType, ByVal time As Date, ByVal userState As Object)
            ' One shared delegate for all AttemptTimePunchOverrideZkServer completions.
            If (Me.AttemptTimePunchOverrideZkServerOperationCompleted Is Nothing) Then
                Me.AttemptTimePunchOverrideZkServerOperationCompleted = AddressOf Me.OnAttemptTimePunchOverrideZkServerOperationCompleted
            End If
            ' managerId and userId are adjacent Long values at indexes 4 and 5, so their order
            ' here is easy to break without any compile error.
            Me.InvokeAsync("AttemptTimePunchOverrideZkServer", New Object() {uniqueId, sessionKey, entityID, posType, managerId, userId, type, time}, Me.AttemptTimePunchOverrideZkServerOperationCompleted, userState)
        End Sub
        
        Private Sub OnAttemptTimePunchOverrideZkServerOperationCompleted(ByVal arg As Object)
            ' Nothing is raised when no handler is attached.
            If (Not (Me.AttemptTimePunchOverrideZkServerCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AttemptTimePunchOverrideZkServerCompleted(Me, New AttemptTimePunchOverrideZkServerCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/SendOfflineCashupInfo", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendOfflineCashupInfo(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal compressedOfflineCashupInfo() As Byte) As LiveLinkResponse
            ' The XmlElement attribute with DataType base64Binary makes the serializer write the
            ' byte array as base64 text. Every 3 bytes become 4 characters, so the request grows
            ' by about a third. The bytes are sent as given; this method does no compression.
            Dim results() As Object = Me.Invoke("SendOfflineCashupInfo", New Object() {uniqueId, sessionKey, entityID, compressedOfflineCashupInfo})
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SendOfflineCashupInfoAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal compressedOfflineCashupInfo() As Byte)
            ' Forwards the byte array reference and a Nothing user state. Changing the array's
            ' contents before the send completes could affect what is serialized.
            Me.SendOfflineCashupInfoAsync(uniqueId, sessionKey, entityID, compressedOfflineCashupInfo, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SendOfflineCashupInfoAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal compressedOfflineCashupInfo() As Byte, ByVal userState As Object)
            ' The callback is created lazily and kept for reuse.
            If (Me.SendOfflineCashupInfoOperationCompleted Is Nothing) Then
                Me.SendOfflineCashupInfoOperationCompleted = AddressOf Me.OnSendOfflineCashupInfoOperationCompleted
            End If
            ' The base64 mapping comes from the attribute on the blocking method's parameter, so
            ' this async call inherits it through the shared method name.
            Me.InvokeAsync("SendOfflineCashupInfo", New Object() {uniqueId, sessionKey, entityID, compressedOfflineCashupInfo}, Me.SendOfflineCashupInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendOfflineCashupInfoOperationCompleted(ByVal arg As Object)
            ' The event is raised only for attached handlers.
            If (Not (Me.SendOfflineCashupInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendOfflineCashupInfoCompleted(Me, New SendOfflineCashupInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/SaveTrafficData", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveTrafficData(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal compressedTrafficData() As Byte) As LiveLinkResponse
            ' Uses the same base64 encoding as SendOfflineCashupInfo; for example, a 300-byte
            ' array becomes 400 characters of element text.
            Dim results() As Object = Me.Invoke("SaveTrafficData", New Object() {uniqueId, sessionKey, entityID, compressedTrafficData})
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SaveTrafficDataAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal compressedTrafficData() As Byte)
            ' Short overload with a Nothing user state.
            Me.SaveTrafficDataAsync(uniqueId, sessionKey, entityID, compressedTrafficData, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveTrafficDataAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal compressedTrafficData() As Byte, ByVal userState As Object)
            ' Assigns the SaveTrafficData callback on the first async call.
            If (Me.SaveTrafficDataOperationCompleted Is Nothing) Then
                Me.SaveTrafficDataOperationCompleted = AddressOf Me.OnSaveTrafficDataOperationCompleted
            End If
            ' Four values: uniqueId, sessionKey, entityID and the byte array, in that order.
            Me.InvokeAsync("SaveTrafficData", New Object() {uniqueId, sessionKey, entityID, compressedTrafficData}, Me.SaveTrafficDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnSaveTrafficDataOperationCompleted(ByVal arg As Object)
            ' When no handler is attached, the finished upload is not reported.
            If (Not (Me.SaveTrafficDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveTrafficDataCompleted(Me, New SaveTrafficDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/SaveFutureOrdersData", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveFutureOrdersData(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityId As Integer, ByVal futureOrdersXml As String, ByVal posType As String) As LiveLinkResponse
            ' futureOrdersXml is a plain string, so the serializer escapes any markup in it (for
            ' example, < becomes &lt;). The server receives it as text, not as nested elements.
            ' Here posType is the last argument, and the entity parameter is spelled entityId.
            Dim results() As Object = Me.Invoke("SaveFutureOrdersData", New Object() {uniqueId, sessionKey, entityId, futureOrdersXml, posType})
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SaveFutureOrdersDataAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityId As Integer, ByVal futureOrdersXml As String, ByVal posType As String)
            ' Forwards the five values with a Nothing user state.
            Me.SaveFutureOrdersDataAsync(uniqueId, sessionKey, entityId, futureOrdersXml, posType, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveFutureOrdersDataAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityId As Integer, ByVal futureOrdersXml As String, ByVal posType As String, ByVal userState As Object)
            ' As with the other operations, the delegate is assigned on first use and kept for
            ' later calls.
            If (Me.SaveFutureOrdersDataOperationCompleted Is Nothing) Then
                Me.SaveFutureOrdersDataOperationCompleted = AddressOf Me.OnSaveFutureOrdersDataOperationCompleted
            End If
            ' The five values go in signature order, with posType at index 4 rather than at index
            ' 3 as in the time-punch calls.
            Me.InvokeAsync("SaveFutureOrdersData", New Object() {uniqueId, sessionKey, entityId, futureOrdersXml, posType}, Me.SaveFutureOrdersDataOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
