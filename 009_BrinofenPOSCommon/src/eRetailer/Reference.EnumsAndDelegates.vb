' The proxy's own types that the generated files name but do not hold: the service's enums, the
' completion delegates of the operations and the event args of those whose result has no class yet.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace eRetailer

    ''' <summary>
    ''' The server's answer codes, sent by name. The numbers are the ones the core's ProcessResponse
    ''' notes beside each name; OK and NoError are other names of Success that callers use, left out
    ''' of the XML so that each code has one name on the wire.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://demo.obletia.net/WebServices/eRetailer")>
    Public Enum LiveLinkResponseCode
        ''' <summary>
        ''' Success, OK and NoError share the value 0, so comparing a code against any of the three
        ''' gives the same answer. .NET does not fix which of the three names ToString returns for
        ''' 0, so code that logs or matches on the text should not rely on one of them.
        ''' </summary>
        Success = 0
        <XmlIgnore()> OK = 0
        <XmlIgnore()> NoError = 0
        ''' <summary>
        ''' From here each value is one more than the last, up to 21, and no two names share a
        ''' value. An Integer cast to this type outside 0 to 21 has no name, so the serializer
        ''' cannot write it by name.
        ''' </summary>
        ChangePingFreqAndBackoff = 1
        DataError = 2
        InvalidConfiguration = 3
        RequestActivation = 4
        RequestRelease = 5
        RejectLease = 6
        Confirmation = 7
        InfoMessage = 8
        GenericError = 9
        DataError_Commit = 10
        DataError_InvalidStoreId = 11
        BacklogDisplay = 12
        Offline = 13
        OfflinePermanent = 14
        BackOff = 15
        Fail = 16
        NotRegistered = 17
        InvalidEntity = 18
        TerminalLicenseExpired = 19
        DatabaseException = 20
        ''' <summary>
        ''' If the service sends a name that is not listed here, the serializer fails on the
        ''' response. A code added on the server needs a matching member here.
        ''' </summary>
        RENVATECException = 21
    End Enum

    ''' <summary>
    ''' No member has an explicit value, so they count up from 0 in the order written: the first is
    ''' 0 and CommsyPOLCOGS is 9. Inserting or reordering members changes those numbers for any code
    ''' that stores or compares them as integers, although the XML name stays the same.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://demo.obletia.net/WebServices/eRetailer")>
    Public Enum DataImportType
        IXVEVIKEmployeeLabor
        IXVEVIKSalesItem
        IXVEVIKSalesItemGroup
        IXVEVIKSalesItemDepartment
        IXVEVIKSalesItemCategory
        IXVEVIKInventoryItem
        IXVEVIKInventoryItemGroup
        IXVEVIKInventoryItemSubGroup
        CommsyPOLTransfers
        CommsyPOLCOGS
    End Enum

    ''' <summary>
    ''' By declaration order DataSet is 0 and Text is 1, so a field of this type that is never set
    ''' holds DataSet.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://demo.obletia.net/WebServices/eRetailer")>
    Public Enum DataImportFileType
        DataSet
        Text
    End Enum

    ''' <summary>
    ''' Numbered as Brinofen.BusinessObjects.Labour.SimpleTimePunchType (StartShift, EndShift,
    ''' StartBreak, EndBreak), which callers convert to this type by value; a break starts with
    ''' BreakOut and ends with BreakIn.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://demo.obletia.net/WebServices/eRetailer")>
    Public Enum SimpleTimePunchType
        ClockIn = 0
        ClockOut = 1
        BreakOut = 2
        BreakIn = 3
        ''' <summary>
        ''' NotSet has the highest value rather than 0, so an unassigned field or a default of this
        ''' type is ClockIn, not NotSet. Code that means "no punch type" has to assign NotSet
        ''' explicitly.
        ''' </summary>
        NotSet = 4
    End Enum

    ''' <summary>
    ''' Each delegate below pairs one operation's completion event with the args class for its
    ''' result. The proxy raises the event with itself as sender and builds the args from the pieces
    ''' of InvokeCompletedEventArgs.
    ''' </summary>
    Public Delegate Sub ApplyStockAdjustmentCompletedEventHandler(ByVal sender As Object, ByVal e As ApplyStockAdjustmentCompletedEventArgs)
    Public Delegate Sub AttemptTimePunchOverrideCompletedEventHandler(ByVal sender As Object, ByVal e As AttemptTimePunchOverrideCompletedEventArgs)
    Public Delegate Sub AttemptTimePunchOverrideZkServerCompletedEventHandler(ByVal sender As Object, ByVal e As AttemptTimePunchOverrideZkServerCompletedEventArgs)
    Public Delegate Sub AutoActivateStoreCompletedEventHandler(ByVal sender As Object, ByVal e As AutoActivateStoreCompletedEventArgs)
    Public Delegate Sub ClearPendingUpdatesCompletedEventHandler(ByVal sender As Object, ByVal e As ClearPendingUpdatesCompletedEventArgs)
    Public Delegate Sub DataToBeDeletedCompletedEventHandler(ByVal sender As Object, ByVal e As DataToBeDeletedCompletedEventArgs)
    Public Delegate Sub GetJobsAndRolesCompletedEventHandler(ByVal sender As Object, ByVal e As GetJobsAndRolesCompletedEventArgs)
    Public Delegate Sub GetOfflineCashupInfoByIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetOfflineCashupInfoByIDCompletedEventArgs)
    Public Delegate Sub GetOfflineCashupInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetOfflineCashupInfoCompletedEventArgs)
    Public Delegate Sub GetOfflineCashupSettingsCompletedEventHandler(ByVal sender As Object, ByVal e As GetOfflineCashupSettingsCompletedEventArgs)
    Public Delegate Sub GetProductionInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetProductionInfoCompletedEventArgs)
    Public Delegate Sub GetStoreCompletedEventHandler(ByVal sender As Object, ByVal e As GetStoreCompletedEventArgs)
    Public Delegate Sub GetUserWithJobsAndRolesCompletedEventHandler(ByVal sender As Object, ByVal e As GetUserWithJobsAndRolesCompletedEventArgs)
    Public Delegate Sub GetUsersCompletedEventHandler(ByVal sender As Object, ByVal e As GetUsersCompletedEventArgs)
    Public Delegate Sub Get_LoyaltyDataCompletedEventHandler(ByVal sender As Object, ByVal e As Get_LoyaltyDataCompletedEventArgs)
    Public Delegate Sub Get_LoyaltyPointsCompletedEventHandler(ByVal sender As Object, ByVal e As Get_LoyaltyPointsCompletedEventArgs)
    Public Delegate Sub Get_MenuItemsCompletedEventHandler(ByVal sender As Object, ByVal e As Get_MenuItemsCompletedEventArgs)
    Public Delegate Sub Get_NewDataStatusCompletedEventHandler(ByVal sender As Object, ByVal e As Get_NewDataStatusCompletedEventArgs)
    Public Delegate Sub Get_POSConfigurationDataCompletedEventHandler(ByVal sender As Object, ByVal e As Get_POSConfigurationDataCompletedEventArgs)
    Public Delegate Sub Get_QuestUpdatesByTitleCompletedEventHandler(ByVal sender As Object, ByVal e As Get_QuestUpdatesByTitleCompletedEventArgs)
    Public Delegate Sub Get_QuestUpdatesCompletedEventHandler(ByVal sender As Object, ByVal e As Get_QuestUpdatesCompletedEventArgs)
    Public Delegate Sub GetiPOSProductsCompletedEventHandler(ByVal sender As Object, ByVal e As GetiPOSProductsCompletedEventArgs)
    Public Delegate Sub GetiPOSStaffCompletedEventHandler(ByVal sender As Object, ByVal e As GetiPOSStaffCompletedEventArgs)
    Public Delegate Sub ImportDataFileCompletedEventHandler(ByVal sender As Object, ByVal e As ImportDataFileCompletedEventArgs)
    Public Delegate Sub ImportDataSetCompletedEventHandler(ByVal sender As Object, ByVal e As ImportDataSetCompletedEventArgs)
    Public Delegate Sub InvalidateTravelPathCacheCompletedEventHandler(ByVal sender As Object, ByVal e As InvalidateTravelPathCacheCompletedEventArgs)
    Public Delegate Sub Label_GetDepartmentsCompletedEventHandler(ByVal sender As Object, ByVal e As Label_GetDepartmentsCompletedEventArgs)
    Public Delegate Sub Label_GetItemsCompletedEventHandler(ByVal sender As Object, ByVal e As Label_GetItemsCompletedEventArgs)
    Public Delegate Sub Label_GetItemsLabelCompletedEventHandler(ByVal sender As Object, ByVal e As Label_GetItemsLabelCompletedEventArgs)
    Public Delegate Sub Label_GetStoreDepartmentsCompletedEventHandler(ByVal sender As Object, ByVal e As Label_GetStoreDepartmentsCompletedEventArgs)
    Public Delegate Sub ListStoresCompletedEventHandler(ByVal sender As Object, ByVal e As ListStoresCompletedEventArgs)
    Public Delegate Sub PingCompletedEventHandler(ByVal sender As Object, ByVal e As PingCompletedEventArgs)
    Public Delegate Sub PingEnhancedCompletedEventHandler(ByVal sender As Object, ByVal e As PingEnhancedCompletedEventArgs)
    Public Delegate Sub ReceiveDeliveryItemsCompletedEventHandler(ByVal sender As Object, ByVal e As ReceiveDeliveryItemsCompletedEventArgs)
    Public Delegate Sub RequestLeaseCompletedEventHandler(ByVal sender As Object, ByVal e As RequestLeaseCompletedEventArgs)
    Public Delegate Sub RetrieveFileCompletedEventHandler(ByVal sender As Object, ByVal e As RetrieveFileCompletedEventArgs)
    Public Delegate Sub RetrieveMessage1CompletedEventHandler(ByVal sender As Object, ByVal e As RetrieveMessage1CompletedEventArgs)
    Public Delegate Sub RetrieveMessageCompletedEventHandler(ByVal sender As Object, ByVal e As RetrieveMessageCompletedEventArgs)
    Public Delegate Sub SaveFutureOrdersDataCompletedEventHandler(ByVal sender As Object, ByVal e As SaveFutureOrdersDataCompletedEventArgs)
    Public Delegate Sub SaveTrafficDataCompletedEventHandler(ByVal sender As Object, ByVal e As SaveTrafficDataCompletedEventArgs)
    Public Delegate Sub SendElectronicOrderCompletedEventHandler(ByVal sender As Object, ByVal e As SendElectronicOrderCompletedEventArgs)
    Public Delegate Sub SendLiveDataCompletedEventHandler(ByVal sender As Object, ByVal e As SendLiveDataCompletedEventArgs)
    Public Delegate Sub SendOfflineCashupInfoCompletedEventHandler(ByVal sender As Object, ByVal e As SendOfflineCashupInfoCompletedEventArgs)
    Public Delegate Sub Send_AwakeCompletedEventHandler(ByVal sender As Object, ByVal e As Send_AwakeCompletedEventArgs)
    Public Delegate Sub Send_LoyaltyDataCompletedEventHandler(ByVal sender As Object, ByVal e As Send_LoyaltyDataCompletedEventArgs)
    Public Delegate Sub Send_LoyaltyPointsCompletedEventHandler(ByVal sender As Object, ByVal e As Send_LoyaltyPointsCompletedEventArgs)
    Public Delegate Sub Send_POSConfigReceivedCompletedEventHandler(ByVal sender As Object, ByVal e As Send_POSConfigReceivedCompletedEventArgs)
    Public Delegate Sub Send_POSData21CompletedEventHandler(ByVal sender As Object, ByVal e As Send_POSData21CompletedEventArgs)
    Public Delegate Sub Send_POSData2CompletedEventHandler(ByVal sender As Object, ByVal e As Send_POSData2CompletedEventArgs)
    ''' <summary>
    ''' This one takes the base AsyncCompletedEventArgs, so its handlers get Error, Cancelled and
    ''' UserState but have no Result property to read.
    ''' </summary>
    Public Delegate Sub Send_QuestUpdateDoneCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    Public Delegate Sub UpdateUserFingerprintCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateUserFingerprintCompletedEventArgs)
    Public Delegate Sub ValidateStoreNumberCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateStoreNumberCompletedEventArgs)
    Public Delegate Sub ValidateTimeBanditCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateTimeBanditCompletedEventArgs)
    Public Delegate Sub ValidateTimePunchCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateTimePunchCompletedEventArgs)

    ''' <summary>
    ''' Wraps one completion of the ApplyStockAdjustment call. Error, Cancelled and UserState come
    ''' from the base class. Only Result is added, and it reads the first item of the array the
    ''' proxy passed in.
    ''' </summary>
    Public Class ApplyStockAdjustmentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Holds the array handed over by the proxy, kept as given. Index 0 is the operation's
        ''' return value, and no other index is read.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' The constructor is Friend, so instances come only from code in this assembly. Outside
        ''' callers only receive them through the completed events.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base constructor must get exception, cancelled and userState so that Error,
            ' Cancelled and UserState report them and the check in Result can throw.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                ' RaiseExceptionIfNecessary throws a TargetInvocationException wrapping Error when
                ' the call failed, and an InvalidOperationException when it was cancelled. Because
                ' it runs first, every read of Result after a failure throws again rather than
                ' returning a value.
                Me.RaiseExceptionIfNecessary
                ' With Option Strict Off, CType converts from Object at run time. If index 0 held
                ' Nothing, the result would be False rather than an exception, so False can come
                ' from Nothing as well as from a false reply.
                Return CType(Me.results(0), Boolean)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Has the same shape as the other args classes, but Result is a LiveLinkResponse, the reply of
    ''' an AutoActivateStore call.
    ''' </summary>
    Public Class AutoActivateStoreCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' CType to a class passes Nothing through unchanged, so Result can be Nothing
                ' without throwing. An object of another type would raise InvalidCastException.
                Return CType(Me.results(0), LiveLinkResponse)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for ImportDataFile completions. Result is the LiveLinkResponse reply, read the same way
    ''' as in the classes above.
    ''' </summary>
    Public Class ImportDataFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Passing this check only means the SOAP call itself succeeded. Any failure the
                ' service reports inside the LiveLinkResponse is not seen here.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0), LiveLinkResponse)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for ImportDataSet completions, built and read like ImportDataFileCompletedEventArgs.
    ''' </summary>
    Public Class ImportDataSetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0), LiveLinkResponse)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for ReceiveDeliveryItems completions. As in ApplyStockAdjustmentCompletedEventArgs,
    ''' Result is a Boolean.
    ''' </summary>
    Public Class ReceiveDeliveryItemsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' As in ApplyStockAdjustmentCompletedEventArgs, a Nothing at index 0 reads back as
                ' False.
                Return CType(Me.results(0), Boolean)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for SendLiveData completions. Handlers should test Error and Cancelled before reading
    ''' Result, because reading it on a failed call throws.
    ''' </summary>
    Public Class SendLiveDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0), LiveLinkResponse)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for ValidateStoreNumber completions. Result is the LiveLinkResponse reply.
    ''' </summary>
    Public Class ValidateStoreNumberCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Each read of Result repeats the check and the cast, and for a successful call it
                ' returns the same object every time.
                Return CType(Me.results(0), LiveLinkResponse)
            End Get
        End Property
    End Class

End Namespace
