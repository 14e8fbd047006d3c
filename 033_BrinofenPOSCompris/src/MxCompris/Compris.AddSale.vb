' Turns the current Sale into a sequence of export rows through AddRow and AddItemRowDB, for
' normal sales and for refunds. AddSale drives a normal sale: it gets the transaction id, then
' writes the header, items, meal deals, discount, coupons, tax, tenders, surcharges, control
' events and delivery grid in that fixed order. Each step returns False on failure, and the chain
' stops at the first False. The refund helpers mirror the sale helpers with amounts and quantities
' negated. All methods share the Sale object and the SequenceNo counter, and they read behaviour
' switches from LiveLinkConfiguration.
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.POS.Common

Namespace MxCompris
Partial Public Class Compris

#Region "AddSale"
    Private Function AddSale() As Boolean
        ' Preset to True, so a voided-and-closed sale writes no rows and still counts as a
        ' success. Only a failing step or an exception turns the result to False.
        AddSale = True

        Try
            ' Runs before any row is built, because every row below is stamped with
            ' Sale.TransactionId.
            GetTransactionId(Sale.OrderUniqueId, True)
            If Not Sale.VoidClosed Then
                If Sale.Training Then
                    If Not AddTrainingInfo("Training") Then Return False
                Else
                    ' A header count of 0 keeps the sale out of the transaction count. This
                    ' happens only when the exclude setting is non-empty and equals the sale's
                    ' total type, for example setting "Waste" with Sale.Total.Type "Waste". Any
                    ' other type gets the default count of 1.
                    If Not String.IsNullOrEmpty(LiveLinkConfiguration.ComprisExcludeTotalTypeFromTransactionCount) AndAlso LiveLinkConfiguration.ComprisExcludeTotalTypeFromTransactionCount = Sale.Total.Type Then
                        If Not AddHeader(0, False) Then Return False
                    Else
                        If Not AddHeader(1, False) Then Return False
                    End If
                    ' Passing -1 as the parent sequence means the top-level items have no combo
                    ' parent, unlike the meal deal items added in AddMealDeals.
                    If Not AddItems(Sale.Items, 1, -1, False) Then Return False
                    If Not AddMealDeals() Then Return False
                    If Not AddDiscount(Sale.Discount) Then Return False
                    If Not AddCoupons() Then Return False
                    If Not AddTax() Then Return False
                    If Not AddTenders() Then Return False
                    If Not AddSurcharges() Then Return False
                    If Not AddControlEvents() Then Return False
                    If Not AddDeliveryGrid() Then Return False
                    If Not MarkReadyToSend() Then Return False
                End If
            End If

        Catch ex As Exception
            ' The exception is logged and swallowed, and the False result tells the caller that
            ' rows already written for this sale may be incomplete.
            AddSale = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddSale] - " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes the "H" row that carries the sale total and then a "C" OperatorShift control row.
    ''' IsRefund negates the total, so a total of 12.50 is written as -12.50. Only the result of the
    ''' header row decides the return value.
    ''' </summary>
    Private Function AddHeader(Optional ByVal Count As Integer = 1, Optional ByVal IsRefund As Boolean = False) As Boolean
        AddHeader = True


        Try
            ' The header is the only row built here with True in the argument position after
            ' Sale.Total.Service. Every other AddRow call in this class passes False there.
            If Not AddRow("H", String.Empty, String.Empty, Sale.TransactionId, Sale.TerminalId, 0, Sale.Time, If(IsRefund, -Sale.Total.Amount, Sale.Total.Amount), Count, Sale.OrderUniqueId, 0, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Sale.TaxExempt, , Sale.Total.Service, True, , , Sale.BusinessDate) Then
                Return False
            End If
            ' The shift id fills the amount, quantity, index and shift positions, so the row
            ' carries the shift number rather than any money value.
            AddRow("C", "OperatorShift", "OperatorShift", Sale.TransactionId, Sale.TerminalId, 0, Sale.Time, Sale.Operator.ShiftId, Sale.Operator.ShiftId, String.Empty, Sale.Operator.ShiftId, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, False, , Sale.Total.Service, False, , , Sale.BusinessDate)

        Catch ex As Exception
            AddHeader = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddHeader] - " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes one "F" row with subtype "M", using the given label as its description. The row
    ''' carries the full sale total and the guest count, and its quantity is 1.
    ''' </summary>
    Private Function AddTraining(ByVal trainingType As String) As Boolean
        AddTraining = True
        Try
            If Not AddRow("F", "M", trainingType, Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time,
                          Sale.Total.Amount, 1, Sale.OrderUniqueId, Sale.Operator.ShiftId, Sale.Operator.OperatorId,
                          Sale.Operator.OperatorName, Sale.Operator.ShiftId, Sale.TaxExempt, , Sale.Total.Service, False, , , Sale.BusinessDate) Then
                Return False
            End If
        Catch ex As Exception
            AddTraining = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddTraining] - " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes a pair of rows per tax detail: its net sales and its tax amount. This happens only
    ''' when the sale is not tax exempt and the taxable-sales setting is on. Otherwise it writes
    ''' nothing and returns True. It has no Try block, so its exceptions reach the catch in AddTax
    ''' or AddRefundTax.
    ''' </summary>
    Private Function AddTaxableSales(ByVal isRefund As Boolean) As Boolean
        If Sale.TaxExempt Then Return True
        If LiveLinkConfiguration.ComprisApplyTaxableSalesCalculation Then
            Dim taxableSales As Double = 0.0
            Dim taxAmount As Double = 0.0
            Dim taxDescription As String
            Dim taxRateNetSalesLabel As String
            Dim taxRateAmountLabel As String
            Dim taxRateNetSalesCode As String
            Dim taxRateAmountCode As String
            ' The sign is applied to both amounts and used as the row quantity. For a refund, a
            ' detail with NetSalesAmount 10.00 and Amount 0.80 becomes rows of -10.00 and -0.80,
            ' each with quantity -1.
            Dim i As Integer = If(isRefund, -1, 1)

            For Each t As SaleTaxDetail In Sale.TaxDetailList
                taxableSales = i * t.NetSalesAmount
                taxAmount = i * t.Amount
                ' A detail is skipped only when both values are zero. A zero-rate detail with net
                ' sales still produces its two rows.
                If taxAmount <> 0.0 OrElse taxableSales <> 0.0 Then
                    ' Spaces are stripped so the description can be appended to the code. "State
                    ' Tax" gives codes "TaxRateNetSalesStateTax" and "TaxRateAmountStateTax".
                    taxDescription = t.Description.Replace(" ", "")
                    taxRateNetSalesLabel = "TaxRateNetSales"
                    taxRateNetSalesCode = "TaxRateNetSales" & taxDescription
                    taxRateAmountLabel = "TaxRateAmount"
                    taxRateAmountCode = "TaxRateAmount" & taxDescription
                    If Not AddRow("F", taxRateNetSalesLabel, taxRateNetSalesLabel, Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, taxableSales, i, taxRateNetSalesCode, 0, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Sale.TaxExempt, , Sale.Total.Service, False, , , Sale.BusinessDate) Then Return False
                    If Not AddRow("F", taxRateAmountLabel, taxRateAmountLabel, Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, taxAmount, i, taxRateAmountCode, 0, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Sale.TaxExempt, , Sale.Total.Service, False, , , Sale.BusinessDate) Then Return False

                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes the overall tax row with quantity 0 and an optional VATID row, then delegates the
    ''' per-rate breakdown to AddTaxableSales.
    ''' </summary>
    Private Function AddTax() As Boolean
        AddTax = True

        Try
            If Not AddRow("F", "T", "TaxAmount", Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, Sale.TaxDetail.Amount, 0, Sale.TaxDetail.Description, Sale.TaxDetail.Index, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Sale.TaxExempt, , Sale.Total.Service, False, , , Sale.BusinessDate) Then Return False
            ' The VATID row repeats the tax amount but puts the VAT id in the code position. It is
            ' written only when the sale has a non-empty VatID.
            If Not String.IsNullOrEmpty(Sale.VatID) Then
                If Not AddRow("F", "VATID", "VATID", Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, Sale.TaxDetail.Amount, 0, Sale.VatID, 0, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Sale.TaxExempt, , Sale.Total.Service, False, , , Sale.BusinessDate) Then Return False
            End If
            Return AddTaxableSales(False)

        Catch ex As Exception
            AddTax = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddTax] - " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Adds optional "C" rows for the terminal name and the invoice number, each written only when
    ''' its value is non-empty. The amount and quantity are 0. The results of these AddRow calls are
    ''' not checked, so this method returns False only on an exception.
    ''' </summary>
    Private Function AddControlEvents() As Boolean
        AddControlEvents = True

        Try
            If Not String.IsNullOrEmpty(Sale.TerminalName) Then
                AddRow("C", "TerminalName", "TerminalName", Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, 0, 0, Sale.TerminalName, 0, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, False, , Sale.Total.Service, False, , , Sale.BusinessDate)
            End If
            If Not String.IsNullOrEmpty(Sale.InvoiceNumber) Then
                AddRow("C", "InvoiceNumber", "InvoiceNumber", Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, 0, 0, Sale.InvoiceNumber, 0, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, False, , Sale.Total.Service, False, , , Sale.BusinessDate)
            End If

        Catch ex As Exception
            AddControlEvents = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddControlEvents] - " & ex.Message)
        End Try
    End Function

    Private Function AddCoupons() As Boolean
        AddCoupons = True
        Try
            ' These locals are reassigned on every coupon pass, so one coupon's security operator
            ' never carries over to the next coupon.
            Dim operatorId As Integer = Sale.Operator.OperatorId
            Dim operatorName As String = Sale.Operator.OperatorName
            Dim shiftId As Integer = Sale.Operator.ShiftId

            For Each Coupon As SaleCoupon In Sale.Coupons
                ' Comparing a String with Nothing in Visual Basic also treats "" as Nothing, so an
                ' empty security operator name keeps the sale operator. The shift id always
                ' stays the sale operator's.
                If Coupon.SecurityOperator.OperatorName <> Nothing Then
                    operatorId = Coupon.SecurityOperator.OperatorId
                    operatorName = Coupon.SecurityOperator.OperatorName
                Else
                    operatorId = Sale.Operator.OperatorId
                    operatorName = Sale.Operator.OperatorName
                End If
                ' The coupon PLU replaces the subtype ("F") only when the setting is
                ' "RecordSubType". It replaces the description ("Free") only when the setting is
                ' "SubTypeDescription". An empty PLU keeps the defaults. The amount is the line
                ' total, so 2.50 × 2 coupons gives 5.00.
                If Not AddRow("F", If(LiveLinkConfiguration.ComprisFieldToUseForPluNumber = "RecordSubType" AndAlso Not String.IsNullOrEmpty(Coupon.plu), Coupon.plu, "F"), If(LiveLinkConfiguration.ComprisFieldToUseForPluNumber = "SubTypeDescription" AndAlso Not String.IsNullOrEmpty(Coupon.plu), Coupon.plu, "Free"), Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, Coupon.Amount * Coupon.Quantity, Coupon.Quantity, Coupon.ToString, Coupon.Type, operatorId, operatorName, shiftId, Sale.TaxExempt, , Sale.Total.Service, False, , , Sale.BusinessDate) Then Return False
            Next

        Catch ex As Exception
            AddCoupons = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddCoupons] - " & ex.Message)
        End Try
    End Function

    Private Function AddTenders() As Boolean
        AddTenders = True
        Try

            For Each Tender As SaleTender In Sale.Tenders
                ' A tender without EFT details gets one Payment row for its own amount. A tender
                ' with details is written only through its EFT lines in AddEftDetails, and the
                ' tender's own Amount is not written.
                If Tender.EftDetails.Count <= 0 Then
                    If Not AddRow("F", "P", "Payment", Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time,
                                     Tender.Amount, Tender.Quantity, Tender.Type, Tender.Id, Sale.Operator.OperatorId,
                                     Sale.Operator.OperatorName, Sale.Operator.ShiftId, Sale.TaxExempt, , Sale.Total.Service, False, , , Sale.BusinessDate) Then Return False
                Else
                    If Not AddEftDetails(Tender, False) Then Return False
                End If
            Next

            ' Change given is written as a negative cash payment with quantity 0. For example,
            ' 3.00 change becomes -3.00 "CASH CHANGE", so the payment rows net to the amount
            ' actually kept.
            If Sale.ChangeAmount > 0 Then
                If Not AddRow("F", "P", "Payment", Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time,
                              -1 * Sale.ChangeAmount, 0, "CASH CHANGE", 0, Sale.Operator.OperatorId, Sale.Operator.OperatorName,
                              Sale.Operator.ShiftId, Sale.TaxExempt, , Sale.Total.Service, False, , , Sale.BusinessDate) Then Return False
            End If

        Catch ex As Exception
            AddTenders = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddTenders] - " & ex.Message)
        End Try
    End Function

    Private Function AddSurcharges() As Boolean
        ' An empty surcharge list returns True at once, without entering the Try block.
        If Not Sale.SurchargeList.Any() Then Return True

        Try
            For Each surcharge As SaleSurcharge In Sale.SurchargeList
                ' The guest count position is 0 here, unlike most "F" rows, which pass
                ' Sale.GuestCount.
                If Not AddRow("F", "Surcharge", "Surcharge", Sale.TransactionId, Sale.TerminalId, 0, Sale.Time, CDbl(surcharge.Amount), 1, surcharge.Type, 0, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Sale.TaxExempt, , Sale.Total.Service, False, , , Sale.BusinessDate) Then Return False
                ' The tax row is skipped when the surcharge tax is 0 or Decimal.MinValue.
                ' Otherwise it is written as a second Surcharge row whose code is the type plus "
                ' TAX".
                If surcharge.Tax <> 0D AndAlso surcharge.Tax <> Decimal.MinValue Then
                    If Not AddRow("F", "Surcharge", "Surcharge", Sale.TransactionId, Sale.TerminalId, 0, Sale.Time, CDbl(surcharge.Tax), 1, surcharge.Type & " TAX", 0, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Sale.TaxExempt, , Sale.Total.Service, False, , , Sale.BusinessDate) Then Return False
                End If
            Next

        Catch ex As Exception
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddSurcharges] - " & ex.Message)
            Return False
        End Try
        Return True
    End Function

#End Region

    ''' <summary>
    ''' This is the refund counterpart of AddCoupons, with the amount and quantity negated: 2
    ''' coupons at 2.50 give -5.00 with quantity -2. Every row uses the sale operator, and a
    ''' coupon's security operator is never used here.
    ''' </summary>
    Private Function AddRefundCoupons() As Boolean
        AddRefundCoupons = True
        Try
            For Each Coupon As SaleCoupon In Sale.Coupons
                If Not AddRow("F", If(LiveLinkConfiguration.ComprisFieldToUseForPluNumber = "RecordSubType" AndAlso Not String.IsNullOrEmpty(Coupon.plu), Coupon.plu, "F"), If(LiveLinkConfiguration.ComprisFieldToUseForPluNumber = "SubTypeDescription" AndAlso Not String.IsNullOrEmpty(Coupon.plu), Coupon.plu, "Free"), Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, (Coupon.Amount * Coupon.Quantity) * -1, Coupon.Quantity * -1, Coupon.ToString, Coupon.Type, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Sale.TaxExempt, , Sale.Total.Service, False, , , Sale.BusinessDate) Then Return False
            Next

        Catch ex As Exception
            AddRefundCoupons = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddRefundCoupons] - " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' This is the refund counterpart of AddTax. The overall tax is negated and given quantity -1,
    ''' no VATID row is written, and AddTaxableSales is called with the refund sign.
    ''' </summary>
    Private Function AddRefundTax() As Boolean
        AddRefundTax = True

        Try
            If Not AddRow("F", "T", "TaxAmount", Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, -1 * Sale.TaxDetail.Amount, -1, Sale.TaxDetail.Description, Sale.TaxDetail.Index, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Sale.TaxExempt, , Sale.Total.Service, False, , , Sale.BusinessDate) Then Return False
            Return AddTaxableSales(True)

        Catch ex As Exception
            AddRefundTax = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddRefundTax] - " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' This mirrors AddTenders with every sign flipped. Plain tenders are negated, EFT tenders go
    ''' through AddEftDetails with isRefund True, and change is written as a positive amount.
    ''' </summary>
    Private Function AddRefundTenders() As Boolean
        AddRefundTenders = True
        Try

            For Each Tender As SaleTender In Sale.Tenders
                If Tender.EftDetails.Count <= 0 Then
                    If Not AddRow("F", "P", "Payment", Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time,
                                     (-1 * Tender.Amount), -1 * Tender.Quantity, Tender.Type, Tender.Id, Sale.Operator.OperatorId,
                                     Sale.Operator.OperatorName, Sale.Operator.ShiftId, Sale.TaxExempt, , Sale.Total.Service, False, , , Sale.BusinessDate) Then Return False        ' ticket 8271, payment would not be sent when there is a check and another tender payed together.
                Else
                    If Not AddEftDetails(Tender, True) Then Return False
                End If
            Next

            ' Change is positive here because the sale-side change row is negative. A 3.00 change
            ' becomes +3.00 on the refund.
            If Sale.ChangeAmount > 0 Then
                If Not AddRow("F", "P", "Payment", Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time,
                              Sale.ChangeAmount, 0, "CASH CHANGE", 0, Sale.Operator.OperatorId, Sale.Operator.OperatorName,
                              Sale.Operator.ShiftId, Sale.TaxExempt, , Sale.Total.Service, False, , , Sale.BusinessDate) Then Return False
            End If

        Catch ex As Exception
            AddRefundTenders = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddRefundTenders] - " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes up to two Payment rows per EFT detail: one for the charge and one for debit cash
    ''' back. Both are signed by isRefund, and the quantity is -1 or 1. The detail's Reversal flag,
    ''' converted to Integer, fills the position that plain tenders use for Tender.Id.
    ''' </summary>
    Private Function AddEftDetails(ByVal Tender As SaleTender, ByVal isRefund As Boolean) As Boolean
        AddEftDetails = True

        Try
            For Each eftDetails As SaleEftDetail In Tender.EftDetails
                If eftDetails.ChargeAmount <> 0 Then
                    ' The card-type mapping runs on the detail before its row reads
                    ' eftDetails.Type. It runs only for details with a non-zero charge.
                    CreditCardType.MapEftCardType(eftDetails)
                    If Not AddRow("F", "P", "Payment", Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, eftDetails.ChargeAmount * CInt(IIf(isRefund, -1, 1)), If(isRefund, -1, 1), eftDetails.Type, CInt(eftDetails.Reversal), Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Sale.TaxExempt, , Sale.Total.Service, False, , , Sale.BusinessDate) Then Return False
                End If

                ' Cash back is checked on its own, so a detail with a zero charge and 10.00 cash
                ' back still gets a "CASHOUT" row. On a refund that row would be -10.00.
                If eftDetails.DebitCashBack <> 0 Then
                    If Not AddRow("F", "P", "Payment", Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, eftDetails.DebitCashBack * CInt(IIf(isRefund, -1, 1)), If(isRefund, -1, 1), "CASHOUT", CInt(eftDetails.Reversal), Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Sale.TaxExempt, , Sale.Total.Service, False, , , Sale.BusinessDate) Then Return False
                End If
            Next

        Catch ex As Exception
            AddEftDetails = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddEftDetails] - " & ex.Message)
        End Try
    End Function

#Region "Meal Deals"

    ''' <summary>
    ''' Each meal deal follows one of three paths chosen by ApplyMealDealCombo and whether its Type
    ''' is "void". Then its items are always added, and for non-void deals its discount is added
    ''' too. Combo mode writes a parent combo row. Non-combo mode writes a plain discount row
    ''' instead. A voided deal in combo mode writes deletion rows.
    ''' </summary>
    Private Function AddMealDeals() As Boolean
        AddMealDeals = True

        Try

            For Each MealDeal As SaleMealDeal In Sale.MealDeals

                'Want to send the mealDeals if we are never going to send combos
                If Not ApplyMealDealCombo AndAlso MealDeal.UnitDiscountAmount <> 0 AndAlso Not MealDeal.Type = "void" Then
                    ' The discount is the line total, so Quantity 2 × UnitDiscountAmount 1.50
                    ' gives 3.00, written with quantity 1.
                    If Not AddRow("F", "D", "Discount", Sale.TransactionId, Sale.TerminalId, 0, Sale.Time, MealDeal.Quantity * MealDeal.UnitDiscountAmount, 1, CStr(MealDeal.DiscountName), MealDeal.PluCodeID, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Sale.TaxExempt, , Sale.Total.Service, False, , , Sale.BusinessDate) Then Return False
                End If

                ' This stays -1 unless AddMealDealCombo writes a parent row. AddItems then
                ' receives -1, the same value AddSale uses for top-level items.
                Dim comboItemSeq As Long = -1
                If ApplyMealDealCombo AndAlso MealDeal.Type <> "void" Then
                    If Not AddMealDealCombo(MealDeal, comboItemSeq) Then
                        Return False
                    End If
                End If

                If ApplyMealDealCombo AndAlso MealDeal.Type = "void" AndAlso MealDeal.UnitDiscountAmount <> 0 Then
                    ' The first item's PostModify flag chooses subtype "7"/DeletionAfter over
                    ' "6"/DeletionBefore. A deal with no items falls back to DeletionBefore.
                    Dim itemAfterContext As Boolean = If(MealDeal.Items.Count > 0, MealDeal.Items(0).PostModify, False)
                    ' Two deletion rows are written, a "C" row coded with the void type and an
                    ' "IV" row coded with the description. Each carries the unit discount negated
                    ' and not multiplied by quantity, so 1.50 becomes -1.50 whatever the deal
                    ' quantity is.
                    If Not AddRow("C", If(itemAfterContext, "7", "6"), If(itemAfterContext, "DeletionAfter", "DeletionBefore"), Sale.TransactionId, Sale.TerminalId, 0, Sale.Time, (-1 * MealDeal.UnitDiscountAmount), 0, MealDeal.voidType, MealDeal.PluCodeID, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Sale.TaxExempt, , Sale.Total.Service, False, , , Sale.BusinessDate) Then Return False
                    If Not AddRow("IV", If(itemAfterContext, "7", "6"), If(itemAfterContext, "DeletionAfter", "DeletionBefore"), Sale.TransactionId, Sale.TerminalId, 0, Sale.Time, (-1 * MealDeal.UnitDiscountAmount), 0, MealDeal.Description, MealDeal.PluCodeID, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Sale.TaxExempt, , Sale.Total.Service, False, , , Sale.BusinessDate) Then Return False
                End If

                ' The deal quantity is passed with the items along with the combo parent sequence.
                ' The True flag marks these as meal deal items, unlike the False passed for the
                ' sale's own items.
                If Not AddItems(MealDeal.Items, MealDeal.Quantity, comboItemSeq, True) Then
                    Return False
                End If


                If MealDeal.Type <> "void" Then
                    If Not AddDiscount(MealDeal.Discount) Then Return False
                End If
            Next

        Catch ex As Exception
            AddMealDeals = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddMealDeals] - " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes the combo parent item and, when needed, a linked discount row. It returns the parent
    ''' row id to the caller through parentId. It has no Try block, so exceptions are caught and
    ''' logged by AddMealDeals. SequenceNo is bumped before each row, which gives the two rows
    ''' consecutive numbers.
    ''' </summary>
    Private Function AddMealDealCombo(ByVal MealDeal As SaleMealDeal, ByRef parentId As Long) As Boolean
        SequenceNo += 1
        ' The parent row carries a price only when UseMealDealPrice or ProcessMealDealAsSalesItem
        ' is set: Quantity 2 × UnitPrice 5.99 gives 11.98. Otherwise its amount is 0. A voided
        ' deal uses "IV" instead of "I".
        parentId = AddItemRowDB(CStr(IIf(MealDeal.Type = "void", "IV", "I")), String.Empty, String.Empty, Sale.TransactionId, Sale.TerminalId, 0, Sale.Time, If(UseMealDealPrice OrElse ProcessMealDealAsSalesItem, MealDeal.Quantity * MealDeal.UnitPrice, 0), MealDeal.Quantity, GetCode(MealDeal), MealDeal.PluCodeID, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.TaxExempt, Nothing, SequenceNo, TransactionVersion, Sale.Total.Service, False, 0, Sale.BusinessDate)
        ' AddItemRowDB signals failure with a negative id, and that id is also what goes back to
        ' AddMealDeals as the item parent.
        If parentId < 0 Then Return False

        ' No discount row is written when the deal is processed as a sales item or has no
        ' discount.
        If MealDeal.UnitDiscountAmount <> 0 AndAlso Not ProcessMealDealAsSalesItem Then
            SequenceNo += 1
            Dim discPlu As String = "F"
            Dim discTy As String = "D"
            Dim discReason As String = "Discount"
            Dim discCode As String = CStr(MealDeal.DiscountName)
            Dim discAmount As Decimal = MealDeal.Quantity * MealDeal.UnitDiscountAmount
            Dim discQty As Integer = MealDeal.Quantity
            ' In this mode the discount becomes a combo item line rather than a "D" discount row.
            ' It takes the combo's own code and a quantity of 0, so the deal's item count is not
            ' inflated. For example, Quantity 2 × 1.50 is written as -3.00.
            If ApplyMealDealDiscountAsComboItem Then
                discPlu = IIf(MealDeal.Type = "void", "IV", "I")
                discTy = String.Empty
                discReason = String.Empty
                discCode = GetCode(MealDeal)
                'Show the discount in the items list as a negative amount
                discAmount *= -1D
                discQty = 0
            End If
            ' Passing parentId links the discount row to the combo row written above. A negative
            ' id here fails the whole meal deal.
            If AddItemRowDB(discPlu, discTy, discReason, Sale.TransactionId, Sale.TerminalId, 0, Sale.Time, discAmount, CInt(discQty), discCode, MealDeal.PluCodeID, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.TaxExempt, Nothing, SequenceNo, TransactionVersion, Sale.Total.Service, False, parentId, Sale.BusinessDate) < 0 Then Return False
        End If

        Return True
    End Function

#End Region

End Class
End Namespace
