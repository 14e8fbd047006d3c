' Two mutable holders of public fields. ParContextFile groups values under regions named after an
' ini file and two .dat files, plus a start-of-business moment split into parts.
' ParContextTransaction carries one transaction's state: a unique ID set by the constructor,
' several flags and amounts, and a sequence counter that callers can change only through
' IncrementSequenceNumber.
Imports System.Data.SqlTypes

Public Class ParContextFile

#Region "Ini file"
    ''' <summary>
    ''' Defaults to the smallest SqlDateTime value instead of Date.MinValue, which lies outside the
    ''' SQL datetime range.
    ''' </summary>
    Public FileValidationDate As Date = SqlDateTime.MinValue.Value
    Public FileValidationStore As String
#End Region


#Region "BlockSequencer.dat"
    Public BlockSequencerSequence As Integer
    Public BlockSequencerDate As Date = SqlDateTime.MinValue.Value
#End Region

    ''' <summary>
    ''' The start of business is kept as separate integers, not one Date, and nothing here checks
    ''' their ranges.
    ''' </summary>
    Public StartOfBusinessWeekDay As Integer
    Public StartOfBusinessYear As Integer
    Public StartOfBusinessMonth As Integer
    Public StartOfBusinessDay As Integer
    Public StartOfBusinessHour As Integer
    Public StartOfBusinessMinute As Integer
    Public StartOfBusinessSecond As Integer

#Region "ParamClient.dat"
    Public StoreIdStore As String
#End Region

End Class

Public Class ParContextTransaction
    ''' <summary>
    ''' Starts at 0 and changes only through IncrementSequenceNumber, so the first call makes
    ''' SequenceNumber 1.
    ''' </summary>
    Private MySequenceNumber As Integer = 0
    Public AlreadyImported As Boolean = False
    Public HeaderImported As Boolean = False
    Public CashierLoggedInEmployeeName As String = ""
    Public CashierLoggedInEmployeeNumber As Integer = 0
    Public CreditCardKeyQuantity As Integer
    Public CreditCardKeyCredit As String
    Public CreditCardKeyTendered As Single
    Public CreditCardKeyNative As Single
    Public ChangeAmountChangeGiven As Single
    Public GrossOrderTotalGrossOrderTotal As Single
    Public FixedPercentDiscountPercentage As Double
    Public FixedVoucherKeyQuantity As Integer
    Public FixedVoucherKeyVoucher As String
    Public FixedVoucherKeyTender As Single
    Public FixedVoucherKeyNative As Single
    Public OrderNumberOrderNumber As Integer
    Public OrderTaxTotalOrderTaxTotal As Single
    Public PlusPercentTotalPlusPercentMarkupTotal As Single
    Public PreDiscountedOrderTotalPreDiscountedOrderTotal As Single
    Public RegisterNumberRegisterNumber As Integer
    Public RegisterTypeRegisterType As Integer
    Public StartOrderTldOrderNumber As Integer
    Public StartOrderTldRegister As Integer
    Public StartOrderTldType As Integer
    Public StartOrderTldTldStart As Integer
    Public StartOrderTldRejournal As Integer
    Public TrayStartTrayNumber As Integer
    Public VoucherExcessVoucherExcess As Single
    Public Sub IncrementSequenceNumber()
        MySequenceNumber += 1
    End Sub
    ''' <summary>
    ''' With no As clause the property returns Object, which holds the Integer counter.
    ''' </summary>
    Public ReadOnly Property SequenceNumber()
        Get
            Return MySequenceNumber
        End Get
    End Property
    ''' <summary>
    ''' Omitting the argument leaves UniqueID at 0.
    ''' </summary>
    Public Sub New(Optional lUniqueID As Long = 0L)
        UniqueID = lUniqueID
    End Sub
    ''' <summary>
    ''' These flags are independent Booleans, and nothing here stops more than one from being True.
    ''' </summary>
    Public bUnSoldWaste As Boolean = False
    Public bSoldWaste As Boolean = False
    Public bRefund As Boolean = False
    Public bOverring As Boolean = False
    Public UniqueID As Long
    Public Tendered As Boolean = False
    Public MarkedToSend As Boolean = False
End Class
