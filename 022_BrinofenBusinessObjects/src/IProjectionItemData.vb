' Data-access contract for projection items: listing items with or without counters, fetching one
' by ID, cook time for a quantity, PLU code mappings, sales with mappings over a date range, and
' inserting waste. Reader methods return an IDataReader that stays open until the caller closes or
' disposes it, while DataSet methods return disconnected results.
Imports System.Data
#Region "Interfaces"
Public Interface IProjectionItemData


#Region "Methods"

    Function qryRENVATECProjectionItem_GetSalesAndMappings(ByVal lastSalesID As Long, ByVal startDate As DateTime, ByVal endDate As DateTime) As DataSet
    Function qryRENVATECProjectionItem_GetAll_Reader() As IDataReader
    Function qryRENVATECProjectionItem_GetAllWithCounters_Reader() As IDataReader
    Function qryRENVATECProjectionItem_GetByID_Reader(ByVal itemID As Integer) As IDataReader
    Function qryRENVATECProjectionItem_GetCookTime_Reader(ByVal itemID As Integer, ByVal quantity As Double) As IDataReader
    Function qryRENVATECProjectionItem_GetPLUCodeMappings(ByVal itemID As Integer, ByVal entityID As Long) As DataSet
    Function qryRENVATECProjectionItem_InsertWaste(ByVal itemID As Integer, ByVal pollDate As DateTime, ByVal quantity As Double) As Integer

#End Region

End Interface
#End Region
