Namespace zkCommunications
''' <summary>
''' IResponse interface
''' </summary>
Public Interface IResponse
    ''' <summary>
    ''' Data byte array
    ''' </summary>
    ReadOnly Property Data() As Byte()
    ''' <summary>
    ''' Length of the data
    ''' </summary>
    ReadOnly Property Length() As Integer
    ''' <summary>
    ''' The status of Sent
    ''' </summary>
    Property Sent() As Boolean
    ''' <summary>
    ''' Gets the next response (asynchronous communications)
    ''' </summary>
    Function NextResponse() As IResponse
End Interface
End Namespace
