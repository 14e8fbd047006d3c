' Turns the item and delivery parts of a Compris sale XML into SaleItem, SaleCondiment, Modifier
' and SaleDeliveryGrid objects. ProcessSaleItem walks a sale item element and hands each noun to
' ProcessSaleItemNoun, which reads the noun's fields. While doing so it passes condiments,
' discounts, adjectives, coupons, tax detail and department data to their own readers, then
' settles the tax and appends the SaleItem to the caller's list. Condiments are read only inside a
' noun and take the noun's id and adjectives. Each reader returns a Boolean and logs any exception
' through AlertAndLogEvent. The overridable SpecificProcessSaleItemNoun and
' SpecificProcessCondiment hooks let a derived class adjust each item just before it is stored.
Imports System.Xml
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Collections.Generic
Imports Brinofen.Common.Serialization
Imports Brinofen.Utilities
Imports Brinofen.POS.Common
Imports Brinofen.Services.LiveLink
Imports Brinofen.Configuration
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.POS.Common.LiveLinkConfiguration

Namespace MxCompris

Partial Public Class Compris

#Region "Common Private Methods"

    ''' <summary>
    ''' Children other than noun, meal-deal and charged-tip are ignored. The first child that fails
    ''' stops the walk and returns False, but nouns already appended to Items stay there because the
    ''' list is not rolled back.
    ''' </summary>
    Private Function ProcessSaleItem(ByVal XmlElem As XmlNode, ByRef Items As List(Of SaleItem)) As Boolean
        Dim succeeded As Boolean = True

        Try
            For Each childNode As XmlNode In XmlElem.ChildNodes
                Select Case childNode.Name
                    Case "noun"
                        If Not ProcessSaleItemNoun(childNode, Items) Then
                            ' Exit Try leaves both the loop and the Try block and goes straight to
                            ' Return, so the failure is reported as False without logging anything
                            ' here.
                            succeeded = False : Exit Try
                        End If
                    Case "condiment"
                        ' Condiments are only recorded within the Noun element
                        Continue For
                    Case "meal-deal"
                        If Not ProcessSaleMealDeal(childNode) Then
                            succeeded = False : Exit Try
                        End If
                    Case "charged-tip"
                        If Not ProcessSaleChargedTip(childNode) Then
                            succeeded = False : Exit Try
                        End If
                End Select
            Next
        Catch ex As Exception
            succeeded = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [ProcessSaleItem] - " & ex.Message)
        End Try
        Return succeeded
    End Function

    ''' <summary>
    ''' Reads delivery details into an MxDelivery, then fills a new SaleDeliveryGrid from the
    ''' caller's time, dispatch id and operator. The whole MxDelivery is stored as XML in
    ''' AdditionalInfo. deliveryGridInfo is replaced before parsing starts, so on a False return the
    ''' caller still receives a new object that may be only partly filled.
    ''' </summary>
    Private Function ProcessDeliveryInfo(ByVal XmlElem As XmlNode, ByVal deliveryTime As DateTime, ByVal dispatchId As Integer, ByRef salesOperator As SaleOperator, ByRef deliveryGridInfo As SaleDeliveryGrid) As Boolean
        Dim succeeded As Boolean = True
        Try
            Dim delivery As New MxDelivery()
            'Serialize the entire xml element node to be stored in SaleDeliveryGrid table
            deliveryGridInfo = New SaleDeliveryGrid()
            ' The loop variable is Object, so Name is resolved late-bound, and each child must be
            ' cast back to XmlNode for the helper. Unknown element names are skipped, and a
            ' repeated name overwrites the earlier value.
            For Each childNode As Object In XmlElem.ChildNodes
                Select Case childNode.Name
                    Case "phone-number"
                        If Not GetXmlChildInnerText(DirectCast(childNode, XmlNode), delivery.DeliveryPhone, "") Then
                            succeeded = False : Exit Try
                        End If
                    Case "grid"
                        If Not GetXmlChildInnerText(DirectCast(childNode, XmlNode), delivery.Grid, "") Then
                            succeeded = False : Exit Try
                        End If
                    Case "customer-name"
                        If Not GetXmlChildInnerText(DirectCast(childNode, XmlNode), delivery.DeliveryName, "") Then
                            succeeded = False : Exit Try
                        End If
                    Case "address-1"
                        If Not GetXmlChildInnerText(DirectCast(childNode, XmlNode), delivery.DeliveryAddress1, "") Then
                            succeeded = False : Exit Try
                        End If
                    Case "address-2"
                        If Not GetXmlChildInnerText(DirectCast(childNode, XmlNode), delivery.DeliveryAddress2, "") Then
                            succeeded = False : Exit Try
                        End If
                    Case "comment"
                        If Not GetXmlChildInnerText(DirectCast(childNode, XmlNode), delivery.Comment, "") Then
                            succeeded = False : Exit Try
                        End If
                    Case "notes"
                        If Not GetXmlChildInnerText(DirectCast(childNode, XmlNode), delivery.Notes, "") Then
                            succeeded = False : Exit Try
                        End If
                    Case "instruction"
                        If Not GetXmlChildInnerText(DirectCast(childNode, XmlNode), delivery.Instructions, "") Then
                            succeeded = False : Exit Try
                        End If
                    Case "customer-email"
                        If Not GetXmlChildInnerText(DirectCast(childNode, XmlNode), delivery.DeliveryEmail, "") Then
                            succeeded = False : Exit Try
                        End If
                    Case "full-tax-name"
                        If Not GetXmlChildInnerText(DirectCast(childNode, XmlNode), delivery.BillingName, "") Then
                            succeeded = False : Exit Try
                        End If
                    Case "full-tax-phone"
                        If Not GetXmlChildInnerText(DirectCast(childNode, XmlNode), delivery.BillingPhone, "") Then
                            succeeded = False : Exit Try
                        End If
                    Case "full-tax-address"
                        If Not GetXmlChildInnerText(DirectCast(childNode, XmlNode), delivery.BillingAddress1, "") Then
                            succeeded = False : Exit Try
                        End If
                    Case "full-tax-zip-code"
                        If Not GetXmlChildInnerText(DirectCast(childNode, XmlNode), delivery.BillingZip, "") Then
                            succeeded = False : Exit Try
                        End If
                    Case "home-path"
                        If Not GetXmlChildInnerText(DirectCast(childNode, XmlNode), delivery.HomePath, "") Then
                            succeeded = False : Exit Try
                        End If
                End Select
            Next
            Dim serializer As New SerializationHelper()

            deliveryGridInfo.DeliveryTime = deliveryTime
            ' PromiseTime mirrors DeliveryTime, and the duration and dispatched count are fixed
            ' values rather than values read from the XML.
            deliveryGridInfo.PromiseTime = deliveryTime
            deliveryGridInfo.DeliveryGrid = delivery.Grid
            deliveryGridInfo.DeliveryDuration = 0
            deliveryGridInfo.NumberOfOrdersDispatched = 1
            deliveryGridInfo.DispatchId = dispatchId
            ' Setting the Clerk
            deliveryGridInfo.OriginalClerkId = salesOperator.OperatorId
            ' Serialization runs only after every child has been read, so AdditionalInfo carries
            ' all parsed fields, including the billing ones that the grid does not map.
            deliveryGridInfo.AdditionalInfo = serializer.SerializeToXmlDocument(Of MxDelivery)(delivery)
        Catch ex As Exception
            succeeded = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [ProcessDeliveryInfo] - " & ex.Message)
        End Try
        Return succeeded
    End Function


    'BZ 45931
    Private Function ProcessSaleItemNoun(ByVal XmlElem As XmlNode, ByRef Items As List(Of SaleItem)) As Boolean
        Dim succeeded As Boolean = True

        Try
            Dim Item As New SaleItem
            ' The return values of these attribute reads are not checked, so a missing or bad
            ' attribute does not fail the noun.
            GetXmlAttribute(XmlElem, "type", Item.Type, "")
            GetXmlAttribute(XmlElem, "post-modify", Item.PostModify, False)
            GetXmlAttribute(XmlElem, "non-sales-item", Item.NonSalesItem, False)

            For Each childNode As XmlNode In XmlElem.ChildNodes
                Select Case childNode.Name
                    Case "quantity"
                        If Not GetXmlChildValue(childNode, Item.Quantity, 0) Then
                            succeeded = False : Exit Try
                        End If
                    Case "description"
                        If Not GetXmlChildValue(childNode, Item.Description, "") Then 'Default value is empty string. SIM 15117
                            succeeded = False : Exit Try
                        End If
                    Case "unit-price"
                        If Not GetXmlChildValue(childNode, Item.UnitPrice, CDbl(0)) Then
                            succeeded = False : Exit Try
                        End If
                    Case "unit-price-net"
                        If Not GetXmlChildValue(childNode, Item.UnitPriceNet, CDbl(0)) Then
                            succeeded = False : Exit Try
                        End If
                    Case "alt-price"
                        If Not GetXmlChildValue(childNode, Item.AltPrice, CDbl(0)) Then
                            succeeded = False : Exit Try
                        End If
                    Case "ext-price"
                        If Not GetXmlChildValue(childNode, Item.Price, CDbl(0)) Then
                            succeeded = False : Exit Try
                        End If
                    Case "net-sales-amount"
                        If Not GetXmlChildValue(childNode, Item.NetPrice, Decimal.Zero) Then
                            succeeded = False : Exit Try
                        End If

                    Case "gross-sales-amount"
                        If Not GetXmlChildValue(childNode, Item.GrossPrice, Decimal.Zero) Then
                            succeeded = False : Exit Try
                        End If

                    Case "void-type"
                        If Not GetXmlChildValue(childNode, Item.VoidType, "") Then
                            succeeded = False : Exit Try
                        End If
                    ' NounFieldToMapToId is a member rather than a literal, so the class decides
                    ' which child fills Item.Id. If its value matches a name tested by an earlier
                    ' Case, that earlier Case wins, because Select Case takes the first match.
                    Case NounFieldToMapToId
                        If Not GetXmlChildValue(childNode, Item.Id, 0) Then
                            succeeded = False : Exit Try
                        End If
                    Case "plu-number"
                        If Not GetXmlChildValue(childNode, Item.PLU, "") Then
                            succeeded = False : Exit Try
                        End If
                    Case "discount"
                        If Not ProcessSaleDiscount(childNode, Item.Discount) Then
                            succeeded = False : Exit Try
                        End If
                    Case "condiment"
                        If Not ProcessSaleItemCondiment(childNode, Item) Then
                            succeeded = False : Exit Try
                        End If
                    Case "adjective"
                        If Not ProcessAdjective(childNode, Item.Adjectives) Then
                            succeeded = False : Exit Try
                        End If
                    Case "coupon"
                        ' BZ33591
                        ' BZ34366
                        If Not ((Not String.IsNullOrEmpty(Item.Type)) AndAlso (Item.Type = "void")) Then
                            If Not ProcessSaleCoupon(childNode, Sale.Coupons, Item.Quantity) Then
                                succeeded = False : Exit Try
                            End If
                        End If
                    Case "food-type"
                        ' A failed food-type read is not an error here. The comparison is
                        ' case-insensitive via ToUpper, so an option "Promo" matches a food type
                        ' "PROMO" and marks the item as a non-sales item.
                        If GetXmlChildValue(childNode, Item.FoodType, "") Then
                            If Not String.IsNullOrEmpty(LiveLinkConfiguration.ComprisNonSalesItemFoodTypeOption) Then
                                If LiveLinkConfiguration.ComprisNonSalesItemFoodTypeOption.ToUpper() = Item.FoodType.ToUpper() Then
                                    Item.NonSalesItem = True
                                End If
                            End If
                        End If
                    Case "included-tax-detail"
                        ' The result of ProcessIncludedTaxDetail is ignored, so a bad tax detail
                        ' leaves IncludedTax at whatever was read and does not fail the noun.
                        ProcessIncludedTaxDetail(childNode, Item.IncludedTax)
                    Case "item-dept-class"
                        ' BZ 116344 - Extract department and class for a Noun.
                        ProcessDeptClass(childNode, Item.DepartmentID, Item.DepartmentName, Item.ClassID, Item.ClassName)
                End Select
            Next

            ' When the option is on and the item carries included tax, the ext-price value in
            ' Price is replaced by gross-sales-amount. This only works because both were read in
            ' the loop above.
            If LiveLinkConfiguration.ComprisExcludeTheIncludedTaxFromPrice AndAlso Item.IncludedTax <> 0.0 Then
                Item.Price = Item.GrossPrice
            End If

            ' An item is tax exempt only when the net and gross unit prices are equal and nonzero.
            ' For example, unit 5.00 with net 5.00 is exempt with Tax 0, unit 5.00 with net 4.50
            ' calls CalculateTax, and an absent net price of 0 also calls CalculateTax.
            If (Item.UnitPriceNet <> Item.UnitPrice OrElse Item.UnitPriceNet = 0.0) Then
                Item.TaxExempt = False
                Item.CalculateTax()
            Else
                Item.TaxExempt = True
                Item.Tax = 0
            End If

            ' The hook runs after the price and tax are final and before the item joins Items, so
            ' an override sees and can change the stored values.
            SpecificProcessSaleItemNoun(Item)

            Items.Add(Item)

        Catch ex As Exception
            succeeded = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [ProcessSaleItemNoun] - " & ex.Message)
        End Try
        Return succeeded
    End Function

    ''' <summary>
    ''' Does nothing by default; a derived class overrides it to adjust each noun before it is
    ''' stored.
    ''' </summary>
    Protected Overridable Sub SpecificProcessSaleItemNoun(ByVal saleItem As SaleItem)

    End Sub

    ''' <summary>
    ''' Only "amount" children are read, and the last one wins. Because the helper's return is not
    ''' checked, a bad amount still returns True, and only an exception gives False.
    ''' </summary>
    Private Function ProcessIncludedTaxDetail(ByVal XmlElem As XmlNode, ByRef includedTax As Double) As Boolean
        Dim succeeded = True
        Try

            For Each childNode As Object In XmlElem.ChildNodes
                Select Case childNode.Name
                    Case "amount"
                        GetXmlChildValue(DirectCast(childNode, XmlNode), includedTax, CDbl(0))
                End Select
            Next

        Catch ex As Exception
            succeeded = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [ProcessIncludedTaxDetail] - " & ex.Message)
        End Try

        Return succeeded
    End Function

    ''' <summary>
    ''' Wraps DoProcessSaleItemCondiment so that any exception becomes a logged False. Item is only
    ''' changed here, never replaced.
    ''' </summary>
    Protected Function ProcessSaleItemCondiment(ByVal XmlElem As XmlNode, ByRef Item As SaleItem) As Boolean

        Dim succeeded As Boolean = True

        Try

            DoProcessSaleItemCondiment(XmlElem, Item)

        Catch ex As Exception
            succeeded = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [ProcessSaleItemCondiment] - " & ex.Message)
        End Try

        Return succeeded

    End Function

    'BZ 45931
    Protected Sub DoProcessSaleItemCondiment(ByVal XmlElem As XmlNode, ByVal Item As SaleItem)
        Dim Condiment As New SaleCondiment()
        GetXmlAttribute(XmlElem, "type", Condiment.Type, "")

        For Each childNode As XmlNode In XmlElem.ChildNodes
            Select Case childNode.Name
                Case "quantity"
                    GetXmlChildValue(childNode, Condiment.Quantity, CDbl(0))
                Case "description"
                    GetXmlChildValue(childNode, Condiment.Description, "") 'Default value is empty string. SIM 15117
                Case "unit-price"
                    GetXmlChildValue(childNode, Condiment.UnitPrice, Decimal.Zero)
                Case "unit-price-net"
                    GetXmlChildValue(childNode, Condiment.UnitPriceNet, Decimal.Zero)
                Case "alt-price"
                    GetXmlChildValue(childNode, Condiment.AltPrice, Decimal.Zero)
                Case "ext-price"
                    GetXmlChildValue(childNode, Condiment.Price, Decimal.Zero)
                ' rap-index, me-link-index and ext-link-id all write Condiment.Id, so whichever of
                ' them appears last in document order decides the id.
                Case "rap-index"
                    GetXmlChildValue(childNode, Condiment.Id, 0)
                Case "me-link-index"
                    GetXmlChildValue(childNode, Condiment.Id, 0)
                Case "ext-link-id"
                    GetXmlChildValue(childNode, Condiment.Id, 0)
                Case "system-id"
                    GetXmlChildValue(childNode, Condiment.SystemId, 0)
                Case "discount"
                    ProcessSaleDiscount(childNode, Condiment.Discount)
                Case "condiment-part-info"
                    GetCondimentPartInfo(childNode, Condiment.CondimentPartInfo)
                Case "modifier"
                    ProcessCondimentModifier(childNode, Condiment.Modifiers)
                Case "item-dept-class"
                    ' BZ 116344 - Extract department and class for a condiment.
                    ProcessDeptClass(childNode, Condiment.DepartmentID, Condiment.DepartmentName, Condiment.ClassID, Condiment.ClassName)
            End Select
        Next
        Condiment.ParentNounId = Item.Id
        Condiment.Adjectives = Item.Adjectives
        ' The hook runs after the parent id and adjectives are set, so an override can rely on
        ' them.
        SpecificProcessCondiment(Condiment)
        Item.Condiments.Add(Condiment)
    End Sub

    ''' <summary>
    ''' The default adjustment first divides the quantity by the parts count, then negates values
    ''' for "without" condiments. For example, quantity 1 with maximum-parts 2 becomes 0.5, and if
    ''' the type is also "without" it becomes -0.5, with a price of 0.50 becoming -0.50.
    ''' </summary>
    Protected Overridable Sub SpecificProcessCondiment(condiment As SaleCondiment)
        If Not condiment.CondimentPartInfo Is Nothing Then
            ' This reads as MaximumParts greater than 1, so a count of 0 or 1 leaves the quantity
            ' untouched and avoids dividing by zero.
            If Not condiment.CondimentPartInfo.MaximumParts <= 1 Then
                condiment.Quantity /= condiment.CondimentPartInfo.MaximumParts
            End If
        End If
        If condiment.Type = "without" Then
            condiment.Price *= -1
            condiment.Quantity *= -1
        End If
    End Sub

    'BZ 45931
    Private Function GetCondimentPartInfo(ByVal XmlElem As XmlNode, ByRef condimentPart As CondimentPartInfo) As Boolean
        Dim succeeded As Boolean = True

        Try
            condimentPart = New CondimentPartInfo
            For Each childNode As Object In XmlElem.ChildNodes
                Select Case childNode.Name
                    Case "description"
                        GetXmlChildValue(DirectCast(childNode, XmlNode), condimentPart.Description, "") 'Default value is empty string. SIM 15117
                    Case "maximum-parts"
                        GetXmlChildValue(DirectCast(childNode, XmlNode), condimentPart.MaximumParts, 0)
                    Case "system-id"
                        GetXmlChildValue(DirectCast(childNode, XmlNode), condimentPart.SystemId, CLng(0))
                End Select
            Next
        Catch ex As Exception
            succeeded = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [ProcessCondimentPartInfo] - " & ex.Message)
        End Try
        Return succeeded
    End Function

    ''' <summary>
    ''' Each modifier element adds exactly one Modifier to the caller's list, even when it has no
    ''' recognised children. The list itself is appended to, never replaced.
    ''' </summary>
    Private Function ProcessCondimentModifier(ByVal XmlElem As XmlNode, ByRef modifiers As List(Of Modifier)) As Boolean
        Dim succeeded As Boolean = True
        Try
            Dim newModifier As Modifier = New Modifier
            For Each childNode As XmlNode In XmlElem.ChildNodes
                Select Case childNode.Name
                    Case "quantity"
                        GetXmlChildValue(childNode, newModifier.Quantity, Decimal.Zero)
                    Case "description"
                        GetXmlChildValue(childNode, newModifier.Description, "") 'Default value is empty string. SIM 15117
                    Case "system-id"
                        GetXmlChildValue(childNode, newModifier.SystemId, CLng(0))
                End Select
            Next
            modifiers.Add(newModifier)
        Catch ex As Exception
            succeeded = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [ProcessCondimentModifier] - " & ex.Message)
        End Try
        Return succeeded
    End Function


#End Region

End Class

End Namespace
