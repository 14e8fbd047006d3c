''' <summary>
''' Exception for electronic supply order submission that carries an outcome category and an
''' optional order reference number alongside the message. The type-based constructors record the
''' category. The message-only and parameterless constructors leave the category at Failed and the
''' reference empty.
''' </summary>
Public Class MxElectronicSupplyOrderException
    Inherits MxException

    Public Enum ExceptionType
        <EnumDescription("Submit Order Failed.")>
        Failed
        <EnumDescription("Submit Order Succeeded but with Warning.")>
        Warning
        <EnumDescription("Submit Order Succeeded.")>
        Success
    End Enum

    ''' <summary>
    ''' The category is stored as the text of its numeric enum value and converted back to
    ''' ExceptionType by the property getter.
    ''' </summary>
    Private _electronicSupplyOrderExceptionType As String = CStr(ExceptionType.Failed)
    Private _electronicSupplyOrderReferenceNumber As String = String.Empty

    Public ReadOnly Property ElectronicSupplyOrderExceptionType As ExceptionType
        Get
            Return _electronicSupplyOrderExceptionType
        End Get
    End Property

    Public ReadOnly Property ElectronicSupplyOrderReferenceNumber As String
        Get
            Return _electronicSupplyOrderReferenceNumber
        End Get
    End Property


    Public Sub New()
    End Sub

    Public Sub New(ByVal exceptionType As ExceptionType, ByVal message As String, Optional ByVal orderNumber As String = "")
        MyBase.New(message)
        _electronicSupplyOrderExceptionType = exceptionType
        _electronicSupplyOrderReferenceNumber = orderNumber
    End Sub

    Public Sub New(ByVal exceptionType As ExceptionType, Optional ByVal inner As Exception = Nothing)
        ' The message is the text EnumUtils returns for the category; no reference number is set.
        MyBase.New(EnumUtils(Of ExceptionType).GetDescription(exceptionType), inner)
        _electronicSupplyOrderExceptionType = exceptionType
    End Sub


    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

End Class
