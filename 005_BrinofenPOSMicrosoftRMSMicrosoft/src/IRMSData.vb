''' <summary>
''' One record read from the RMS store database. RMS.InsertData writes each one into tbSalesMain
''' and, once Added, records its ID, Type and Time in tbMxRMSTransaction.
''' </summary>
Public Interface IRMSData
    ReadOnly Property ID() As Long
    ReadOnly Property Time() As DateTime
    ReadOnly Property Type() As RMS.RMSType
    Property Added() As Boolean
    Function Insert() As Boolean
End Interface
