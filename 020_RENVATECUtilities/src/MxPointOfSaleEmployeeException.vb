''' <summary>
''' Represents point of sale employee exceptions that are thrown within the application.
''' </summary>
<Serializable()>
Public Class MxPointOfSaleEmployeeException
    Inherits MxException

#Region "Constructors"
    ''' <summary>
    ''' Creates a new instance of the MxPointOfSaleEmployeeException class.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Creates a new instance of the MxPointOfSaleEmployeeException class using the specified exception type, message
    ''' and transaction ID.
    ''' </summary>
    ''' <param name="message">The error message that explains the reason for the exception.</param>
    ''' <param name="exceptionType">The MxPointOfSaleEmployeeExceptionType value indicating the MxPointOfSaleEmployeeException type.</param>
    ''' <param name="transactionId">The transaction ID which caused employee exception.</param>
    Public Sub New(ByVal exceptionType As MxPointOfSaleEmployeeExceptionType, message As String, Optional transactionId As String = "")
        ' The transaction ID defaults to empty, so it is only set when the caller passes one.
        MyBase.New(message)
        _pointOfSaleEmployeeExceptionType = exceptionType
        _pointOfSaleEmployeeTransactionId = transactionId
    End Sub

    ''' <summary>
    ''' Creates a new instance of the MxPointOfSaleEmployeeException class based on the specified exception type
    ''' and inner exception.
    ''' </summary>
    ''' <param name="exceptionType">The MxPointOfSaleEmployeeExceptionType value indicating the MxPointOfSaleEmployeeException type.</param>
    ''' <param name="inner">The inner exception.</param>
    Public Sub New(ByVal exceptionType As MxPointOfSaleEmployeeExceptionType, Optional ByVal inner As Exception = Nothing)
        ' The message comes from the exception type, so callers supply no text with this overload.
        MyBase.New(EnumUtils(Of MxPointOfSaleEmployeeExceptionType).GetDescription(exceptionType), inner)
        ' This overload leaves the transaction ID empty.
        _pointOfSaleEmployeeExceptionType = exceptionType
    End Sub
#End Region

#Region "Constructor Overloads"
    ''' <summary>
    ''' Creates a new instance of the MxPointOfSaleEmployeeException class using the specified custom message.
    ''' </summary>
    ''' <param name="message">The custom message.</param>
    Public Sub New(ByVal message As String)
        ' The exception type keeps its field default, Failed, and the transaction ID stays empty.
        MyBase.New(message)
    End Sub
    ''' <summary>
    ''' Creates a new instance of the MxPointOfSaleEmployeeException class using the specified custom message and inner exception.
    ''' </summary>
	''' <param name="message">The error message that explains the reason for the exception.</param>
    ''' <param name="inner">The inner exception.</param>
    Public Sub New(ByVal message As String, ByVal inner As Exception)
        ' As with the message-only overload, the type stays Failed and there is no transaction ID.
        MyBase.New(message, inner)
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' The PointOfSaleEmployeeExceptionType indicating the employee exception.
    ''' </summary>
    Public ReadOnly Property PointOfSaleEmployeeExceptionType() As MxPointOfSaleEmployeeExceptionType
        Get
            Return _pointOfSaleEmployeeExceptionType
        End Get
    End Property
#End Region

#Region "Private Members"
	''' <summary>
	''' Failed is the value reported whenever a constructor does not set a type.
	''' </summary>
	Private _pointOfSaleEmployeeExceptionType As String = MxPointOfSaleEmployeeExceptionType.Failed
	Private _pointOfSaleEmployeeTransactionId As String = String.Empty
#End Region

#Region "Internal Enumerations"
    ''' <summary>
    ''' Represents the MxPointOfSaleEmployeeExceptionType for the current MxException.
    ''' </summary>
    Public Enum MxPointOfSaleEmployeeExceptionType
		''' <summary>
		''' Failed takes the implicit value 0 and Success is fixed at 2, so no member has the value
		''' 1.
		''' </summary>
		<EnumDescription("Submit Employee Failed.")> Failed
		<EnumDescription("Submit Employee Succeeded.")> Success = 2
	End Enum
#End Region

#Region "Public Properties"
	''' <summary>
	''' Empty unless the type-and-message constructor was given a transaction ID.
	''' </summary>
	Public ReadOnly Property PointOfSaleEmployeeTransactionId As String
        Get
			Return _pointOfSaleEmployeeTransactionId
		End Get
	End Property
#End Region
End Class
