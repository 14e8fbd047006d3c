' Turns point-of-sale events into back-office sales rows for this partial class: declined
' gift-card activations, site-information updates, refunds, training entries and cancellations.
' Each entry method builds one transaction from its rows. It writes a header row where it needs
' one, then item, condiment, discount, tender or indicator rows through AddRow or AddRowDB, and
' finishes with MarkReadyToSend. Refund rows are built from the shared Sale object, and the
' helpers negate its amounts and quantities. The transaction identity state (TransactionId,
' TransactionVersion) is set up by the GetTransactionId family before any rows are written, and
' every later row reads it. Any failed row stops the sequence and returns False, so
' MarkReadyToSend runs only after every earlier row has been accepted.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.Configuration
Imports Brinofen.LiveLink.Server.Database.MEOSPerformance.Extension
Imports MEOSPerformanceServiceExtension = Brinofen.LiveLink.Server.Database.MEOSPerformance.ServiceExtension
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.BusinessObjects
Imports Brinofen.POS.Common.Cads
Imports Brinofen.POS.Common.LiveLink
Imports Brinofen.POS.Common.LiveLink.Logging
Imports Xceed.Compression
Imports Xceed.Compression.Formats
Imports Xceed.Utils.Archives

Namespace MxCompris
    Partial Public Class Compris

#Region "Private-Members"

#End Region

#Region "Event Subscriber"
        ''' <summary>
        ''' Records the part of a gift-card activation that was declined as a small adjusting
        ''' transaction. For example, requested 50 and approved 30 give a declined amount of 20.
        ''' That writes a header of -20, a NonSalesItem item of -20 with quantity -1, a refund
        ''' financial row of +20 and a Cash payment row of -20.
        ''' </summary>
        Private Function AddEventGiftCardFailedActivation(ByVal saleEvent As SaleEventDetail) As Boolean
            ' A fully approved activation needs no adjustment and counts as handled without
            ' writing anything.
            If saleEvent.RequestedTotalAmount = saleEvent.ApprovedTotalAmount Then
                Return True
            End If

            Dim ret As Boolean
            ' The configuration decides whether the earlier transaction is matched by the POS
            ' transaction ID or by the order's unique ID.
            If (LiveLinkConfiguration.ComprisMatchGiftCardValidationFailByTransactionID) Then
                ret = GetTransactionIDByPOSID(saleEvent.TransactionId)
            Else
                ret = GetTransactionId(saleEvent.OrderUniqueId, False)
            End If
            ' A failed lookup is only logged and does not stop the method. The rows are still
            ' written, but TransactionVersion is not incremented for them.
            If (Not ret) Then
                AlertAndLogEvent(EventLogEntryType.Warning, "Failed to get historical transaction ID for failed gift-card activation ({0})", saleEvent.OrderUniqueId)
            Else
                TransactionVersion += 1
            End If

            Dim declinedAmount = saleEvent.RequestedTotalAmount - saleEvent.ApprovedTotalAmount
            ' BusinessDate must be exactly eight digits in yyyyMMdd form. ParseExact throws
            ' otherwise, and this method has no handler, so the exception reaches the caller.
            Dim bizDate = DateTime.ParseExact(saleEvent.BusinessDate,
                                              "yyyyMMdd",
                                              CultureInfo.InvariantCulture,
                                              DateTimeStyles.None)

            ' Event Header
            If Not AddRowDB("H",
                            String.Empty,
                            String.Empty,
                            saleEvent.TransactionId,
                            saleEvent.TerminalId,
                            0,
                            saleEvent.Time,
                            Convert.ToDouble(declinedAmount * -1),
                            0.0,
                            saleEvent.OrderUniqueId,
                            0,
                            saleEvent.Operator.OperatorId,
                            saleEvent.Operator.OperatorName,
                            Nothing,
                            Nothing,
                            0,
                            Me.TransactionVersion,
                            SalesServiceType.Undefined,
                            False,
                            0,
                            bizDate,
                            Nothing) Then

                ' Each row checks the result of the previous one, so a rejected row leaves the
                ' later rows unwritten and the transaction is not marked ready.
                Return False
            End If

            ' Gift Card Activation Item
            If Not AddRowDB("I",
                            "NonSalesItem",
                            "NonSalesItem",
                            saleEvent.TransactionId,
                            saleEvent.TerminalId,
                            0,
                            saleEvent.Time,
                            Convert.ToDouble(declinedAmount * -1),
                            -1,
                            saleEvent.Category,
                            LiveLinkConfiguration.ComprisReturnGiftCardID,
                            saleEvent.Operator.OperatorId,
                            saleEvent.Operator.OperatorName,
                            False,
                            Nothing,
                            0,
                            TransactionVersion,
                            SalesServiceType.Undefined,
                            False,
                            0,
                            bizDate,
                            Nothing) Then

                ' The refund row carries the positive declined amount and quantity 1. It balances
                ' the negative item row above.
                Return False
            End If

            ' Give Refund Item
            If Not AddRowDB("F",
                            "GiftCardFailedActivationRefund",
                            "GiftCardFailedActivationRefund",
                            saleEvent.TransactionId,
                            saleEvent.TerminalId,
                            0,
                            saleEvent.Time,
                            Convert.ToDouble(declinedAmount),
                            1,
                            saleEvent.Category,
                            LiveLinkConfiguration.ComprisReturnGiftCardID,
                            saleEvent.Operator.OperatorId,
                            saleEvent.Operator.OperatorName,
                            False,
                            Nothing,
                            0,
                            TransactionVersion,
                            SalesServiceType.Undefined,
                            False,
                            0,
                            bizDate,
                            Nothing) Then

                ' The Cash payment row is negative and backs out the declined portion from the
                ' tender side.
                Return False
            End If


            ' Financial Sales Item (to backout gift-card activation as payment)
            If Not AddRowDB("F",
                            "P",
                            "Payment",
                            saleEvent.TransactionId,
                            saleEvent.TerminalId,
                            0,
                            saleEvent.Time,
                            Convert.ToDouble(declinedAmount * -1),
                            1,
                            "Cash",
                            LiveLinkConfiguration.ComprisReturnGiftCardID,
                            saleEvent.Operator.OperatorId,
                            saleEvent.Operator.OperatorName,
                            False,
                            Nothing,
                            0,
                            TransactionVersion,
                            SalesServiceType.Undefined,
                            False,
                            0,
                            bizDate,
                            Nothing) Then

                Return False
            End If

            ' Marking ready comes only after all four rows succeed. This keeps a partly written
            ' adjustment from being sent.
            If Not MarkReadyToSend() Then
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Updates the Site-Info on the back-office server
        ''' </summary>
        Private Function SendSiteInfo(ByVal saleEvent As SaleEventDetail) As Boolean

            ' res changes only in the exception handler. The early Return statements inside the
            ' Try give their own results directly.
            Dim res As Boolean = True

            Try

                ' A disabled feature and a site with no name are both treated as success, so the
                ' caller does not see them as failures.
                If (Not LiveLinkConfiguration.ComprisSiteInfoUpdateEnabled) Then
                    Return True
                End If
                If (saleEvent.SiteInfo Is Nothing OrElse String.IsNullOrEmpty(saleEvent.SiteInfo.Name)) Then
                    Return True
                End If

                ' Builds a synthetic POS transaction ID from the event time formatted as 14 digits
                ' (yyyyMMddHHmmss) and negated. The negative sign keeps it apart from positive POS
                ' IDs. Two updates in the same second on the same terminal produce the same ID.
                Dim PosTransactionId As Long = CLng(String.Format("{0:yyyyMMddHHmmss}", saleEvent.Time)) * -1

                ' creates a unique sytems transaction id 
                GetTransactionId(PosTransactionId, saleEvent.Time, saleEvent.TerminalId)

                ' A non-zero ID means this POS ID, time and terminal already exist. The event is
                ' treated as a duplicate and counts as handled.
                If TransactionId <> 0 Then
                    ' The duplicate counts as handled, so no rows are written and MarkReadyToSend
                    ' is not called.
                    AlertAndLogEvent(EventLogEntryType.Warning, "Info: [SendSiteInfo] - SiteInfo Transaction ID already exists (POSTransactionId:{0} Time:{1:yyyy-MMM-dd HH:mm:ss}, TerminalID={2}", PosTransactionId, saleEvent.Time, saleEvent.TerminalId)
                    Return True
                End If

                ' Every SI row shares the synthetic ID, terminal, time and operator, and differs
                ' only in its subtype label and the text value passed in the category position.
                With saleEvent.SiteInfo

                    ' Site name
                    If AddRow("SI", "Name", "Name", PosTransactionId, saleEvent.TerminalId, 0, saleEvent.Time, 0, 0.0, .Name, 0, saleEvent.Operator.OperatorId, saleEvent.Operator.OperatorName, saleEvent.Operator.ShiftId, False, Nothing, SalesServiceType.Undefined, False, "", -1, saleEvent.BusinessDate, Nothing) = False Then
                        ' The Name row is always written because the guard above already required
                        ' a non-empty name. A failure here returns False before any optional field
                        ' is tried.
                        Return False
                    End If

                    ' Store number
                    If Not String.IsNullOrEmpty(.StoreNumber) Then
                        ' The optional fields below are written only when non-empty, so a blank
                        ' field adds no row instead of an empty one.
                        If AddRow("SI", "Number", "Number", PosTransactionId, saleEvent.TerminalId, 0, saleEvent.Time, 0, 0.0, .StoreNumber, 0, saleEvent.Operator.OperatorId, saleEvent.Operator.OperatorName, saleEvent.Operator.ShiftId, False, Nothing, SalesServiceType.Undefined, False, "", -1, saleEvent.BusinessDate, Nothing) = False Then
                            Return False
                        End If
                    End If

                    ' Phone Number
                    If Not String.IsNullOrEmpty(.PhoneNumber) Then
                        If AddRow("SI", "PhoneNumber", "PhoneNumber", PosTransactionId, saleEvent.TerminalId, 0, saleEvent.Time, 0, 0.0, .PhoneNumber, 0, saleEvent.Operator.OperatorId, saleEvent.Operator.OperatorName, saleEvent.Operator.ShiftId, False, Nothing, SalesServiceType.Undefined, False, "", -1, saleEvent.BusinessDate, Nothing) = False Then
                            Return False
                        End If
                    End If

                    ' Address of store
                    If Not String.IsNullOrEmpty(.Address) AndAlso AddRow("SI", "Address", "Address", PosTransactionId, saleEvent.TerminalId, 0, saleEvent.Time, 0, 0.0, .Address, 0, saleEvent.Operator.OperatorId, saleEvent.Operator.OperatorName, saleEvent.Operator.ShiftId, False, Nothing, SalesServiceType.Undefined, False, "", -1, saleEvent.BusinessDate, Nothing) = False Then
                        ' AndAlso short-circuits, so AddRow runs only for a non-empty value. The
                        ' method returns False only when that call fails.
                        Return False
                    End If

                    ' City of store
                    If Not String.IsNullOrEmpty(.City) AndAlso AddRow("SI", "City", "City", PosTransactionId, saleEvent.TerminalId, 0, saleEvent.Time, 0, 0.0, .City, 0, saleEvent.Operator.OperatorId, saleEvent.Operator.OperatorName, saleEvent.Operator.ShiftId, False, Nothing, SalesServiceType.Undefined, False, "", -1, saleEvent.BusinessDate, Nothing) = False Then
                        Return False
                    End If

                    ' State of store
                    If Not String.IsNullOrEmpty(.State) AndAlso AddRow("SI", "State", "State", PosTransactionId, saleEvent.TerminalId, 0, saleEvent.Time, 0, 0.0, .State, 0, saleEvent.Operator.OperatorId, saleEvent.Operator.OperatorName, saleEvent.Operator.ShiftId, False, Nothing, SalesServiceType.Undefined, False, "", -1, saleEvent.BusinessDate, Nothing) = False Then
                        Return False
                    End If

                    ' Zip of store
                    If Not String.IsNullOrEmpty(.Zip) AndAlso AddRow("SI", "PostCode", "PostCode", PosTransactionId, saleEvent.TerminalId, 0, saleEvent.Time, 0, 0.0, .Zip, 0, saleEvent.Operator.OperatorId, saleEvent.Operator.OperatorName, saleEvent.Operator.ShiftId, False, Nothing, SalesServiceType.Undefined, False, "", -1, saleEvent.BusinessDate, Nothing) = False Then
                        ' The postal code is stored under the subtype "PostCode" but comes from
                        ' the Zip property.
                        Return False
                    End If

                    ' MarkReadyToSend runs once after all site rows, so every field goes out in
                    ' one transaction.
                    If Not MarkReadyToSend() Then
                        Return False
                    End If
                End With

            Catch ex As Exception
                ' Any exception, including one from AddRow or the ID lookup, is logged and
                ' reported as failure rather than passed to the caller.
                res = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [SendSiteInfo] - " & ex.Message)
            End Try

            Return res

        End Function


#End Region

#Region "Add Refund,Training,Cancelled Events"

        ''' <summary>
        ''' Builds a full refund transaction from the current Sale. The header comes first, then
        ''' item, meal-deal, sale-level discount, coupon, tax and tender rows, and finally the
        ''' refund indicator row. The transaction is then marked ready. The first step that returns
        ''' False ends the method with False.
        ''' </summary>
        Private Function AddSaleRefund(ByVal refundType As String) As Boolean
            Dim result As Boolean = True

            Try
                ' creates a unique sytems transaction id to refund
                GetTransactionId(Sale.OrderUniqueId, True)

                ' The header's transaction-count value comes from configuration (1, 0 or -1). The
                ' second argument True marks the header for the refund path.
                If AddHeader(RefundTransactionCount(), True) = False Then
                    Return False
                End If

                ' Items come before meal deals, and the sale-level discount is added after both.
                ' Item and condiment discounts are already written inside AddRefundItems.
                If AddRefundItems(Sale.Items) = False Then
                    Return False
                End If
                If AddRefundMealDeals() = False Then
                    Return False
                End If

                If AddRefundDiscount(Sale.Discount) = False Then
                    Return False
                End If

                If AddRefundCoupons() = False Then
                    Return False
                End If

                ' must call before adding tenders in case a refund tax adjustment is needed
                If AddRefundTax() = False Then
                    Return False
                End If

                If AddRefundTenders() = False Then
                    Return False
                End If

                ' The indicator row goes last among the data rows because it carries the refund
                ' type and the link to the original transaction. MarkReadyToSend then runs only
                ' once everything else has succeeded.
                If AddRefund(refundType) = False Then
                    Return False
                End If

                If MarkReadyToSend() = False Then
                    Return False
                End If
            Catch ex As Exception
                result = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddSaleRefund] - " & ex.Message)
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Maps configuration to the header count for a refund. Increment wins when both flags are
        ''' set and gives 1; exclude alone gives 0; otherwise it gives -1, which takes the
        ''' transaction off the count.
        ''' </summary>
        Private Function RefundTransactionCount() As Integer

            If LiveLinkConfiguration.ComprisIncrementVoidsTransactionCount Then
                Return 1
            ElseIf LiveLinkConfiguration.ComprisExcludeVoidsFromTransactionCount Then
                Return 0
            Else
                Return -1
            End If

        End Function

        ''' <summary>
        ''' Writes a training transaction as a header with count 0 followed by the training row.
        ''' There is no exception handler, so an exception reaches the caller.
        ''' </summary>
        Private Function AddTrainingInfo(ByVal trainingType As String) As Boolean
            If AddHeader(0, False) = False Then
                Return False
            End If
            If AddTraining(trainingType) = False Then
                Return False
            End If
            If MarkReadyToSend() = False Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Records a cancelled sale as a header plus one "Cancelled" financial row. The header
        ''' counts the transaction as 1 only when configured to increment cancellations, and
        ''' otherwise as 0.
        ''' </summary>
        Private Function AddSaleCancel() As Boolean
            Dim result As Boolean = True

            Try
                If AddHeader(If(LiveLinkConfiguration.ComprisIncrementCancelledTransactionCount, 1, 0), False) = False Then
                    Return False
                End If

                ' The amount is the sale total, or the total minus tax when tax is excluded. For
                ' example, a total of 10.00 with tax 0.80 gives 9.20. The quantity is 1 and the
                ' sale type fills the category position.
                If AddRow("F", "Cancelled", "Cancelled", Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, If(LiveLinkConfiguration.ComprisExcludeTaxFromRefund, Sale.Total.Amount - Sale.TaxDetail.Amount, Sale.Total.Amount), 1,
                                                Sale.Type, Sale.Operator.ShiftId, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Sale.TaxExempt, Nothing, Sale.Total.Service, False, "", -1, Sale.BusinessDate, Nothing) = False Then
                    Return False
                End If

                If MarkReadyToSend() = False Then
                    Return False
                End If

            Catch ex As Exception
                result = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddSaleCancel] - {0}", ex.Message)
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Writes the "C"/"R" refund indicator row that ties this refund to the original sale
        ''' through LinkedTransNum.
        ''' </summary>
        Private Function AddRefund(ByVal refundType As String) As Boolean
            Dim Result As Boolean = True

            Try
                Dim cashierId As Integer = Sale.Operator.OperatorId
                Dim cashierName As String = Sale.Operator.OperatorName
                Dim ShiftId As Integer = Sale.Operator.ShiftId

                Dim LinkedTransNum As Integer
                Dim _ds As DataSet
                ' Looks up the original sale by its associated POS ID. The result is read from the
                ' tbSalesMain table of the returned DataSet.
                GetTransactionByPOSId(Sale.AssociatedTransId, _ds)

                ' Only the first matching row is used. Configuration chooses whether the link is
                ' the back-office TransactionID or the POSTransactionID. With no match, the link
                ' is 0.
                If _ds.Tables("tbSalesMain").Rows.Count > 0 Then
                    LinkedTransNum = If(LiveLinkConfiguration.ComprisUseTransactionIdToMapOriginalTransaction, _ds.Tables("tbSalesMain").Rows(0)("TransactionID"), _ds.Tables("tbSalesMain").Rows(0)("POSTransactionID"))
                Else
                    LinkedTransNum = 0
                End If

                ' When a security operator with a name is present, that person is recorded as the
                ' cashier for the refund. The shift ID still comes from the sale's main operator.
                If Not Sale.SecurityOperator.OperatorName = Nothing Then
                    cashierId = Sale.SecurityOperator.OperatorId
                    cashierName = Sale.SecurityOperator.OperatorName
                End If

                If AddRow("C", "R", "RefundedOrderIndicator", Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, If(LiveLinkConfiguration.ComprisExcludeTaxFromRefund, Sale.Total.Amount - Sale.TaxDetail.Amount, Sale.Total.Amount), 1, refundType, LinkedTransNum, cashierId, cashierName, ShiftId, Sale.TaxExempt, Nothing, Sale.Total.Service, False, "", -1, Sale.BusinessDate, Nothing) = False Then
                    Return False
                End If

            Catch ex As Exception
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddRefund] - " & ex.Message)
                Result = False
            End Try

            Return Result

        End Function

        ''' <summary>
        ''' Writes refund rows for a list of sale items, negating amounts and quantities.
        ''' MasterQuantity scales each value by the enclosing meal deal's quantity, and ParentId
        ''' links the item rows to that deal's row. Both default to values for ordinary top-level
        ''' items.
        ''' </summary>
        Private Function AddRefundItems(ByVal Items As List(Of SaleItem),
                                        Optional ByVal MasterQuantity As Integer = 1,
                                        Optional ByVal ParentId As Long = -1,
                                        Optional ByVal IsMealDealItem As Boolean = False) As Boolean

            Dim Result As Boolean = True
            Try
                For Each Item As SaleItem In Items
                    ' A voided item produces deletion rows instead of a normal item row. These
                    ' rows use subtype "7"/DeletionAfter when the void happened after
                    ' modification, and "6"/DeletionBefore otherwise.
                    If Item.Type = "void" Then

                        ' For a meal-deal item with ProcessMealDealAsSalesItem on, the amount is
                        ' 0. Otherwise it is -Price × MasterQuantity: for example, price 2.50 in a
                        ' deal of quantity 3 gives -7.50. The quantity is fixed at -1.
                        If AddRow("C", CStr(IIf(Item.PostModify, "7", "6")), CStr(IIf(Item.PostModify, "DeletionAfter", "DeletionBefore")), Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, If(IsMealDealItem AndAlso ProcessMealDealAsSalesItem, 0, -1 * Item.Price * MasterQuantity), -1, GetCode(Item), Item.Id, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Item.TaxExempt, Nothing, Sale.Total.Service, False, "", -1, Sale.BusinessDate, Nothing) = False Then
                            Return False
                        End If

                        ' The optional item-void row repeats the deletion. When the item's void
                        ' type matches the configured one, its name is added to the subtype with
                        ' spaces removed, for example "DeletionAfter-ManagerVoid".
                        If LiveLinkConfiguration.ComprisItemVoidEnabled Then
                            Dim voidSubType As String = CStr(IIf(Item.PostModify, "DeletionAfter", "DeletionBefore"))
                            If LiveLinkConfiguration.ComprisItemVoidType = Item.VoidType Then
                                voidSubType &= "-" & Item.VoidType.Replace(" ", "")
                            End If
                            If AddRow("IV", If(Item.PostModify, "7", "6"), voidSubType, Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, If(IsMealDealItem AndAlso ProcessMealDealAsSalesItem, 0, -1 * Item.Price * MasterQuantity), -1, GetCode(Item), Item.Id, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Item.TaxExempt, Nothing, Sale.Total.Service, False, "", -1, Sale.BusinessDate, Nothing) = False Then
                                Return False
                            End If
                        End If

                        ' Voided items pass CondimentVoid True so their condiments are written as
                        ' deletions too. A void item then skips its item discount through Continue
                        ' For.
                        If AddRefundCondiments(Item, MasterQuantity, True, Item.PostModify) = False Then
                            Return False
                        End If

                        Continue For
                    End If

                    ' Add Items
                    If AddRow("I", If(LiveLinkConfiguration.ComprisFieldToUseForPluNumber = "RecordSubType" AndAlso Not String.IsNullOrEmpty(Item.PLU), Item.PLU, If(Item.NonSalesItem, "NonSalesItem", String.Empty)), If(LiveLinkConfiguration.ComprisFieldToUseForPluNumber = "SubTypeDescription" AndAlso Not String.IsNullOrEmpty(Item.PLU), Item.PLU, If(Item.NonSalesItem, "NonSalesItem", String.Empty)), Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, If(IsMealDealItem AndAlso ProcessMealDealAsSalesItem, 0, -1 * Item.Price * MasterQuantity), -1 * Item.Quantity * MasterQuantity, GetCode(Item), Item.Id, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Item.TaxExempt, -1 * Item.Tax * MasterQuantity, Sale.Total.Service, False, "", ParentId, Sale.BusinessDate, Nothing) = False Then
                        ' Unlike the void branch, failures here stop the loop with Exit For. The
                        ' method still returns False.
                        Result = False
                        Exit For
                    End If

                    ' Refund Condiments
                    If AddRefundCondiments(Item, MasterQuantity, Nothing, Nothing) = False Then
                        Result = False
                        Exit For
                    End If

                    ' Item Discount
                    If AddRefundDiscount(Item.Discount) = False Then
                        Result = False
                        Exit For
                    End If
                Next

            Catch ex As Exception
                Result = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddRefundItems] - " & ex.Message)
            End Try

            Return Result

        End Function

        ''' <summary>
        ''' Writes refund rows for an item's condiments. Each value is scaled by the item quantity
        ''' and the meal-deal MasterQuantity. CondimentVoid chooses deletion rows instead of item
        ''' rows.
        ''' </summary>
        Private Function AddRefundCondiments(ByVal Item As SaleItem,
                                             Optional ByVal MasterQuantity As Integer = 1,
                                             Optional ByVal CondimentVoid As Boolean = False,
                                             Optional ByVal PostModify As Boolean = False) As Boolean

            Dim Result As Boolean = True
            Try
                For Each Condiment As SaleCondiment In Item.Condiments
                    If CondimentVoid Then
                        ' The deletion amount is -Price × item quantity × MasterQuantity. For
                        ' example, 0.50 × 2 × 3 gives -3.00. The quantity is included only when
                        ' ApplyVoidedCondimentQuantity is set; otherwise it is 0.
                        If AddRow("C", CStr(IIf(PostModify, "7", "6")), CStr(IIf(PostModify, "DeletionAfter", "DeletionBefore")), Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, -1 * Condiment.Price * Item.Quantity * MasterQuantity, If(LiveLinkConfiguration.ComprisApplyVoidedCondimentQuantity, -1 * Condiment.Quantity * Item.Quantity * MasterQuantity, 0), GetCode(Condiment), Condiment.Id, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Condiment.TaxExempt, Nothing, Sale.Total.Service, False, "", -1, Sale.BusinessDate, Nothing) = False Then
                            Return False
                        End If

                        If LiveLinkConfiguration.ComprisItemVoidEnabled Then
                            ' The item-void subtype here is taken from Item.PostModify and
                            ' Item.VoidType, not from the PostModify parameter. The only void
                            ' caller passes Item.PostModify, so the two agree.
                            Dim voidSubType As String = CStr(IIf(Item.PostModify, "DeletionAfter", "DeletionBefore"))
                            If LiveLinkConfiguration.ComprisItemVoidType = Item.VoidType Then
                                voidSubType &= "-" & Item.VoidType.Replace(" ", "")
                            End If
                            If AddRow("IV", If(Item.PostModify, "7", "6"), voidSubType, Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, -1 * Condiment.Price * Item.Quantity * MasterQuantity, If(LiveLinkConfiguration.ComprisApplyVoidedCondimentQuantity, -1 * Condiment.Quantity * Item.Quantity * MasterQuantity, 0), GetCode(Condiment), Condiment.Id, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Condiment.TaxExempt, Nothing, Sale.Total.Service, False, "", -1, Sale.BusinessDate, Nothing) = False Then
                                Return False
                            End If
                        End If

                        ' Voided condiments skip their discount rows, which matches how voided
                        ' items skip theirs.
                        Continue For
                    Else
                        ' Add Condiment items. Condiments have quantity in item, and multiplied by quantity in condiment (which is override)
                        If AddRow("I", String.Empty, String.Empty, Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, -1 * Condiment.Price * Item.Quantity * MasterQuantity, -1 * Condiment.Quantity * Item.Quantity * MasterQuantity, GetCode(Condiment), Condiment.Id, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Condiment.TaxExempt, -1 * Condiment.Tax * Item.Quantity * MasterQuantity, Sale.Total.Service, False, "", -1, Sale.BusinessDate, Nothing) = False Then
                            Return False
                        End If
                    End If

                    ' Each condiment's own discount becomes a negated refund discount row. A
                    ' condiment without a discount adds no row.
                    If AddRefundDiscount(Condiment.Discount) = False Then
                        Return False
                    End If
                Next
            Catch ex As Exception
                Result = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddRefundCondiments] - " & ex.Message)
            End Try

            Return Result
        End Function

        ''' <summary>
        ''' Writes refund rows for each meal deal in the sale: a combo or discount row for the deal,
        ''' then its component items. The deal's quantity is passed to them as the multiplier.
        ''' </summary>
        Private Function AddRefundMealDeals() As Boolean

            Dim Result As Boolean = True

            ' meal deals
            Try
                For Each mealDeal As SaleMealDeal In Sale.MealDeals
                    Dim mealDealId As Long = -1
                    ' The quantity is negated only for the duration of AddMealDealCombo and then
                    ' restored. This way the combo row is written as a refund, while
                    ' AddRefundItems below still receives the positive quantity and does its own
                    ' negation.
                    If ApplyMealDealCombo Then
                        mealDeal.Quantity *= -1
                        If Not AddMealDealCombo(mealDeal, mealDealId) Then
                            Return False
                        End If
                        mealDeal.Quantity *= -1
                    ElseIf mealDeal.UnitDiscountAmount <> 0.0 Then
                        If Not AddRow("F", "D", "Discount", Sale.TransactionId, Sale.TerminalId, 0, Sale.Time, -1 * (mealDeal.Quantity * mealDeal.UnitDiscountAmount), -1 * mealDeal.Quantity, mealDeal.DiscountName, mealDeal.PluCodeID, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Sale.TaxExempt, Nothing, Sale.Total.Service, False, "", -1, Sale.BusinessDate, Nothing) Then
                            Return False
                        End If
                    End If

                    ' the meal deal items
                    If Not AddRefundItems(mealDeal.Items, mealDeal.Quantity, mealDealId, True) Then
                        Return False
                    End If
                Next

            Catch ex As Exception
                Result = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddRefundMealDeals] - " & ex.Message)
            End Try

            Return Result
        End Function

        ''' <summary>
        ''' Writes one negated discount row for the given discount. When the discount is Nothing, no
        ''' row is written and the result is True.
        ''' </summary>
        Private Function AddRefundDiscount(ByVal Discount As SaleDiscount) As Boolean
            Dim Result As Boolean = True
            Try
                If Not Discount Is Nothing Then
                    ' The PLU placement follows the same configuration as item rows, with "D" and
                    ' "Discount" used when no PLU applies. The discount's text form fills the
                    ' category position and its Type fills the ID position.
                    If AddRow("F", If(LiveLinkConfiguration.ComprisFieldToUseForPluNumber = "RecordSubType" AndAlso Not String.IsNullOrEmpty(Discount.plu), Discount.plu, "D"), If(LiveLinkConfiguration.ComprisFieldToUseForPluNumber = "SubTypeDescription" AndAlso Not String.IsNullOrEmpty(Discount.plu), Discount.plu, "Discount"), Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, -1 * Discount.Amount, -1, Discount.ToString, Discount.Type, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Sale.TaxExempt, Nothing, Sale.Total.Service, False, "", -1, Sale.BusinessDate, Nothing) = False Then
                        Result = False
                    End If
                End If
            Catch ex As Exception
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddRefundDiscount] - " & ex.Message)
            End Try

            Return Result
        End Function


#End Region

    End Class
End Namespace
