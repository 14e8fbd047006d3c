' Holds one tender payment row for an order history entry, read once from a data row and exposed
' through read-only properties. RMSOrder builds one of these for each row of its tender queries.
' When inserting, it writes each entry's Amount, Description and TenderID into a Payment row and
' sums the amounts into the lay-by repayment row.
Imports RENVATEC.Utilities

Public Class RMSTenderEntry

#Region "Member Variables"
    Private _tenderID As Long
    Private _description As String
    Private _amount As Decimal
    Private _cashBackSurcharge As Decimal
    Private _debitSurcharge As Decimal
    Private _orderID As Long
    Private _roundingError As Decimal
#End Region

#Region "Public Properties"
    Public ReadOnly Property TenderID As Long
        Get
            Return _tenderID
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return _description
        End Get
    End Property

    Public ReadOnly Property Amount As Decimal
        Get
            Return _amount
        End Get
    End Property

    Public ReadOnly Property CashBackSurcharge As Decimal
        Get
            Return _cashBackSurcharge
        End Get
    End Property

    Public ReadOnly Property DebitSurcharge As Decimal
        Get
            Return _debitSurcharge
        End Get
    End Property

    Public ReadOnly Property OrderID As Long
        Get
            Return _orderID
        End Get
    End Property

    Public ReadOnly Property RoundingError As Decimal
        Get
            Return _roundingError
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The row must contain all seven columns, because indexing a DataRow by a missing column name
    ''' throws. Both of RMSOrder's tender queries select every one of these columns.
    ''' </summary>
    Public Sub New(ByVal data As DataRow)

        _tenderID = MxDataUtility.LongValue(data("TenderID"))
        _description = MxDataUtility.StringValue(data("Description"))
        _amount = MxDataUtility.DecimalValue(data("Amount"), 0)
        _cashBackSurcharge = MxDataUtility.DecimalValue(data("CashBackSurcharge"), 0)
        _debitSurcharge = MxDataUtility.DecimalValue(data("DebitSurcharge"), 0)
        ' Falls back to 0. The tender-entry query can return no OrderID here because it reaches
        ' orderHistory through a left join.
        _orderID = MxDataUtility.LongValue(data("OrderID"), 0)
        _roundingError = MxDataUtility.DecimalValue(data("RoundingError"), 0)
    End Sub

End Class
