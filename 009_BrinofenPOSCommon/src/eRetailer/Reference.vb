' Sends point-of-sale requests to a remote SOAP web service and maps the XML replies back to
' objects. The eRetailer class builds document/literal requests through its SoapHttpClientProtocol
' base. Each operation has a blocking method that calls Invoke and casts the first result. It also
' has a pair of Async overloads that call InvokeAsync with a cached callback, and that callback
' later raises the matching Completed event. Serializable classes such as LiveLinkResponse carry
' the reply data. The AsyncCompletedEventArgs subclasses hold a raw result array and expose a
' typed Result only after checking for failure or cancellation.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace eRetailer
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://demo.obletia.net/WebServices/eRetailer")>  _
    Public Class QuestUpdate
        
        ''' <summary>
        ''' Queue entry identifier held as a 64-bit number. The XmlSerializer writes it as an
        ''' element named after the public property, in the namespace given on the class, so
        ''' renaming the property changes the wire format.
        ''' </summary>
        Private posQuestUpdateQueueIdField As Long
        
        ''' <summary>
        ''' Register identifier as a 32-bit Integer. A missing element in incoming XML leaves it at
        ''' 0.
        ''' </summary>
        Private registerIdField As Integer
        
        ''' <summary>
        ''' When this string is Nothing, the XmlSerializer omits its element instead of writing an
        ''' empty one, so a receiver sees the value as absent rather than blank.
        ''' </summary>
        Private taskConnectRplFileField As String
        
        '''<remarks/>
        Public Property PosQuestUpdateQueueId() As Long
            Get
                ' Plain pass-through accessor. The serializer reads and writes through these
                ' properties, so any logic added here would run on every serialize and
                ' deserialize.
                Return Me.posQuestUpdateQueueIdField
            End Get
            Set
                Me.posQuestUpdateQueueIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RegisterId() As Integer
            Get
                Return Me.registerIdField
            End Get
            Set
                Me.registerIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property TaskConnectRplFile() As String
            Get
                Return Me.taskConnectRplFileField
            End Get
            Set
                Me.taskConnectRplFileField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EnhancedPingResponse)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://demo.obletia.net/WebServices/eRetailer")>  _
    Public Class EntityBase
        
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://demo.obletia.net/WebServices/eRetailer")>  _
    Public Class EnhancedPingResponse
        Inherits EntityBase
        
        ''' <summary>
        ''' EntityBase names this class in its XmlInclude attribute. A member typed as EntityBase
        ''' can therefore hold an EnhancedPingResponse, and the serializer tags it with xsi:type so
        ''' the derived fields survive the round trip.
        ''' </summary>
        Private pingStatusField As Boolean
        
        ''' <summary>
        ''' Held as a Byte, so the value is a number from 0 to 255, not a true/false flag. Under
        ''' Option Strict Off, assigning an Integer such as 300 compiles but throws
        ''' OverflowException at run time.
        ''' </summary>
        Private queueSizeExceededField As Byte
        
        '''<remarks/>
        Public Property PingStatus() As Boolean
            Get
                ' Returns the stored flag as is. A reply that lacks the element leaves it at
                ' False.
                Return Me.pingStatusField
            End Get
            Set
                Me.pingStatusField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property QueueSizeExceeded() As Byte
            Get
                Return Me.queueSizeExceededField
            End Get
            Set
                Me.queueSizeExceededField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://demo.obletia.net/WebServices/eRetailer")>  _
    Public Class LiveLinkResponse
        
        ''' <summary>
        ''' The serializer writes this enum by member name. A value that matches no named member of
        ''' LiveLinkResponseCode makes serialization fail with an InvalidOperationException.
        ''' </summary>
        Private responseCodeField As LiveLinkResponseCode
        
        ''' <summary>
        ''' The DataSet travels with its own schema inside the reply element. It stays Nothing when
        ''' the reply carries no data.
        ''' </summary>
        Private responseDataField As DataSet
        
        ''' <summary>
        ''' Marked base64Binary, so the bytes travel as base64 text: each 3 bytes become 4
        ''' characters, and 9 bytes become 12.
        ''' </summary>
        Private responseCompressedDataField As Byte()
        
        ''' <summary>
        ''' The serializer writes this array as a wrapper element with one child per entry. A
        ''' Nothing array is left out entirely, while an empty array yields an empty wrapper.
        ''' </summary>
        Private responseFlowField() As Integer
        
        ''' <summary>
        ''' Boolean flag sent alongside the main result. It defaults to False when absent from the
        ''' reply.
        ''' </summary>
        Private responseMessageWaitingField As Boolean
        
        ''' <summary>
        ''' A count supplied by the sender. Nothing in this class ties it to the number of rows in
        ''' ResponseData or to the length of any array.
        ''' </summary>
        Private recordCountField As Integer
        
        ''' <summary>
        ''' Numeric result as a 64-bit value, defaulting to 0 when absent.
        ''' </summary>
        Private responseNumberField As Long
        
        ''' <summary>
        ''' Text result. Like the other reference-typed fields, it is Nothing when the reply omits
        ''' it.
        ''' </summary>
        Private responseStringField As String
        
        '''<remarks/>
        Public Property ResponseCode() As LiveLinkResponseCode
            Get
                Return Me.responseCodeField
            End Get
            Set
                Me.responseCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ResponseData() As DataSet
            Get
                ' Returns the stored DataSet reference itself, so a caller that edits its tables
                ' also changes what this response object holds.
                Return Me.responseDataField
            End Get
            Set
                Me.responseDataField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public Property ResponseCompressedData() As Byte()
            Get
                ' Returns the same array instance that was stored. Writing into it changes this
                ' response's content too.
                Return Me.responseCompressedDataField
            End Get
            Set
                Me.responseCompressedDataField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ResponseFlow() As Integer()
            Get
                ' Hands back the stored array reference, not a copy.
                Return Me.responseFlowField
            End Get
            Set
                Me.responseFlowField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ResponseMessageWaiting() As Boolean
            Get
                Return Me.responseMessageWaitingField
            End Get
            Set
                Me.responseMessageWaitingField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RecordCount() As Integer
            Get
                Return Me.recordCountField
            End Get
            Set
                Me.recordCountField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ResponseNumber() As Long
            Get
                Return Me.responseNumberField
            End Get
            Set
                Me.responseNumberField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ResponseString() As String
            Get
                Return Me.responseStringField
            End Get
            Set
                Me.responseStringField = value
            End Set
        End Property
    End Class
    
    Partial Public Class eRetailer
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Callback delegates, one per asynchronous operation. Each stays Nothing until the first
        ''' Async call of its operation creates it, and is then reused for every later call. Each
        ''' routes its InvokeAsync completion to the matching On...OperationCompleted handler.
        ''' </summary>
        Private UpdateUserFingerprintOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetiPOSProductsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetiPOSStaffOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ImportDataSetOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ImportDataFileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateStoreNumberOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AutoActivateStoreOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SendLiveDataOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ApplyStockAdjustmentOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReceiveDeliveryItemsOperationCompleted As System.Threading.SendOrPostCallback
        
        '''<remarks/>
        Public Event SaveFutureOrdersDataCompleted As SaveFutureOrdersDataCompletedEventHandler
        
        '''<remarks/>
        Public Event UpdateUserFingerprintCompleted As UpdateUserFingerprintCompletedEventHandler
        
        '''<remarks/>
        Public Event GetiPOSProductsCompleted As GetiPOSProductsCompletedEventHandler
        
        '''<remarks/>
        Public Event GetiPOSStaffCompleted As GetiPOSStaffCompletedEventHandler
        
        '''<remarks/>
        Public Event ImportDataSetCompleted As ImportDataSetCompletedEventHandler
        
        '''<remarks/>
        Public Event ImportDataFileCompleted As ImportDataFileCompletedEventHandler
        
        '''<remarks/>
        Public Event ValidateStoreNumberCompleted As ValidateStoreNumberCompletedEventHandler
        
        '''<remarks/>
        Public Event AutoActivateStoreCompleted As AutoActivateStoreCompletedEventHandler
        
        '''<remarks/>
        Public Event SendLiveDataCompleted As SendLiveDataCompletedEventHandler
        
        '''<remarks/>
        Public Event ApplyStockAdjustmentCompleted As ApplyStockAdjustmentCompletedEventHandler
        
        '''<remarks/>
        Public Event ReceiveDeliveryItemsCompleted As ReceiveDeliveryItemsCompletedEventHandler
        
        ''' <summary>
        ''' Completion handler for SaveFutureOrdersData. VB exposes each event's delegate list as a
        ''' hidden field named after the event plus "Event". Testing that field for Nothing avoids
        ''' building an args object when no handler is attached.
        ''' </summary>
        Private Sub OnSaveFutureOrdersDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveFutureOrdersDataCompletedEvent) Is Nothing) Then
                ' arg must be the InvokeCompletedEventArgs produced by InvokeAsync; any other
                ' object makes this cast throw InvalidCastException.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Copies Results, Error, Cancelled and UserState into the operation-specific args.
                ' InvokeAsync posts this callback to the synchronization context captured at call
                ' time, such as a UI thread, so handlers run there.
                RaiseEvent SaveFutureOrdersDataCompleted(Me, New SaveFutureOrdersDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/UpdateUserFingerprint", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateUserFingerprint(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal userId As Long, ByVal fingerprint As String) As LiveLinkResponse
            ' Invoke serializes the array in order as children of a wrapper element named after
            ' the operation, then blocks until the reply arrives. It throws SoapException for a
            ' server fault and WebException for a transport failure. The name string locates this
            ' method's SOAP metadata by name, so it must match the method name, and the array
            ' order must match the parameter list.
            Dim results() As Object = Me.Invoke("UpdateUserFingerprint", New Object() {uniqueId, sessionKey, entityID, posType, userId, fingerprint})
            ' With no ByRef parameters, results holds a single entry: the decoded return element,
            ' cast here to LiveLinkResponse.
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateUserFingerprintAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal userId As Long, ByVal fingerprint As String)
            ' Forwards Nothing as userState. Completed handlers then see Nothing in UserState and
            ' cannot tell concurrent calls apart by it.
            Me.UpdateUserFingerprintAsync(uniqueId, sessionKey, entityID, posType, userId, fingerprint, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateUserFingerprintAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal userId As Long, ByVal fingerprint As String, ByVal userState As Object)
            ' Lazily creates and caches the callback, so repeated calls reuse one delegate instead
            ' of allocating a new one each time.
            If (Me.UpdateUserFingerprintOperationCompleted Is Nothing) Then
                Me.UpdateUserFingerprintOperationCompleted = AddressOf Me.OnUpdateUserFingerprintOperationCompleted
            End If
            ' Returns at once. The reply, fault or cancellation later reaches the cached callback
            ' together with userState, which is how CancelAsync and the Completed handlers
            ' identify this particular call.
            Me.InvokeAsync("UpdateUserFingerprint", New Object() {uniqueId, sessionKey, entityID, posType, userId, fingerprint}, Me.UpdateUserFingerprintOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Same pattern as the SaveFutureOrdersData handler. It does nothing without subscribers
        ''' and otherwise wraps the outcome in UpdateUserFingerprintCompletedEventArgs.
        ''' </summary>
        Private Sub OnUpdateUserFingerprintOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateUserFingerprintCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateUserFingerprintCompleted(Me, New UpdateUserFingerprintCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/GetiPOSProducts", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetiPOSProducts(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String) As LiveLinkResponse
            ' Sends only the four identifying values, in this order, and carries no payload. The
            ' products come back inside the LiveLinkResponse.
            Dim results() As Object = Me.Invoke("GetiPOSProducts", New Object() {uniqueId, sessionKey, entityID, posType})
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetiPOSProductsAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String)
            ' Convenience overload that supplies Nothing as userState.
            Me.GetiPOSProductsAsync(uniqueId, sessionKey, entityID, posType, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetiPOSProductsAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal userState As Object)
            ' Creates the callback once per proxy instance and reuses it afterwards.
            If (Me.GetiPOSProductsOperationCompleted Is Nothing) Then
                Me.GetiPOSProductsOperationCompleted = AddressOf Me.OnGetiPOSProductsOperationCompleted
            End If
            ' Non-blocking counterpart of GetiPOSProducts, sending the same four values in the
            ' same order.
            Me.InvokeAsync("GetiPOSProducts", New Object() {uniqueId, sessionKey, entityID, posType}, Me.GetiPOSProductsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Skipped when nothing is subscribed to GetiPOSProductsCompleted. Otherwise it raises that
        ''' event with the call's outcome.
        ''' </summary>
        Private Sub OnGetiPOSProductsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetiPOSProductsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetiPOSProductsCompleted(Me, New GetiPOSProductsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/GetiPOSStaff", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetiPOSStaff(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String) As LiveLinkResponse
            ' Same request shape as GetiPOSProducts, differing only in the operation name, which
            ' selects a different SOAP action.
            Dim results() As Object = Me.Invoke("GetiPOSStaff", New Object() {uniqueId, sessionKey, entityID, posType})
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetiPOSStaffAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String)
            Me.GetiPOSStaffAsync(uniqueId, sessionKey, entityID, posType, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetiPOSStaffAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal userState As Object)
            If (Me.GetiPOSStaffOperationCompleted Is Nothing) Then
                Me.GetiPOSStaffOperationCompleted = AddressOf Me.OnGetiPOSStaffOperationCompleted
            End If
            ' Non-blocking counterpart of GetiPOSStaff. Results come through
            ' GetiPOSStaffCompleted.
            Me.InvokeAsync("GetiPOSStaff", New Object() {uniqueId, sessionKey, entityID, posType}, Me.GetiPOSStaffOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetiPOSStaffOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetiPOSStaffCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetiPOSStaffCompleted(Me, New GetiPOSStaffCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/ImportDataSet", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ImportDataSet(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal type As DataImportType, ByVal fileType As DataImportFileType, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal compressedXmlData() As Byte) As LiveLinkResponse
            ' type and fileType are enums sent by member name. The bytes go as base64 text because
            ' of the XmlElement DataType on their parameter, so a 1000-byte array becomes 1336
            ' characters in the request.
            Dim results() As Object = Me.Invoke("ImportDataSet", New Object() {uniqueId, sessionKey, entityID, posType, type, fileType, compressedXmlData})
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ImportDataSetAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal type As DataImportType, ByVal fileType As DataImportFileType, ByVal compressedXmlData() As Byte)
            ' Passes Nothing as userState and otherwise keeps the argument order of the blocking
            ' call.
            Me.ImportDataSetAsync(uniqueId, sessionKey, entityID, posType, type, fileType, compressedXmlData, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ImportDataSetAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal type As DataImportType, ByVal fileType As DataImportFileType, ByVal compressedXmlData() As Byte, ByVal userState As Object)
            If (Me.ImportDataSetOperationCompleted Is Nothing) Then
                Me.ImportDataSetOperationCompleted = AddressOf Me.OnImportDataSetOperationCompleted
            End If
            ' This overload's parameter lacks the XmlElement attribute. InvokeAsync still looks up
            ' the metadata of the ImportDataSet method by name, so the bytes are still sent as
            ' base64.
            Me.InvokeAsync("ImportDataSet", New Object() {uniqueId, sessionKey, entityID, posType, type, fileType, compressedXmlData}, Me.ImportDataSetOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises ImportDataSetCompleted only when a handler is attached.
        ''' </summary>
        Private Sub OnImportDataSetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ImportDataSetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ImportDataSetCompleted(Me, New ImportDataSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/ImportDataFile", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ImportDataFile(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal type As DataImportType, ByVal fileType As DataImportFileType, ByVal encodingCodePage As Integer, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal compressedXmlData() As Byte) As LiveLinkResponse
            ' Same as ImportDataSet, with encodingCodePage inserted before the bytes. That
            ' position matters because the array is matched to the parameter list by index.
            Dim results() As Object = Me.Invoke("ImportDataFile", New Object() {uniqueId, sessionKey, entityID, posType, type, fileType, encodingCodePage, compressedXmlData})
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ImportDataFileAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal type As DataImportType, ByVal fileType As DataImportFileType, ByVal encodingCodePage As Integer, ByVal compressedXmlData() As Byte)
            Me.ImportDataFileAsync(uniqueId, sessionKey, entityID, posType, type, fileType, encodingCodePage, compressedXmlData, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ImportDataFileAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal posType As String, ByVal type As DataImportType, ByVal fileType As DataImportFileType, ByVal encodingCodePage As Integer, ByVal compressedXmlData() As Byte, ByVal userState As Object)
            If (Me.ImportDataFileOperationCompleted Is Nothing) Then
                Me.ImportDataFileOperationCompleted = AddressOf Me.OnImportDataFileOperationCompleted
            End If
            ' Sends the same eight values as the blocking call. Moving encodingCodePage would pair
            ' it with the wrong parameter.
            Me.InvokeAsync("ImportDataFile", New Object() {uniqueId, sessionKey, entityID, posType, type, fileType, encodingCodePage, compressedXmlData}, Me.ImportDataFileOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the ImportDataFile outcome to subscribers of ImportDataFileCompleted.
        ''' </summary>
        Private Sub OnImportDataFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.ImportDataFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ImportDataFileCompleted(Me, New ImportDataFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/ValidateStoreNumber", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateStoreNumber(ByVal uniqueID As String, ByVal sessionKey As String, ByVal storeNumber As String) As LiveLinkResponse
            ' Takes three values and no entity or POS type. storeNumber is a string, so a value
            ' such as "0042" keeps its leading zeros.
            Dim results() As Object = Me.Invoke("ValidateStoreNumber", New Object() {uniqueID, sessionKey, storeNumber})
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ValidateStoreNumberAsync(ByVal uniqueID As String, ByVal sessionKey As String, ByVal storeNumber As String)
            Me.ValidateStoreNumberAsync(uniqueID, sessionKey, storeNumber, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ValidateStoreNumberAsync(ByVal uniqueID As String, ByVal sessionKey As String, ByVal storeNumber As String, ByVal userState As Object)
            If (Me.ValidateStoreNumberOperationCompleted Is Nothing) Then
                Me.ValidateStoreNumberOperationCompleted = AddressOf Me.OnValidateStoreNumberOperationCompleted
            End If
            ' Non-blocking counterpart. The LiveLinkResponse arrives through
            ' ValidateStoreNumberCompleted.
            Me.InvokeAsync("ValidateStoreNumber", New Object() {uniqueID, sessionKey, storeNumber}, Me.ValidateStoreNumberOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateStoreNumberOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateStoreNumberCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateStoreNumberCompleted(Me, New ValidateStoreNumberCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/AutoActivateStore", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AutoActivateStore(ByVal uniqueID As String, ByVal sessionKey As String, ByVal entityID As Long) As LiveLinkResponse
            ' entityID here is a Long, not the Integer used by the other operations, so it is sent
            ' as a 64-bit element.
            Dim results() As Object = Me.Invoke("AutoActivateStore", New Object() {uniqueID, sessionKey, entityID})
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AutoActivateStoreAsync(ByVal uniqueID As String, ByVal sessionKey As String, ByVal entityID As Long)
            Me.AutoActivateStoreAsync(uniqueID, sessionKey, entityID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AutoActivateStoreAsync(ByVal uniqueID As String, ByVal sessionKey As String, ByVal entityID As Long, ByVal userState As Object)
            If (Me.AutoActivateStoreOperationCompleted Is Nothing) Then
                Me.AutoActivateStoreOperationCompleted = AddressOf Me.OnAutoActivateStoreOperationCompleted
            End If
            ' Passes the Long entityID unchanged, matching the blocking call's parameter type.
            Me.InvokeAsync("AutoActivateStore", New Object() {uniqueID, sessionKey, entityID}, Me.AutoActivateStoreOperationCompleted, userState)
        End Sub
        
        Private Sub OnAutoActivateStoreOperationCompleted(ByVal arg As Object)
            If (Not (Me.AutoActivateStoreCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AutoActivateStoreCompleted(Me, New AutoActivateStoreCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/SendLiveData", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendLiveData(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal compressedResponseData() As Byte) As LiveLinkResponse
            ' compressedResponseData is sent as base64 text. Its compression format is not checked
            ' anywhere in this class.
            Dim results() As Object = Me.Invoke("SendLiveData", New Object() {uniqueId, sessionKey, entityID, compressedResponseData})
            Return CType(results(0),LiveLinkResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SendLiveDataAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal compressedResponseData() As Byte)
            Me.SendLiveDataAsync(uniqueId, sessionKey, entityID, compressedResponseData, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SendLiveDataAsync(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityID As Integer, ByVal compressedResponseData() As Byte, ByVal userState As Object)
            If (Me.SendLiveDataOperationCompleted Is Nothing) Then
                Me.SendLiveDataOperationCompleted = AddressOf Me.OnSendLiveDataOperationCompleted
            End If
            ' Sends the same four values as SendLiveData. The reply is delivered through
            ' SendLiveDataCompleted.
            Me.InvokeAsync("SendLiveData", New Object() {uniqueId, sessionKey, entityID, compressedResponseData}, Me.SendLiveDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendLiveDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.SendLiveDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendLiveDataCompleted(Me, New SendLiveDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/ApplyStockAdjustment", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ApplyStockAdjustment(ByVal data As String, ByVal headerData As String, ByVal securityCode As String, ByVal clientCode As String) As Boolean
            ' Unlike the LiveLinkResponse operations, this one takes four strings and returns a
            ' Boolean.
            Dim results() As Object = Me.Invoke("ApplyStockAdjustment", New Object() {data, headerData, securityCode, clientCode})
            ' CType unboxes results(0). Under VB conversion rules, a Nothing entry would become
            ' False instead of throwing.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ApplyStockAdjustmentAsync(ByVal data As String, ByVal headerData As String, ByVal securityCode As String, ByVal clientCode As String)
            Me.ApplyStockAdjustmentAsync(data, headerData, securityCode, clientCode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ApplyStockAdjustmentAsync(ByVal data As String, ByVal headerData As String, ByVal securityCode As String, ByVal clientCode As String, ByVal userState As Object)
            If (Me.ApplyStockAdjustmentOperationCompleted Is Nothing) Then
                Me.ApplyStockAdjustmentOperationCompleted = AddressOf Me.OnApplyStockAdjustmentOperationCompleted
            End If
            ' The Boolean outcome is later read from ApplyStockAdjustmentCompletedEventArgs after
            ' the callback fires.
            Me.InvokeAsync("ApplyStockAdjustment", New Object() {data, headerData, securityCode, clientCode}, Me.ApplyStockAdjustmentOperationCompleted, userState)
        End Sub
        
        Private Sub OnApplyStockAdjustmentOperationCompleted(ByVal arg As Object)
            If (Not (Me.ApplyStockAdjustmentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ApplyStockAdjustmentCompleted(Me, New ApplyStockAdjustmentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://demo.obletia.net/WebServices/eRetailer/ReceiveDeliveryItems", RequestNamespace:="http://demo.obletia.net/WebServices/eRetailer", ResponseNamespace:="http://demo.obletia.net/WebServices/eRetailer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReceiveDeliveryItems(ByVal data As String, ByVal headerData As String, ByVal securityCode As String, ByVal clientCode As String) As Boolean
            ' Same shape as ApplyStockAdjustment: four strings in this order and a Boolean result.
            Dim results() As Object = Me.Invoke("ReceiveDeliveryItems", New Object() {data, headerData, securityCode, clientCode})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ReceiveDeliveryItemsAsync(ByVal data As String, ByVal headerData As String, ByVal securityCode As String, ByVal clientCode As String)
            Me.ReceiveDeliveryItemsAsync(data, headerData, securityCode, clientCode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ReceiveDeliveryItemsAsync(ByVal data As String, ByVal headerData As String, ByVal securityCode As String, ByVal clientCode As String, ByVal userState As Object)
            If (Me.ReceiveDeliveryItemsOperationCompleted Is Nothing) Then
                Me.ReceiveDeliveryItemsOperationCompleted = AddressOf Me.OnReceiveDeliveryItemsOperationCompleted
            End If
            ' Non-blocking counterpart. The result arrives through ReceiveDeliveryItemsCompleted.
            Me.InvokeAsync("ReceiveDeliveryItems", New Object() {data, headerData, securityCode, clientCode}, Me.ReceiveDeliveryItemsOperationCompleted, userState)
        End Sub
        
        Private Sub OnReceiveDeliveryItemsOperationCompleted(ByVal arg As Object)
            If (Not (Me.ReceiveDeliveryItemsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ReceiveDeliveryItemsCompleted(Me, New ReceiveDeliveryItemsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Shadows the base method but only forwards to it, so calls through a base-typed
            ' reference behave the same. The pending call whose userState matches is aborted, and
            ' its Completed event reports Cancelled.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A Nothing URL returns False before any parsing happens.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' The Uri constructor throws UriFormatException for a relative or malformed string, so
            ' this check needs an absolute URL.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Port comes from the URL or from the scheme's default, so an http address without an
            ' explicit port reports 80 and fails the 1024 test.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class InvalidateTravelPathCacheCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw result array from the completed call. It is kept private so the typed Result
        ''' property is its only reader and the failure check always runs first.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can create these args, typically from a completion
        ''' callback.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' RaiseExceptionIfNecessary throws TargetInvocationException wrapping Error when
                ' the call failed, and InvalidOperationException when it was cancelled. Result is
                ' therefore readable only after a successful reply.
                Me.RaiseExceptionIfNecessary
                ' Unboxes the first entry as a Boolean. A failed call's results are never touched
                ' because of the check above.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Get_NewDataStatusCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the completed call's result array until Result is read.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Same failure and cancellation check as the other args classes, so reading Result
                ' after an error rethrows instead of returning 0.
                Me.RaiseExceptionIfNecessary
                ' Unboxes the first entry as a 32-bit Integer.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Get_MenuItemsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Passes error, cancellation and user state to the base class and keeps only the results
        ''' here.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As DataSet
            Get
                Me.RaiseExceptionIfNecessary
                ' Casts the first entry to DataSet. A Nothing entry converts to Nothing rather
                ' than throwing, so callers should test the returned reference.
                Return CType(Me.results(0),DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Get_LoyaltyDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As DataSet
            Get
                ' Throws before the cast when the call failed or was cancelled.
                Me.RaiseExceptionIfNecessary
                ' Returns the DataSet reference from the reply, or Nothing if the entry was
                ' Nothing.
                Return CType(Me.results(0),DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Get_LoyaltyPointsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Single
            Get
                Me.RaiseExceptionIfNecessary
                ' Converts the first entry to Single, a 32-bit floating type. A fraction such as
                ' 0.1 is held only approximately, so exact comparisons of point totals can fail.
                Return CType(Me.results(0),Single)
            End Get
        End Property
    End Class
    
End Namespace
