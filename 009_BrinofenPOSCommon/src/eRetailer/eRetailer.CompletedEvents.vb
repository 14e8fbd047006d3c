' Declares completion events on eRetailer, a SOAP web-service client proxy built on
' SoapHttpClientProtocol. Each public event has its own handler delegate named after one service
' operation. Callers subscribe with AddHandler or a WithEvents field. Because the class is
' partial, only code inside eRetailer can raise these events with RaiseEvent.
Namespace eRetailer
    
    Partial Public Class eRetailer
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' A RaiseEvent with no attached handlers does nothing, so subscribing is optional.
        ''' </summary>
        Public Event SendElectronicOrderCompleted As SendElectronicOrderCompletedEventHandler
        
        Public Event Send_POSData2Completed As Send_POSData2CompletedEventHandler
        
        ''' <summary>
        ''' This is a separate event with its own delegate type from Send_POSData2Completed, so a
        ''' handler on one never receives the other's notifications.
        ''' </summary>
        Public Event Send_POSData21Completed As Send_POSData21CompletedEventHandler
        
        Public Event RetrieveMessageCompleted As RetrieveMessageCompletedEventHandler
        
        ''' <summary>
        ''' Like the Send_POSData pair, this is independent of RetrieveMessageCompleted and needs
        ''' its own subscription.
        ''' </summary>
        Public Event RetrieveMessage1Completed As RetrieveMessage1CompletedEventHandler
        
        Public Event Get_POSConfigurationDataCompleted As Get_POSConfigurationDataCompletedEventHandler
        
        Public Event ClearPendingUpdatesCompleted As ClearPendingUpdatesCompletedEventHandler
        
        Public Event DataToBeDeletedCompleted As DataToBeDeletedCompletedEventHandler
        
        Public Event Send_POSConfigReceivedCompleted As Send_POSConfigReceivedCompletedEventHandler
        
        Public Event Label_GetDepartmentsCompleted As Label_GetDepartmentsCompletedEventHandler
        
        Public Event Label_GetStoreDepartmentsCompleted As Label_GetStoreDepartmentsCompletedEventHandler
        
        Public Event Label_GetItemsCompleted As Label_GetItemsCompletedEventHandler
        
        Public Event Label_GetItemsLabelCompleted As Label_GetItemsLabelCompletedEventHandler
        
        Public Event PingCompleted As PingCompletedEventHandler
        
        ''' <summary>
        ''' This is distinct from PingCompleted, so listeners wanting both ping results must attach
        ''' to each event.
        ''' </summary>
        Public Event PingEnhancedCompleted As PingEnhancedCompletedEventHandler
        
        Public Event ListStoresCompleted As ListStoresCompletedEventHandler
        
        Public Event GetStoreCompleted As GetStoreCompletedEventHandler
        
        Public Event GetUsersCompleted As GetUsersCompletedEventHandler
        
        Public Event GetUserWithJobsAndRolesCompleted As GetUserWithJobsAndRolesCompletedEventHandler
        
        Public Event GetJobsAndRolesCompleted As GetJobsAndRolesCompletedEventHandler
        
        Public Event GetProductionInfoCompleted As GetProductionInfoCompletedEventHandler
        
        Public Event RetrieveFileCompleted As RetrieveFileCompletedEventHandler
        
        Public Event GetOfflineCashupSettingsCompleted As GetOfflineCashupSettingsCompletedEventHandler
    End Class
End Namespace
