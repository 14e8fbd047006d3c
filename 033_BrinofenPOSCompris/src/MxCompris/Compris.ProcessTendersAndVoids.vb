' Parses the tender, change, surcharge, tax, operator and void, refund, cancel, waste and tendered
' elements of a sale message into the shared Sale object of the Compris class. Most functions walk
' the element's child nodes, match on node name, ignore unknown names, and copy values into fields
' through GetXmlChildValue or GetXmlAttribute. A False from a checked read jumps to OnExit so the
' function returns False, and a caught exception is logged through AlertAndLogEvent and also
' yields False. The transaction functions read the training attribute and call ProcessSaleDetails
' before they either record training info and stop, or pass the filled Sale to AddVoidTransaction,
' AddSaleRefund, AddSaleCancel or AddSale.
Imports Brinofen.POS.Common

Namespace MxCompris

    Partial Public Class Compris

        ''' <summary>
        ''' Builds one SaleTender for each tender-detail child and appends it to Sale.Tenders, so a
        ''' message with three tender-detail nodes adds three tenders.
        ''' </summary>
        Private Function ProcessSaleTender(XmlElem As Xml.XmlNode) As Boolean
            Dim ret As Boolean = True
            Try
                For Each xmlNode As Xml.XmlNode In XmlElem.ChildNodes
                    Select Case xmlNode.Name
                        Case "tender-detail"
                            Dim obj As New SaleTender
                            For Each xmlNode2 As Xml.XmlNode In xmlNode.ChildNodes
                                Select Case xmlNode2.Name
                                    Case "amount"
                                        ' A failed read abandons the whole element: tenders
                                        ' already added from earlier tender-detail nodes stay in
                                        ' Sale.Tenders, and the current one is dropped because the
                                        ' Add below is skipped.
                                        If Not GetXmlChildValue(xmlNode2, obj.Amount) Then ret = False : GoTo OnExit
                                    Case "quantity"
                                        If Not GetXmlChildValue(xmlNode2, obj.Quantity) Then ret = False : GoTo OnExit
                                    Case "dept-class"
                                        ' The result is ignored, so a bad dept-class never stops
                                        ' the tender. By position, dept-id goes into obj.Id and
                                        ' dept-name into obj.Type, while the class id and name
                                        ' fill ClassID and ClassName.
                                        ProcessDeptClass(xmlNode2, obj.Id, obj.Type, obj.ClassID, obj.ClassName)
                                    Case "eft-detail"
                                        ' ProcessEftDetail appends to this tender's EftDetails
                                        ' before the tender itself reaches Sale.Tenders, so a
                                        ' tender can carry several EFT details.
                                        If Not ProcessEftDetail(xmlNode2, obj) Then ret = False : GoTo OnExit
                                    Case Else
                                End Select
                            Next
                            ' The tender is added only after every child node has been read
                            ' without a failed amount, quantity or eft-detail read.
                            Sale.Tenders.Add(obj)
                        Case Else
                    End Select
                Next
            Catch ex As Exception
                ret = False
                AlertAndLogEvent(Diagnostics.EventLogEntryType.Error, "Exception: [ProcessSaleTender] - " & ex.Message)
            End Try
OnExit:
            Return ret
        End Function

        ''' <summary>
        ''' Reads the six attributes first. Each one is required, so a failed attribute read returns
        ''' False before any child node is looked at, and nothing is appended to the tender.
        ''' </summary>
        Private Function ProcessEftDetail(XmlElem As Xml.XmlNode, ByRef Tender As SaleTender) As Boolean
            Dim ret As Boolean = True
            Try
                Dim obj As New SaleEftDetail
                If Not GetXmlAttribute(XmlElem, "type", obj.Type) Then ret = False : GoTo OnExit
                If Not GetXmlAttribute(XmlElem, "manual-entry", obj.ManualEntry) Then ret = False : GoTo OnExit
                If Not GetXmlAttribute(XmlElem, "manual-auth", obj.ManualAuth) Then ret = False : GoTo OnExit
                If Not GetXmlAttribute(XmlElem, "below-floor-limit", obj.BelowFloorLimit) Then ret = False : GoTo OnExit
                If Not GetXmlAttribute(XmlElem, "reversal", obj.Reversal) Then ret = False : GoTo OnExit
                If Not GetXmlAttribute(XmlElem, "hotel-charge", obj.HotelCharge) Then ret = False : GoTo OnExit
                For Each xmlNode As Xml.XmlNode In XmlElem.ChildNodes
                    Select Case xmlNode.Name
                        Case "charge-amount"
                            If Not GetXmlChildValue(xmlNode, obj.ChargeAmount) Then ret = False : GoTo OnExit
                        Case "auth-amount"
                            If Not GetXmlChildValue(xmlNode, obj.AuthAmount) Then ret = False : GoTo OnExit
                        Case "charge-tip"
                            If Not GetXmlChildValue(xmlNode, obj.ChargeTip) Then ret = False : GoTo OnExit
                        Case "debit-cash-back"
                            If Not GetXmlChildValue(xmlNode, obj.DebitCashBack) Then ret = False : GoTo OnExit
                        Case "debit-trans-fee"
                            If Not GetXmlChildValue(xmlNode, obj.DebitTransactionFee) Then ret = False : GoTo OnExit
                        Case "card-number"
                            If Not GetXmlChildValue(xmlNode, obj.CreditCardNumber) Then ret = False : GoTo OnExit
                        Case "auth-code"
                            ' The auth-code read result is ignored, so a missing or unreadable
                            ' auth code leaves AuthCode unchanged without failing the detail,
                            ' unlike the other children.
                            GetXmlChildValue(xmlNode, obj.AuthCode)
                        Case Else
                    End Select
                Next
                ' Exactly one SaleEftDetail is appended per call, and only when every checked read
                ' succeeded.
                Tender.EftDetails.Add(obj)
            Catch ex As Exception
                ret = False
                AlertAndLogEvent(Diagnostics.EventLogEntryType.Error, "Exception: [ProcessEftDetail] - " & ex.Message)
            End Try
OnExit:
            Return ret
        End Function

        ''' <summary>
        ''' Stores the change amount on Sale, then gives derived classes a chance to read more from
        ''' the same element.
        ''' </summary>
        Private Function ProcessSaleChange(XmlElem As Xml.XmlNode) As Boolean
            Dim ret As Boolean = True
            Try
                For Each xmlNode As Xml.XmlNode In XmlElem.ChildNodes
                    Select Case xmlNode.Name
                        Case "amount"
                            If Not GetXmlChildValue(xmlNode, Sale.ChangeAmount) Then ret = False : GoTo OnExit
                        Case Else
                    End Select
                Next
                ' The hook runs only when the amount read did not fail, since the GoTo skips it.
                ' It also runs when there is no amount child at all. An exception thrown inside it
                ' is caught below and turns the result into False.
                SpecificProcessSaleChange(XmlElem)
            Catch ex As Exception
                ret = False
                AlertAndLogEvent(Diagnostics.EventLogEntryType.Error, "Exception: [ProcessSaleChange] - " & ex.Message)
            End Try
OnExit:
            Return ret
        End Function

        ''' <summary>
        ''' The base version does nothing. Overrides receive the whole change element after
        ''' Sale.ChangeAmount has been set.
        ''' </summary>
        Protected Overridable Sub SpecificProcessSaleChange(xmlElem As Xml.XmlNode)
        End Sub

        ''' <summary>
        ''' Fills four ByRef outputs. An output whose child node is absent keeps whatever value the
        ''' caller passed in. A failed read stops at that node, so outputs written earlier in the
        ''' loop keep their new values.
        ''' </summary>
        Private Function ProcessDeptClass(XmlElem As Xml.XmlNode, ByRef DeptId As Integer, ByRef DeptName As String,
                                          ByRef classId As Integer, ByRef className As String) As Boolean
            Dim ret As Boolean = True
            Try
                For Each xmlNode As Xml.XmlNode In XmlElem.ChildNodes
                    Select Case xmlNode.Name
                        Case "dept-id"
                            If Not GetXmlChildValue(xmlNode, DeptId) Then ret = False : GoTo OnExit
                        Case "dept-name"
                            If Not GetXmlChildValue(xmlNode, DeptName) Then ret = False : GoTo OnExit
                        Case "class-id"
                            If Not GetXmlChildValue(xmlNode, classId) Then ret = False : GoTo OnExit
                        Case "class-name"
                            If Not GetXmlChildValue(xmlNode, className) Then ret = False : GoTo OnExit
                        Case Else
                    End Select
                Next
            Catch ex As Exception
                ret = False
                AlertAndLogEvent(Diagnostics.EventLogEntryType.Error, "Exception: [ProcessDeptClass] - " & ex.Message)
            End Try
OnExit:
            Return ret
        End Function

        Private Function ProcessSaleSurcharge(XmlElem As Xml.XmlNode) As Boolean
            ' Every surcharge parsed here is typed as a fixed surcharge, whatever the element
            ' holds.
            Dim newSurcharge As New SaleSurcharge() With {.Type = "Fixed Surcharge"}
            Try
                For Each xmlNode As Xml.XmlNode In XmlElem.ChildNodes
                    Select Case xmlNode.Name
                        Case "rate"
                            ' These early returns skip the Add at the end, so a surcharge with an
                            ' unreadable rate or amount is never recorded.
                            If Not GetXmlChildValue(xmlNode, newSurcharge.Rate) Then Return False
                        Case "amount"
                            If Not GetXmlChildValue(xmlNode, newSurcharge.Amount) Then Return False
                        Case Else
                    End Select
                Next
            Catch ex As Exception
                AlertAndLogEvent(Diagnostics.EventLogEntryType.Error, "Exception: [ProcessSaleSurcharge] - " & ex.Message)
                Return False
            End Try
            ' A zero or Decimal.MinValue amount counts as no surcharge. For example, amount 0.00
            ' returns True with the list unchanged, while amount 1.50 is added.
            If newSurcharge.Amount = 0 OrElse newSurcharge.Amount = Decimal.MinValue Then
                Return True
            End If
            Sale.SurchargeList.Add(newSurcharge)

            Return True
        End Function

        ''' <summary>
        ''' Turns a surcharge into a line item on the caller's list. There is no Try here, so an
        ''' exception raised while reading propagates to the caller instead of being logged.
        ''' </summary>
        Private Function ProcessSalesSurchargeAsSalesItem(XmlElem As Xml.XmlNode, ByRef Items As List(Of SaleItem)) As Boolean
            Dim newSurcharge As New SaleItem With {.Description = "Surcharge", .IsSurcharge = True}
            ' Quantity starts at 1 and is overwritten only if a quantity child is present. Id
            ' always comes from configuration, not from the message.
            newSurcharge.Quantity = 1
            newSurcharge.Id = LiveLinkConfiguration.ComprisSurchargeSalesItemId

            For Each xmlNode As Xml.XmlNode In XmlElem.ChildNodes
                Select Case xmlNode.Name
                    Case "quantity"
                        If Not GetXmlChildValue(xmlNode, newSurcharge.Quantity) Then Return False
                    Case "amount"
                        If Not GetXmlChildValue(xmlNode, newSurcharge.Price) Then Return False
                    Case "gross-sales-amount"
                        If Not GetXmlChildValue(xmlNode, newSurcharge.GrossPrice) Then Return False
                    Case "net-sales-amount"
                        If Not GetXmlChildValue(xmlNode, newSurcharge.NetPrice) Then Return False
                    Case "included-tax-detail"
                        ' The result is ignored, so a faulty included-tax-detail does not prevent
                        ' the item from being added.
                        ProcessIncludedTaxDetail(xmlNode, newSurcharge.IncludedTax)
                    Case Else
                End Select
            Next
            ' The unit prices are copied from the gross and net totals, not divided by quantity.
            ' With quantity 2 and gross 3.00, UnitPrice becomes 3.0.
            newSurcharge.UnitPrice = Convert.ToDouble(newSurcharge.GrossPrice)
            newSurcharge.UnitPriceNet = Convert.ToDouble(newSurcharge.NetPrice)
            ' CalculateTax is invoked once all parsed and derived prices are on the item, and
            ' before the item is appended.
            newSurcharge.CalculateTax()
            Items.Add(newSurcharge)
            Return True
        End Function

        Private Function ProcessSaleChargedTip(XmlElem As Xml.XmlNode) As Boolean
            Return True
        End Function

        Private Function ProcessSalePostTenderVoid(XmlElem As Xml.XmlNode, voidType As String) As Boolean
            Dim ret As Boolean = True
            Try
                ' The result of the attribute read is ignored. If the attribute is absent or
                ' unreadable, Sale.Training keeps its earlier value, and that value decides the
                ' branch below.
                GetXmlAttribute(XmlElem, "training", Sale.Training)
                If Not ProcessSaleDetails(XmlElem) Then ret = False : GoTo OnExit
                ' Training voids are recorded only through AddTrainingInfo. The GoTo skips both
                ' AddVoidTransaction and MarkReadyToSend whether or not the training info was
                ' added.
                If Sale.Training Then
                    If Not AddTrainingInfo("PostTenderVoidTraining") Then ret = False
                    GoTo OnExit
                End If
                If Not AddVoidTransaction(Sale, voidType) Then ret = False : GoTo OnExit
                ' MarkReadyToSend runs only after the void has been recorded. Among these
                ' functions, only this path calls it.
                If Not MarkReadyToSend() Then ret = False : GoTo OnExit
            Catch ex As Exception
                ret = False
                AlertAndLogEvent(Diagnostics.EventLogEntryType.Error, "Exception: [ProcessSalePostTenderVoid] - " & ex.Message)
            End Try
OnExit:
            Return ret
        End Function

        ''' <summary>
        ''' Follows the same steps as the post-tender void, but the non-training case goes to
        ''' AddSaleRefund with voidType instead of AddVoidTransaction, and nothing is marked ready
        ''' to send here.
        ''' </summary>
        Private Function ProcessSaleManagerVoid(XmlElem As Xml.XmlNode, voidType As String) As Boolean
            Dim ret As Boolean = True
            Try
                GetXmlAttribute(XmlElem, "training", Sale.Training)
                If Not ProcessSaleDetails(XmlElem) Then ret = False : GoTo OnExit
                If Sale.Training Then
                    If Not AddTrainingInfo("ManagerVoidTraining") Then ret = False
                    GoTo OnExit
                End If
                ' Pass type of void use as refund
                If Not AddSaleRefund(voidType) Then ret = False : GoTo OnExit
            Catch ex As Exception
                ret = False
                AlertAndLogEvent(Diagnostics.EventLogEntryType.Error, "Exception: [ProcessSaleManagerVoid] - " & ex.Message)
            End Try
OnExit:
            Return ret
        End Function

        ''' <summary>
        ''' A training refund is logged as CustomerRefundTraining. Otherwise refundType is passed to
        ''' AddSaleRefund, the same call a manager void uses.
        ''' </summary>
        Private Function ProcessSaleRefund(XmlElem As Xml.XmlNode, refundType As String) As Boolean
            Dim ret As Boolean = True
            Try
                GetXmlAttribute(XmlElem, "training", Sale.Training)
                If Not ProcessSaleDetails(XmlElem) Then ret = False : GoTo OnExit
                If Sale.Training Then
                    If Not AddTrainingInfo("CustomerRefundTraining") Then ret = False
                    GoTo OnExit
                End If
                If Not AddSaleRefund(refundType) Then ret = False : GoTo OnExit
            Catch ex As Exception
                ret = False
                AlertAndLogEvent(Diagnostics.EventLogEntryType.Error, "Exception: [ProcessSaleRefund] - " & ex.Message)
            End Try
OnExit:
            Return ret
        End Function

        ''' <summary>
        ''' Reads the training and inventory-depleted flags and the sale details into Sale. Unlike
        ''' its siblings, it has no training branch and makes no Add call, so the result depends
        ''' only on ProcessSaleDetails.
        ''' </summary>
        Private Function ProcessSaleWaste(XmlElem As Xml.XmlNode) As Boolean
            Dim ret As Boolean = True
            Try
                GetXmlAttribute(XmlElem, "training", Sale.Training)
                GetXmlAttribute(XmlElem, "inventory-depleted", Sale.InventoryDepleted)
                If Not ProcessSaleDetails(XmlElem) Then ret = False
            Catch ex As Exception
                ret = False
                AlertAndLogEvent(Diagnostics.EventLogEntryType.Error, "Exception: [ProcessSaleWaste] - " & ex.Message)
            End Try
            Return ret
        End Function

        ''' <summary>
        ''' Cancel reads inventory-depleted as well as training before the details. A training
        ''' cancel goes only to AddTrainingInfo, and otherwise AddSaleCancel records it.
        ''' </summary>
        Private Function ProcessSaleCancel(XmlElem As Xml.XmlNode) As Boolean
            Dim ret As Boolean = True
            Try
                GetXmlAttribute(XmlElem, "training", Sale.Training)
                GetXmlAttribute(XmlElem, "inventory-depleted", Sale.InventoryDepleted)
                If Not ProcessSaleDetails(XmlElem) Then ret = False : GoTo OnExit
                If Sale.Training Then
                    If Not AddTrainingInfo("SaleCancelTraining") Then ret = False
                    GoTo OnExit
                End If
                If Not AddSaleCancel() Then ret = False : GoTo OnExit
            Catch ex As Exception
                ret = False
                AlertAndLogEvent(Diagnostics.EventLogEntryType.Error, "Exception: [ProcessSaleCancel] - " & ex.Message)
            End Try
OnExit:
            Return ret
        End Function

        ''' <summary>
        ''' All eight attribute reads are optional because their results are ignored. Only
        ''' ProcessSaleDetails and AddSale can make this function return False.
        ''' </summary>
        Private Function ProcessSaleTendered(XmlElem As Xml.XmlNode) As Boolean
            Dim ret As Boolean = True
            Try
                GetXmlAttribute(XmlElem, "training", Sale.Training)
                GetXmlAttribute(XmlElem, "regular-order", Sale.RegularOrder)
                GetXmlAttribute(XmlElem, "item-void-transaction", Sale.ItemVoidTransaction)
                GetXmlAttribute(XmlElem, "item-void-stored", Sale.ItemVoidStored)
                GetXmlAttribute(XmlElem, "void-closed", Sale.VoidClosed)
                GetXmlAttribute(XmlElem, "cancel-order-detail", Sale.CancelOrderDetail)
                GetXmlAttribute(XmlElem, "meal-type", Sale.MealType)
                GetXmlAttribute(XmlElem, "carry-out", Sale.CarryOut)
                If Not ProcessSaleDetails(XmlElem) Then ret = False : GoTo OnExit
                ' There is no training branch here, so AddSale receives training sales too, with
                ' Sale.Training set.
                If Not AddSale() Then ret = False
' The label sits inside the Try, so the GoTo above lands here and then falls through to Return,
' which works the same as a label placed after End Try.
OnExit:
            Catch ex As Exception
                ret = False
                AlertAndLogEvent(Diagnostics.EventLogEntryType.Error, "Exception: [ProcessSaleTendered] - " & ex.Message)
            End Try
            Return ret
        End Function

        ''' <summary>
        ''' Fills the caller's SaleOperator. Only operator-id goes through
        ''' GetXmlChildOperatorIdValue, while the other three fields use the general reader.
        ''' </summary>
        Private Function ProcessSaleOperator(XmlElem As Xml.XmlNode, ByRef [Operator] As SaleOperator) As Boolean
            Dim ret As Boolean = True
            Try
                For Each xmlNode As Xml.XmlNode In XmlElem.ChildNodes
                    Select Case xmlNode.Name
                        Case "operator-id"
                            If Not GetXmlChildOperatorIdValue(xmlNode, [Operator].OperatorId) Then ret = False : GoTo OnExit
                        Case "operator-name"
                            If Not GetXmlChildValue(xmlNode, [Operator].OperatorName) Then ret = False : GoTo OnExit
                        Case "shift-id"
                            If Not GetXmlChildValue(xmlNode, [Operator].ShiftId) Then ret = False : GoTo OnExit
                        Case "operator-amws-id"
                            If Not GetXmlChildValue(xmlNode, [Operator].OperatorAMWSId) Then ret = False : GoTo OnExit
                        Case Else
                    End Select
                Next
            Catch ex As Exception
                ret = False
                AlertAndLogEvent(Diagnostics.EventLogEntryType.Error, "Exception: [ProcessSaleOperator] - " & ex.Message)
            End Try
OnExit:
            Return ret
        End Function

        Private Function ProcessSaleTax(XmlElem As Xml.XmlNode) As Boolean
            Dim ret As Boolean = True
            Try
                ' Both tax fields are replaced on every call, so a second tax element discards the
                ' amount and details of the first. ProcessSaleTaxDetail depends on this list
                ' having been created first.
                Sale.TaxDetail = New SaleTaxDetail
                Sale.TaxDetailList = New List(Of SaleTaxDetail)
                For Each xmlNode As Xml.XmlNode In XmlElem.ChildNodes
                    Select Case xmlNode.Name
                        Case "amount"
                            If Not GetXmlChildValue(xmlNode, Sale.TaxDetail.Amount) Then ret = False : GoTo OnExit
                        Case "tax-detail"
                            ' Tax-detail children are parsed only when the taxable-sales
                            ' calculation is enabled in configuration. Otherwise TaxDetailList
                            ' stays empty, but the total amount is still read.
                            If (LiveLinkConfiguration.ComprisApplyTaxableSalesCalculation) Then
                                If Not ProcessSaleTaxDetail(xmlNode) Then ret = False : GoTo OnExit
                            End If
                        Case Else
                    End Select
                Next
            Catch ex As Exception
                ret = False
                AlertAndLogEvent(Diagnostics.EventLogEntryType.Error, "Exception: [ProcessSaleTax] - " & ex.Message)
            End Try
OnExit:
            Return ret
        End Function

        ''' <summary>
        ''' Appends exactly one SaleTaxDetail to Sale.TaxDetailList per call. A failed read returns
        ''' False and discards the partly filled entry.
        ''' </summary>
        Private Function ProcessSaleTaxDetail(XmlElem As Xml.XmlNode) As Boolean
            Dim ret As Boolean = True
            Try
                Dim obj As New SaleTaxDetail
                For Each xmlNode As Xml.XmlNode In XmlElem.ChildNodes
                    Select Case xmlNode.Name
                        Case "tax-type"
                            If Not GetXmlChildValue(xmlNode, obj.Type) Then ret = False : GoTo OnExit
                        Case "tax-index"
                            If Not GetXmlChildValue(xmlNode, obj.Index) Then ret = False : GoTo OnExit
                        Case "amount"
                            If Not GetXmlChildValue(xmlNode, obj.Amount) Then ret = False : GoTo OnExit
                        Case "rate"
                            If Not GetXmlChildValue(xmlNode, obj.Rate) Then ret = False : GoTo OnExit
                        Case "description"
                            If Not GetXmlChildValue(xmlNode, obj.Description) Then ret = False : GoTo OnExit
                        Case "gross-sales-amount"
                            If Not GetXmlChildValue(xmlNode, obj.GrossSalesAmount) Then ret = False : GoTo OnExit
                        Case "net-sales-amount"
                            If Not GetXmlChildValue(xmlNode, obj.NetSalesAmount) Then ret = False : GoTo OnExit
                        Case Else
                    End Select
                Next
                ' The entry is appended only after every child has been read without failure.
                ' Fields whose child nodes are absent keep their defaults.
                Sale.TaxDetailList.Add(obj)
            Catch ex As Exception
                ret = False
                AlertAndLogEvent(Diagnostics.EventLogEntryType.Error, "Exception: [ProcessSaleTaxDetail] - " & ex.Message)
            End Try
OnExit:
            Return ret
        End Function

    End Class
End Namespace
