' Derives cash-up figures for a deposit record from the amounts it holds: banking, card totals,
' total tendered and the over/short amount, which is split into a non-cash part (vouchers, voucher
' cheques and cheques against their polled values) and a cash remainder. The calculated properties
' build on each other: TotalBanking feeds TotalTendered, TotalTendered feeds CashOverShort, and
' CashOverShortDetailCash subtracts CashOverShortDetailOther from CashOverShort. DependsOn
' attributes name the properties each result reads. The class also builds a display description,
' copies status fields from another deposit, and has ID properties that raise change notifications
' and clear a cached dictionary.
Imports System.Text
Imports Brinofen.Common.Domain

<Serializable()> _
Partial Public Class TransactionCashDeposit
    Inherits EntityBase

    ''' <summary>
    ''' Decimal form of the TotalBanking formula. For example, cash 500, checks 100, skims 50, float
    ''' 200 and linked 80 give 500 + 100 + 50 - 200 - 80 = 370.
    ''' </summary>
    Public Shared Function CalculateTotalBanking(ByVal cashDeposit As Decimal, ByVal skims As Decimal, ByVal float As Decimal, ByVal linkedTotalBanking As Decimal, ByVal checkDeposit As Decimal) As Decimal
        Return cashDeposit + checkDeposit + skims - float - linkedTotalBanking
    End Function

    <DependsOn("Amt_Skims", "CashFloat2", "CashDeposit")> _
    Public ReadOnly Property TotalBanking() As Double
        Get
            ' CheckDeposit and LinkedTotalBanking are converted to Double; the other terms are
            ' used directly.
            Return CashDeposit + Convert.ToDouble(CheckDeposit) + Amt_Skims - CashFloat2 - Convert.ToDouble(LinkedTotalBanking)
        End Get
    End Property

    <DependsOn("CreditCard", "CardVisa", "CardMaster", "CardAMEX", "CardDiners", "CardOther", "CardDebit")> _
    Public ReadOnly Property Cards() As Double
        Get
            Return CreditCard + CardVisa + CardMaster + CardAMEX + CardDiners + CardOther + CardDebit
        End Get
    End Property


    <DependsOn("Amt_Skims", "CashFloat2", "CashDeposit", "EFTPOS", "Cheque", "Accounts", "Vouchers", "VoucherCheques", "PettyCash", "OtherUnpaid", "CashOut", "PaidIn")> _
    Public ReadOnly Property TotalTendered() As Double
        Get
            ' Non-cash tenders are added to banking and PaidIn is subtracted; the Cards total is
            ' not part of this sum.
            Return TotalBanking + EFTPOS + Cheque + Accounts + Vouchers + VoucherCheques + PettyCash + OtherUnPaid + CashOut - PaidIn
        End Get
    End Property

    <DependsOn("Amt_Skims", "CashFloat2", "CashDeposit", "EFTPOS", "Cheque", "Accounts", "Vouchers", "VoucherCheques", "PettyCash", "OtherUnpaid", "CashOut", "PaidIn", "RegisterSales")> _
    Public ReadOnly Property CashOverShort() As Double
        Get
            ' Each read also writes the result into CashOver. For example, tendered 1020 against
            ' register sales 1000 gives 20 over; a negative result means short.
            CashOver = TotalTendered - RegisterSales
            Return CashOver
        End Get
    End Property

    <DependsOn("Vouchers", "VouchersPolled", "VoucherCheques", "VoucherChequesPolled", "Cheque", "ChequesPolled")> _
    Public ReadOnly Property CashOverShortDetailOther() As Double
        Get
            ' Each term is counted minus polled, so it is positive when more was counted than
            ' polled.
            Return (Vouchers - VouchersPolled) + _
                (VoucherCheques - VoucherChequesPolled) + _
                (Cheque - ChequesPolled)
        End Get
    End Property


    <DependsOn("Amt_Skims", "CashFloat2", "CashDeposit", "EFTPOS", "Accounts", "Vouchers", "VoucherCheques", "PettyCash", "OtherUnpaid", "CashOut", "PaidIn", "RegisterSales", _
               "Vouchers", "VouchersPolled", "VoucherCheques", "VoucherChequesPolled", "Cheque", "ChequesPolled")> _
    Public ReadOnly Property CashOverShortDetailCash() As Double
        Get
            ' This is the over/short left after the voucher and cheque differences. For example,
            ' an over/short of 20 with 5 from those differences leaves 15 for cash.
            Return (CashOverShort - CashOverShortDetailOther)
        End Get
    End Property


    Public ReadOnly Property Description() As String
        Get
            ' The shared Empty instance shows only OperatorName and skips formatting.
            If Me Is TransactionCashDeposit.Empty Then
                Return OperatorName
            End If

            Dim sb As New StringBuilder
            Dim userName As String = String.Empty
            ' Only these two Type values add a name; any other Type leaves userName empty.
            Select Case Type
                Case "Cashier Close"
                    userName = If(String.IsNullOrEmpty(OperatorName), String.Empty, OperatorName).ToString
                Case "Shift Close"
                    userName = "Register " & RegisterNumber.ToString
            End Select

            ' {1:g} gives the general short date and time. A trailing asterisk marks a record
            ' whose StatusVerificationAuthorised is 0.
            sb.AppendFormat("{0} - {1:g} - {2} {3}", Type, CloseDate, userName, If(StatusVerificationAuthorised = 0, "*", ""))

            Return sb.ToString
        End Get
    End Property

#Region " Convenience and Bubbling "

    ''' <summary>
    ''' Copies only the four status flags and AuthorisedBy; amounts and IDs stay unchanged.
    ''' </summary>
    Public Sub UpdateStatus(ByVal fromDeposit As TransactionCashDeposit)

        StatusVerificationAuthorised = fromDeposit.StatusVerificationAuthorised
        StatusVerificationLocked = fromDeposit.StatusVerificationLocked
        StatusAuthorised = fromDeposit.StatusAuthorised
        StatusLocked = fromDeposit.StatusLocked
        AuthorisedBy = fromDeposit.AuthorisedBy

    End Sub

#End Region

#Region " Legacy Properties "

    ''' <summary>
    ''' Set to Nothing whenever one of the IDs below changes value.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

    Public Overridable Property TransactionCashDepositID() As Long
        Get
            Return _transactionCashDepositID
        End Get
        Set(ByVal Value As Long)
            ' Long is a value type, so the boxed values are never Nothing. The test therefore
            ' reduces to the Equals comparison, and the notification fires only when the value
            ' actually differs.
            If ((CObj(_transactionCashDepositID) Is Nothing) AndAlso (Not CObj(Value) Is Nothing)) OrElse ((Not CObj(Value) Is Nothing) AndAlso Not _transactionCashDepositID.Equals(Value)) OrElse ((CObj(Value) Is Nothing) AndAlso (Not CObj(_transactionCashDepositID) Is Nothing)) Then
                _transactionCashDepositID = Value
                OnPropertyChanged("TransactionCashDepositID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property EntityID() As Long
        Get
            Return _entityID
        End Get
        Set(ByVal Value As Long)
            If ((CObj(_entityID) Is Nothing) AndAlso (Not CObj(Value) Is Nothing)) OrElse ((Not CObj(Value) Is Nothing) AndAlso Not _entityID.Equals(Value)) OrElse ((CObj(Value) Is Nothing) AndAlso (Not CObj(_entityID) Is Nothing)) Then
                _entityID = Value
                OnPropertyChanged("EntityID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property EntityTypeID() As Long
        Get
            Return _entityTypeID
        End Get
        Set(ByVal Value As Long)
            If ((CObj(_entityTypeID) Is Nothing) AndAlso (Not CObj(Value) Is Nothing)) OrElse ((Not CObj(Value) Is Nothing) AndAlso Not _entityTypeID.Equals(Value)) OrElse ((CObj(Value) Is Nothing) AndAlso (Not CObj(_entityTypeID) Is Nothing)) Then
                _entityTypeID = Value
                OnPropertyChanged("EntityTypeID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property OwnerEntityID() As Long
        Get
            Return _ownerEntityID
        End Get
        Set(ByVal Value As Long)
            If ((CObj(_ownerEntityID) Is Nothing) AndAlso (Not CObj(Value) Is Nothing)) OrElse ((Not CObj(Value) Is Nothing) AndAlso Not _ownerEntityID.Equals(Value)) OrElse ((CObj(Value) Is Nothing) AndAlso (Not CObj(_ownerEntityID) Is Nothing)) Then
                _ownerEntityID = Value
                OnPropertyChanged("OwnerEntityID")
                _items = Nothing
            End If
        End Set
    End Property

#End Region

End Class
