''' <summary>
''' Data calls for projection quantities, keyed by item id and interval strings, returning DataSets
''' or Integers.
''' </summary>
Public Interface IProjectionData

    Function qryRENVATECProjectionData_GetByInterval(itemID As Integer, interval As String) As DataSet
    Function qryRENVATECProjectionData_ResetAdjustedQuantity() As Integer
    Function qryRENVATECProjectionData_GetProjectionTotalByInterval(itemID As Integer,
                                                        interval As String,
                                                        original As Boolean) As DataSet
    ''' <summary>
    ''' adjusted is ByRef, so the call hands a value back through it alongside its Integer result.
    ''' </summary>
    Function qryRENVATECProjectionData_Adjust(itemId As Integer,
                                startInterval As String,
                                endInterval As String,
                                adjustment As Double,
                                simulate As Boolean,
                                ByRef adjusted As Double) As Integer
End Interface
