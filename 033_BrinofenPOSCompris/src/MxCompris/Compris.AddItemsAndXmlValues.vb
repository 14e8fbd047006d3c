' Turns the current Sale into export rows and reads typed values out of XML nodes. AddItems walks
' the sale items in order, writing one item row per item, then AddCondiments for that item's
' condiments, then AddDiscount for its discount; the row id returned for each item becomes the
' ParentId of its condiment rows. AddVoidTransaction finds an already stored transaction and posts
' it again with amounts, counts and tax negated, then appends a refund indicator row. All of them
' share the class fields Sale, SequenceNo, TransactionId and TransactionVersion, and any failed
' row stops the walk at once. The GetXmlAttribute and GetXmlChildValue overloads write a default
' into the ByRef value on a missing or unreadable value and report that through their Boolean
' result.
Imports System.Xml

Imports RENVATEC.Utilities
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.Configuration
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common
Imports Brinofen.Services.LiveLink


Namespace MxCompris

    Partial Public Class Compris
        Inherits LiveLinkExportBase

        ' Build a row to accommodate the transaction information
        Private Function AddItems(ByVal Items As List(Of SaleItem), Optional ByVal MasterQuantity As Integer = 1, Optional ByVal ParentId As Long = -1, Optional ByVal IsMealDealItem As Boolean = False) As Boolean

            ' The result starts True and is set False at the first row that fails to post, which
            ' also returns at once, so the items after the failing one are not posted by this
            ' call.
            Dim AddItemsRet As Boolean = True

            Try
                For Each Item As SaleItem In Items
                    ' A void writes a "C" row with subtype "7"/"DeletionAfter" when the item was
                    ' removed after modification, else "6"/"DeletionBefore". The amount is 0 for a
                    ' meal deal item when ProcessMealDealAsSalesItem is on, else Price *
                    ' MasterQuantity (price 2.50 in a master of 3 gives 7.50), and the count is
                    ' fixed at 1. The PLU code is Item.VoidType when set, else GetCode(Item).
                    If Item.Type = "void" Then ' This is a void of an item
                        If Not AddRow("C", IIf(Item.PostModify, "7", "6"), IIf(Item.PostModify, "DeletionAfter", "DeletionBefore"),
                                      Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, (If(IsMealDealItem AndAlso ProcessMealDealAsSalesItem, 0, Item.Price * MasterQuantity)), 1, If(String.IsNullOrEmpty(Item.VoidType), GetCode(Item), Item.VoidType),
                                      Item.Id, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Item.TaxExempt, Nothing, Sale.Total.Service, False, "", -1, CStr(Sale.BusinessDate), Nothing) Then
                            AddItemsRet = False
                            Return AddItemsRet ' If the Item fails on post, all Condiments should fail as well.
                        End If

                        ' An optional second "IV" row repeats the amount with a void reason. The
                        ' reason gains "-" and the void type without spaces only when it matches
                        ' the configured ComprisItemVoidType, e.g. "DeletionAfter" with type
                        ' "Manager Void" becomes "DeletionAfter-ManagerVoid".
                        If LiveLinkConfiguration.ComprisItemVoidEnabled Then
                            Dim VoidReason As String = IIf(Item.PostModify, "DeletionAfter", "DeletionBefore")

                            If LiveLinkConfiguration.ComprisItemVoidType = Item.VoidType Then
                                VoidReason = String.Format("{0}{1}{2}", VoidReason, "-", Item.VoidType.Replace(" ", ""))
                            End If

                            If Not AddRow("IV", If(Item.PostModify, "7", "6"), VoidReason,
                                          Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, (If(IsMealDealItem AndAlso ProcessMealDealAsSalesItem, 0, Item.Price * MasterQuantity)), 1, GetCode(Item),
                                          Item.Id, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Item.TaxExempt, Nothing, Sale.Total.Service, False, "", -1, CStr(Sale.BusinessDate), Nothing) Then
                                AddItemsRet = False
                                Return AddItemsRet
                            End If
                        End If

                        ' Condiments of a voided item are posted as voids too (CondimentVoid True)
                        ' and pass no ParentId, so they carry -1.
                        If Not AddCondiments(Item, MasterQuantity, True, Item.PostModify) Then
                            AddItemsRet = False
                            Return AddItemsRet
                        End If

                        ' Voided items do not track discounts
                        Continue For
                    End If

                    ' SequenceNo is shared class state and only advances for items that are not
                    ' voids. ComprisFieldToUseForPluNumber decides whether a non-empty PLU goes
                    ' into the subtype ("RecordSubType") or the description
                    ' ("SubTypeDescription"). The other field falls back to "NonSalesItem" for a
                    ' non-sales item, and the description otherwise falls back to FoodType or an
                    ' empty string. Quantity and tax are both scaled by MasterQuantity: quantity 2
                    ' in a master of 3 posts 6.
                    SequenceNo += 1

                    ' Add the Item
                    Dim ItemRowId As Long = AddItemRowDB("I", If(LiveLinkConfiguration.ComprisFieldToUseForPluNumber = "RecordSubType" AndAlso Not String.IsNullOrEmpty(Item.PLU), Item.PLU, If(Item.NonSalesItem, "NonSalesItem", String.Empty)),
                                                         If(LiveLinkConfiguration.ComprisFieldToUseForPluNumber = "SubTypeDescription" AndAlso Not String.IsNullOrEmpty(Item.PLU), Item.PLU, If(Item.NonSalesItem, "NonSalesItem", If(Not String.IsNullOrEmpty(Item.FoodType), Item.FoodType, String.Empty))),
                                                         Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, (If(IsMealDealItem AndAlso ProcessMealDealAsSalesItem, 0, Item.Price * MasterQuantity)), Item.Quantity * MasterQuantity, GetCode(Item),
                                                         Item.Id, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Item.TaxExempt, Item.Tax * MasterQuantity, SequenceNo, TransactionVersion,
                                                         Sale.Total.Service, False, ParentId, Sale.BusinessDate, Nothing)
                    ' AddItemRowDB signals failure with -1. Any other value is the new row id,
                    ' which is passed to AddCondiments as the ParentId that links each "IM"
                    ' condiment row to this item.
                    If ItemRowId = -1 Then
                        AddItemsRet = False
                        Return AddItemsRet
                    End If

                    ' Add Condiments
                    If Not AddCondiments(Item, MasterQuantity, False, False, ItemRowId) Then
                        AddItemsRet = False
                        Return AddItemsRet
                    End If

                    ' Add Discounts
                    If Not AddDiscount(Item.Discount) Then
                        ' AddDiscount returns True both for a missing discount and when it catches
                        ' an exception, so only a discount row that AddRow rejects stops the item
                        ' walk here.
                        AddItemsRet = False
                        Return AddItemsRet
                    End If
                Next
            Catch ex As Exception
                ' An exception ends the walk of the whole list and is logged. Rows written before
                ' it are not removed here.
                AddItemsRet = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddItems] -" & ex.Message)
            End Try
            Return AddItemsRet
        End Function ' AddItems()

        Private Function AddCondiments(ByVal Item As SaleItem, Optional ByVal MasterQuantity As Integer = 1, Optional ByVal CondimentVoid As Boolean = False, Optional ByVal PostModify As Boolean = False, Optional ByVal ParentId As Long = -1) As Boolean

            ' Every condiment value is scaled by Item.Quantity * MasterQuantity. For item quantity
            ' 2, master 1, condiment price 0.50 and quantity 1, the amount is 1.00 and the count
            ' is 2.
            Dim AddCondimentsRet As Boolean = True

            Try
                ' Add all condiments linked to this item
                For Each Condiment As SaleCondiment In Item.Condiments

                    ' The void branch mirrors the item void rows. The amount is always the scaled
                    ' condiment price, but the count is the scaled condiment quantity only when
                    ' ComprisApplyVoidedCondimentQuantity is on, and 0 otherwise.
                    If CondimentVoid Then
                        If Not AddRow("C", IIf(PostModify, "7", "6"), IIf(PostModify, "DeletionAfter", "DeletionBefore"), Sale.TransactionId, Sale.TerminalId, Sale.GuestCount,
                            Sale.Time, Item.Quantity * MasterQuantity * Condiment.Price, If(LiveLinkConfiguration.ComprisApplyVoidedCondimentQuantity, (Item.Quantity * MasterQuantity) * Condiment.Quantity, 0), GetCode(Condiment),
                            Condiment.Id, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Condiment.TaxExempt, Nothing, Sale.Total.Service, False, "", -1, CStr(Sale.BusinessDate), Nothing) Then

                            AddCondimentsRet = False
                            Return AddCondimentsRet ' This resets the entire void so it is ok to ignore the condiments.
                        End If

                        ' The "IV" subtype and reason here are built from the parent item's
                        ' PostModify and VoidType fields, with the same "-" suffix rule as in
                        ' AddItems.
                        If LiveLinkConfiguration.ComprisItemVoidEnabled Then
                            Dim VoidReason As String = IIf(Item.PostModify, "DeletionAfter", "DeletionBefore")

                            If LiveLinkConfiguration.ComprisItemVoidType = Item.VoidType Then
                                VoidReason = String.Format("{0}{1}{2}", VoidReason, "-", Item.VoidType.Replace(" ", ""))
                            End If

                            If Not AddRow("IV", If(Item.PostModify, "7", "6"), VoidReason, Sale.TransactionId, Sale.TerminalId, Sale.GuestCount,
                                            Sale.Time, Item.Quantity * MasterQuantity * Condiment.Price, If(LiveLinkConfiguration.ComprisApplyVoidedCondimentQuantity, (Item.Quantity * MasterQuantity) * Condiment.Quantity, 0), GetCode(Condiment),
                                            Condiment.Id, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Condiment.TaxExempt, Nothing, Sale.Total.Service, False, "", -1, CStr(Sale.BusinessDate), Nothing) Then
                                AddCondimentsRet = False
                                Return AddCondimentsRet
                            End If
                        End If

                        ' Voided condiments do not track discounts
                        Continue For
                    Else
                        ' A normal condiment becomes an "IM" row with empty subtype and
                        ' description. Its tax is scaled like its price, and it is linked to the
                        ' item row through ParentId (-1 when none was passed).
                        If Not AddRow("IM", String.Empty, String.Empty, Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time,
                                      Item.Quantity * MasterQuantity * Condiment.Price, Item.Quantity * MasterQuantity * Condiment.Quantity, GetCode(Condiment),
                                    Condiment.Id, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Condiment.TaxExempt, Item.Quantity * MasterQuantity * Condiment.Tax, Sale.Total.Service, False, "", ParentId, CStr(Sale.BusinessDate), Nothing) Then
                            AddCondimentsRet = False
                            Return AddCondimentsRet
                        End If
                    End If

                    ' Add Discounts
                    If Not AddDiscount(Condiment.Discount) Then
                        ' Only non-void condiments reach their discount, because the void branch
                        ' continues to the next condiment first.
                        AddCondimentsRet = False
                        Return AddCondimentsRet
                    End If
                Next
            Catch ex As Exception
                ' An exception here makes AddItems stop with False as well.
                AddCondimentsRet = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddCondiments] - " & ex.Message)
            End Try
            Return AddCondimentsRet
        End Function ' AddCondiments()

        Private Function AddDiscount(ByVal Discount As SaleDiscount) As Boolean

            ' A Nothing discount writes no row and returns True. The operator defaults to the
            ' sale's operator. A security operator with a name replaces the id and name, while the
            ' shift id always stays the sale's.
            Dim AddDiscountRet As Boolean = True

            Try
                If Discount IsNot Nothing Then
                    Dim OperatorID As Integer = Sale.Operator.OperatorId
                    Dim OperatorName As String = Sale.Operator.OperatorName
                    Dim ShiftId As Integer = Sale.Operator.ShiftId

                    If Discount.SecurityOperator.OperatorName <> Nothing Then
                        OperatorID = Discount.SecurityOperator.OperatorId
                        OperatorName = Discount.SecurityOperator.OperatorName
                    End If

                    ' Discounts post as an "F" row with subtype "D" and description "Discount"
                    ' unless the configured PLU field routes a non-empty Discount.Plu into one of
                    ' them. The amount is Discount.Amount with count 1, Discount.ToString is the
                    ' PLU code, Discount.Type is the PLU id, and tax exemption follows the whole
                    ' sale.
                    If Not AddRow("F", If(LiveLinkConfiguration.ComprisFieldToUseForPluNumber = "RecordSubType" AndAlso Not String.IsNullOrEmpty(Discount.Plu), Discount.Plu, "D"),
                                  If(LiveLinkConfiguration.ComprisFieldToUseForPluNumber = "SubTypeDescription" AndAlso Not String.IsNullOrEmpty(Discount.Plu), Discount.Plu, "Discount"),
                                  Sale.TransactionId, Sale.TerminalId, Sale.GuestCount, Sale.Time, Discount.Amount, 1, Discount.ToString, Discount.Type,
                                  OperatorID, OperatorName, ShiftId, Sale.TaxExempt, Nothing, Sale.Total.Service, False, "", -1, CStr(Sale.BusinessDate), Nothing) Then

                        AddDiscountRet = False
                    End If
                End If

            Catch ex As Exception
                ' Exceptions are logged but still return True, so the calling item or condiment
                ' loop carries on.
                AddDiscountRet = True ' No exit so only log the error
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddDiscount] - " & ex.Message)
            End Try

            Return AddDiscountRet
        End Function ' AddDiscount()

        Private Function AddVoidTransaction(ByVal voidDetail As IComprisDetail, ByVal voidType As String) As Boolean
            ' The void is first looked up under its own POS id, time and terminal.
            ' GetTransactionId reports its result through the shared TransactionId field rather
            ' than a return value, so that field must be read straight after each call.
            Dim RetValue As Boolean = True
            Dim SalesDetails As DataSet
            Dim Row As DataRow

            Try
                ' Attempt to obtain a Transaction in the database with the POSTransactionId and Time specified
                GetTransactionId(voidDetail.TransactionId, voidDetail.Time, voidDetail.TerminalId)

                ' A non-zero id means this void was already posted, so it is logged as a warning
                ' and returns True, which makes a repeated void count as done.
                If (TransactionId <> 0) Then ' Duplicate Transaction
                    AlertAndLogEvent(EventLogEntryType.Warning, "Info: [AddVoidTransaction] - Transaction already exists" &
                                 " (POSTransactionId=" & voidDetail.TransactionId & ", PollDate=" & voidDetail.Time.ToString("dd-MMM-yyyy HH:mm:ss") & ", RegisterID=" & voidDetail.TerminalId & ")")
                    Return RetValue
                End If

                ' We have not had a duplicate of this transaction before, so add it.

                ' First, attempt to obtain the POSTransactionId and Time of the original transaction from the OrderUniqueId
                ' If we didn't get a POSTransactionId, it means that the original transaction has not yet been posted to LiveLink so
                '   log an error and do not post the void.  When the original transaction is posted, this void
                '   will be sent again next time the Launcher polls the POS because the void transaction hasn't been confirmed yet.
                ' If we did retrieve a POSTransactionId, we know that the original transaction was posted but we can't be sure if 
                '   all the receipts were posted and the transaction was updated with the TransactionId for all the receipts.
                GetTransactionId(voidDetail.OrderUniqueId, False)

                ' The second lookup by OrderUniqueId points TransactionId at the original sale.
                ' Zero means it is not stored yet, and False is returned without writing any row.
                If (TransactionId = 0) Then
                    ' Error on retrieval of transaction to void
                    AlertAndLogEvent(EventLogEntryType.Error, "Error: [AddVoidTransaction] - Failed to retrieve previous transaction to void. " +
                                     "Order-Unique-Id:[{0}]", voidDetail.OrderUniqueId)
                    Return False
                End If

                ' Retrieve all of the Receipt details of the original Transaction.  The list of Receipt details includes a row
                ' for each of the Items and Condiments.  We use the Original's ReceiptIds to ensure that we are traversing the transaction
                ' in the exact same order that they occurred so that things like the parent and child Condiment relationship and
                ' discounts work properly.  Note that we have to retrieve this by LocalTransactionId because the TransactionHeader
                ' stores the LocalTransactionId, so that is the "SystemTransactionId".  Also note that we have to pass in a TransactionVersion
                ' because that is how GetTransactionBySystemId works.
                GetTransactionBySystemId(TransactionId, TransactionVersion, SalesDetails)

                ' An empty tbSalesMain also returns False. Passing this check guarantees that Row
                ' refers to the last replayed row after the loop, which the refund indicator
                ' reads.
                If SalesDetails.Tables("tbSalesMain").Rows.Count = 0 Then
                    ' Error on retrieval of transaction to void
                    AlertAndLogEvent(EventLogEntryType.Error, "Error: [AddVoidTransaction] - Failed to retrieve previous transaction to void. " +
                                     "Order-Unique-Id:[{0}]", voidDetail.OrderUniqueId)
                    Return False
                End If

                ' First, reset the Transaction Vars so that AddRow will treat this as the next transaction available.
                TransactionId = 0
                ' CurrentItemId holds the id of the row just written. LastItemId holds the parent
                ' id given to the condiment rows that follow an item.
                TransactionVersion = 0
                Dim CurrentItemId As Long = -1
                Dim LastItemId As Long = -1

                ' The business date defaults to the calendar date of the void time. Only a
                ' FormatException from parsing keeps that default; any other exception falls to
                ' the outer Catch and fails the whole void.
                Dim BusinessDate As DateTime = voidDetail.Time.Date

                Try
                    BusinessDate = ParseDateTimeWithTimeZone(voidDetail.BusinessDateString)
                Catch formatEx As FormatException
                    ' We will just send the time as passed in
                End Try

                ' Next we will loop through the Rows of SalesDetails in the exact order that they appear and post
                ' each Row from the Original transaction in the exact same way.
                For Each Row In SalesDetails.Tables("tbSalesMain").Rows

                    ' Stored tax is negated for the void (0.80 becomes -0.80), and a DBNull tax
                    ' stays Nothing rather than becoming 0.
                    Dim TaxAmount As Nullable(Of Decimal)

                    If Row.Item("ItemTax") Is DBNull.Value Then
                        TaxAmount = Nothing
                    Else
                        TaxAmount = -1 * Row.Item("ItemTax")
                    End If

                    ' If RecordType == "I" then this is an Item or Condiment
                    If Row.Item("RecordType") <> "I" Then
                        ' Every stored row other than "I" is written again through AddRowDB under
                        ' the void's POS id, terminal and time. PollAmount and PollCount are
                        ' negated (5.00 x 2 becomes -5.00 x -2), Flag is cast to SalesServiceType,
                        ' and only "H" rows pass True for the flag argument.
                        If Not AddRowDB(CStr(Row.Item("RecordType")), CStr(Row.Item("RecordSubType")), CStr(Row.Item("SubTypeDescription")), voidDetail.TransactionId,
                                        voidDetail.TerminalId, CInt(Row.Item("CustomerId")), voidDetail.Time, CDbl(-1 * Row.Item("PollAmount")), CDbl(-1 * Row.Item("PollCount")),
                                            CStr(Row.Item("PLUCode")), CInt(Row.Item("PLUCodeId")), CInt(Row.Item("ClerkId")), CStr(Row.Item("ClerkName")), CBool(Row.Item("ApplyTax")),
                                        TaxAmount, CInt(Row.Item("SequenceNo")), 0, CType(CShort(Row.Item("Flag")), SalesServiceType), IIf(Row.Item("RecordType") = "H", True, False), 0,
                                                   BusinessDate, Nothing) Then
                            RetValue = False
                            Return RetValue
                        End If
                    Else
                        ' If ParentID is NULL then this is a Item or Plu and thereby not a condiment.  In this case,
                        ' Mark the CurrentItemId as the LastItemId and set the Item's ParentRowIndex to -1.  If ParentId is not
                        ' NULL then we can assume that this is a condiment
                        If (TypeOf Row.Item("ParentID") Is DBNull) Then
                            ' A null ParentID marks an item and resets LastItemId, so the item
                            ' gets parent -1. The first later row with ParentID above 0 takes
                            ' CurrentItemId, the new id of the item just written, and keeps it
                            ' until the next item. Trace: item A becomes row 101, then its two
                            ' condiments both get parent 101, then item B resets LastItemId to -1.
                            LastItemId = -1
                        Else
                            If (Row.Item("ParentID") > 0) And (LastItemId = -1) Then
                                LastItemId = CurrentItemId
                            End If
                        End If

                        ' Record the returned RowIndex as the CurrentItemId
                        CurrentItemId = AddItemRowDB(CStr(Row.Item("RecordType")), CStr(Row.Item("RecordSubType")), CStr(Row.Item("SubTypeDescription")), voidDetail.TransactionId,
                                                     voidDetail.TerminalId, CInt(Row.Item("CustomerId")), voidDetail.Time, CDbl(-1 * Row.Item("PollAmount")), CDbl(-1 * Row.Item("PollCount")),
                                                     CStr(Row.Item("PLUCode")), CInt(Row.Item("PLUCodeId")), CInt(Row.Item("ClerkId")), CStr(Row.Item("ClerkName")), CBool(Row.Item("ApplyTax")),
                                                     TaxAmount, CInt(Row.Item("SequenceNo")), 0, CType(CShort(Row.Item("Flag")), SalesServiceType), IIf(Row.Item("RecordType") = "H", True, False), LastItemId,
                                                     BusinessDate, Nothing)
                        ' A negative id from AddItemRowDB aborts the void with False and no log
                        ' entry.
                        If (CurrentItemId < 0) Then
                            Return False
                        End If
                    End If
                    ' Track the sequences
                    SequenceNo = CInt(Row.Item("SequenceNo"))
                Next

                ' Add the post tender void indicator
                SequenceNo += 1

                ' SequenceNo now holds the last replayed row's SequenceNo plus one (14 becomes
                ' 15), so the indicator sorts after the replayed rows. A named security operator
                ' replaces the void operator's id and name.
                Dim OperatorID As Integer = voidDetail.Operator.OperatorId
                Dim OperatorName As String = voidDetail.Operator.OperatorName

                If voidDetail.SecurityOperator.OperatorName <> Nothing Then
                    OperatorID = voidDetail.SecurityOperator.OperatorId
                    OperatorName = voidDetail.SecurityOperator.OperatorName
                End If

                ' The refund amount is the void's own amount unless
                ' ComprisUseSalesTotalAmountInPostTenderVoid takes Sale.Total.Amount.
                ' ComprisExcludeTaxFromRefund then subtracts the void's tax, e.g. 20.00 - 1.60
                ' posts 18.40.
                Dim amount As Double = voidDetail.Amount

                ' The indicator row uses voidType as its PLU code. Its PLU id is read from Row,
                ' the last row of tbSalesMain, taking TransactionID when
                ' ComprisUseTransactionIdToMapOriginalTransaction is on and POSTransactionID
                ' otherwise.
                If LiveLinkConfiguration.ComprisUseSalesTotalAmountInPostTenderVoid Then
                    amount = Sale.Total.Amount
                End If

                ' Key by the TransactionID from the voidDetail
                If Not AddRowDB("C", "R", "RefundedOrderIndicator", voidDetail.TransactionId, voidDetail.TerminalId, 0, voidDetail.Time,
                         If(LiveLinkConfiguration.ComprisExcludeTaxFromRefund, amount - voidDetail.TaxAmount, amount),
                            1, voidType, CInt(If(LiveLinkConfiguration.ComprisUseTransactionIdToMapOriginalTransaction, Row.Item("TransactionID"), Row.Item("POSTransactionID"))), OperatorID, OperatorName, False, Nothing,
                         SequenceNo, 0, CType(0, SalesServiceType), False, 0, BusinessDate, Nothing) Then
                    RetValue = False
                End If

            Catch ex As Exception
                ' Rows replayed before an exception are not undone here. The void result is simply
                ' False.
                RetValue = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddVoidTransaction] - " & ex.Message)
            End Try

            Return RetValue
        End Function

        Private Function AddDeliveryGrid() As Boolean
            ' With no delivery info nothing is written and True is returned. Otherwise one
            ' "DELIVERYGRID" row with amount 0 and count 1 carries the AdditionalInfo text as its
            ' last argument.
            If Not Sale.DeliveryGridInfo Is Nothing Then
                Try
                    If Not AddRow("DELIVERYGRID", Nothing, Nothing, Sale.TransactionId, Sale.TerminalId, 0, Sale.Time, 0, 1, Nothing, 0, Sale.Operator.OperatorId, Sale.Operator.OperatorName, Sale.Operator.ShiftId, Sale.TaxExempt, Nothing, Sale.Total.Service, False, "", -1, CStr(Sale.BusinessDate), Sale.DeliveryGridInfo.AdditionalInfo) Then
                        Return False
                    End If
                Catch ex As Exception
                    AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddDeliveryGrid] - " & ex.Message)
                    Return False
                End Try
            End If

            Return True
        End Function

        ' This version of GetXmlAttribute extracts the named attribute from the Xml Element provided and places its value
        '   in the referenced Value, with validations.
        Private Function GetXmlAttribute(ByVal XmlElem As XmlNode, ByVal Name As String, ByRef Value As Double, Optional ByVal DefaultValue As Double = Decimal.Zero) As Boolean
            ' A missing attribute yields DefaultValue and still returns True. Only a failed
            ' conversion, or a node whose attribute collection cannot be read, returns False. CDbl
            ' parses with the current culture.
            Dim GetXmlAttributeRet As Boolean = True

            Try
                Dim Attribute As XmlAttribute = XmlElem.Attributes(Name)

                If Attribute Is Nothing Then
                    Value = DefaultValue
                Else
                    Value = CDbl(Attribute.Value)
                End If
            Catch ex As Exception
                ' On any error, do not return the value in error but rather the DefaultValue and return False
                Value = DefaultValue
                GetXmlAttributeRet = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [GetXmlAttribute(double)] - " & ex.Message)
            End Try

            Return GetXmlAttributeRet
        End Function

        Private Function GetXmlAttribute(ByVal XmlElem As XmlNode, ByVal Name As String, ByRef Value As Integer, Optional ByVal DefaultValue As Integer = 0) As Boolean
            ' CInt rounds a fractional string to the nearest even integer, so "2.5" gives 2 and
            ' "3.5" gives 4, and both return True.
            Dim GetXmlAttributeRet As Boolean = True

            Try
                Dim Attribute As XmlAttribute = XmlElem.Attributes(Name)

                If Attribute Is Nothing Then
                    Value = DefaultValue
                Else
                    Value = CInt(Attribute.Value)
                End If
            Catch ex As Exception
                Value = DefaultValue
                GetXmlAttributeRet = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [GetXmlAttribute(integer)] - " & ex.Message)
            End Try

            Return GetXmlAttributeRet
        End Function

        ''' <summary>
        ''' Only the exact lowercase text "true" gives True; "True" or "1" give False while the
        ''' method still returns True. This overload is Protected, unlike the others.
        ''' </summary>
        Protected Function GetXmlAttribute(ByVal XmlElem As XmlNode, ByVal Name As String, ByRef Value As Boolean, Optional ByVal DefaultValue As Boolean = False) As Boolean
            Dim GetXmlAttributeRet As Boolean = True

            Try
                Dim Attribute As XmlAttribute = XmlElem.Attributes(Name)

                If Attribute Is Nothing Then
                    Value = DefaultValue
                Else
                    Value = CBool(IIf(Attribute.Value = "true", True, False))
                End If
            Catch ex As Exception
                Value = DefaultValue
                GetXmlAttributeRet = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [GetXmlAttribute(boolean)] - " & ex.Message)
            End Try

            Return GetXmlAttributeRet
        End Function

        ''' <summary>
        ''' The text is taken as is, so an empty attribute gives an empty string rather than
        ''' DefaultValue.
        ''' </summary>
        Private Function GetXmlAttribute(ByVal XmlElem As XmlNode, ByVal Name As String, ByRef Value As String, Optional ByVal DefaultValue As String = "") As Boolean
            Dim GetXmlAttributeRet As Boolean = True

            Try
                Dim Attribute As XmlAttribute = XmlElem.Attributes(Name)

                If Attribute Is Nothing Then
                    Value = DefaultValue
                Else
                    Value = Attribute.Value
                End If
            Catch ex As Exception
                Value = DefaultValue
                GetXmlAttributeRet = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [GetXmlAttribute(string)] - " & ex.Message)
            End Try

            Return GetXmlAttributeRet
        End Function

        ''' <summary>
        ''' The value is the first child node's Value, normally its text. The word "none" in any
        ''' case, or no children at all, gives DefaultValue and still returns True.
        ''' </summary>
        Private Function GetXmlChildValue(ByVal XmlElem As XmlNode, ByRef Value As Decimal, Optional ByVal DefaultValue As Decimal = Decimal.Zero) As Boolean
            Dim GetXmlChildValueRet As Boolean = True

            Try
                If XmlElem.HasChildNodes Then
                    If String.Compare(XmlElem.ChildNodes(0).Value, "none", True) <> 0 Then
                        Value = CDec(XmlElem.ChildNodes(0).Value)
                    Else
                        Value = DefaultValue
                    End If

                    GetXmlChildValueRet = True
                Else
                    Value = DefaultValue
                End If
            Catch ex As Exception
                Value = DefaultValue
                GetXmlChildValueRet = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [GetXmlChildValue(decimal)] - " & ex.Message)
            End Try

            Return GetXmlChildValueRet
        End Function

        ''' <summary>
        ''' The integer overload treats "n/a" (any case) like "none", so "N/A" yields DefaultValue
        ''' instead of a conversion failure.
        ''' </summary>
        Private Function GetXmlChildValue(ByVal XmlElem As XmlNode, ByRef Value As Integer, Optional ByVal DefaultValue As Integer = 0) As Boolean
            Dim GetXmlChildValueRet As Boolean = True

            Try
                If XmlElem.HasChildNodes AndAlso XmlElem.ChildNodes.Count > 0 Then
                    If String.Compare(XmlElem.ChildNodes(0).Value, "none", True) <> 0 AndAlso _
                String.Compare(XmlElem.ChildNodes(0).Value, "n/a", True) <> 0 Then

                        Value = CInt(XmlElem.ChildNodes(0).Value)
                    Else
                        Value = DefaultValue
                    End If

                    GetXmlChildValueRet = True
                Else
                    Value = DefaultValue
                End If
            Catch ex As Exception
                Value = DefaultValue
                GetXmlChildValueRet = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [GetXmlChildValue(integer)] - " & ex.Message)
            End Try

            Return GetXmlChildValueRet
        End Function

        ''' <summary>
        ''' For Long values only "none" is mapped to the default; any other text that CLng cannot
        ''' convert returns False with DefaultValue.
        ''' </summary>
        Private Function GetXmlChildValue(ByVal XmlElem As XmlNode, ByRef Value As Long, Optional ByVal DefaultValue As Long = 0) As Boolean
            Dim GetXmlChildValueRet As Boolean = True

            Try
                If XmlElem.HasChildNodes AndAlso XmlElem.ChildNodes.Count > 0 Then
                    If String.Compare(XmlElem.ChildNodes(0).Value, "none", True) <> 0 Then
                        Value = CLng(XmlElem.ChildNodes(0).Value)
                    Else
                        Value = DefaultValue
                    End If

                    GetXmlChildValueRet = True
                Else
                    Value = DefaultValue
                End If
            Catch ex As Exception
                Value = DefaultValue
                GetXmlChildValueRet = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [GetXmlChildValue(Long)] - " & ex.Message)
            End Try

            Return GetXmlChildValueRet
        End Function

        ''' <summary>
        ''' Same rules as the Decimal overload, with CDbl parsing under the current culture.
        ''' </summary>
        Private Function GetXmlChildValue(ByVal XmlElem As XmlNode, ByRef Value As Double, Optional ByVal DefaultValue As Double = Decimal.Zero) As Boolean
            Dim GetXmlChildValueRet As Boolean = True

            Try
                If XmlElem.HasChildNodes Then
                    If String.Compare(XmlElem.ChildNodes(0).Value, "none", True) <> 0 Then
                        Value = CDbl(XmlElem.ChildNodes(0).Value)
                    Else
                        Value = DefaultValue
                    End If

                    GetXmlChildValueRet = True
                Else
                    Value = DefaultValue
                End If
            Catch ex As Exception
                Value = DefaultValue
                GetXmlChildValueRet = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [GetXmlChildValue(double)] - " & ex.Message)
            End Try

            Return GetXmlChildValueRet
        End Function

        ''' <summary>
        ''' CBool accepts "True"/"False" in any case and numeric text ("0" is False, "1" is True).
        ''' Text such as "yes" throws, so DefaultValue is used and False is returned. On success the
        ''' result keeps its initial True.
        ''' </summary>
        Private Function GetXmlChildValue(ByVal XmlElem As XmlNode, ByRef Value As Boolean, Optional ByVal DefaultValue As Boolean = False) As Boolean
            Dim GetXmlChildValueRet As Boolean = True

            Try
                If XmlElem.HasChildNodes Then
                    If String.Compare(XmlElem.ChildNodes(0).Value, "none", True) <> 0 Then
                        Value = CBool(XmlElem.ChildNodes(0).Value)
                    Else
                        Value = DefaultValue
                    End If
                Else
                    Value = DefaultValue
                End If
            Catch ex As Exception
                Value = DefaultValue
                GetXmlChildValueRet = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [GetXmlChildValue(boolean)] - " & ex.Message)
            End Try

            Return GetXmlChildValueRet
        End Function

    End Class
End Namespace
