Imports Brinofen.BusinessObjects.LiveLink

''' <summary>
''' Base of the POS imports that write sales into LiveLink: holds the service type mappings
''' (upper-cased POS service name to SalesServiceType) that the import fills from its settings.
''' </summary>
Public MustInherit Class LiveLinkExportBase

    Protected _serviceMappings As Dictionary(Of String, SalesServiceType)

    ''' <summary>
    ''' Sets service to the type mapped to serviceName, ignoring case, and returns True. An empty
    ''' or unmapped name leaves service as it is and returns False.
    ''' </summary>
    Protected Function SetServiceType(ByRef service As SalesServiceType, ByVal serviceName As String) As Boolean
        If _serviceMappings Is Nothing OrElse String.IsNullOrEmpty(serviceName) Then Return False
        Dim mapped As SalesServiceType
        If Not _serviceMappings.TryGetValue(serviceName.ToUpper(), mapped) Then Return False
        service = mapped
        Return True
    End Function

End Class
