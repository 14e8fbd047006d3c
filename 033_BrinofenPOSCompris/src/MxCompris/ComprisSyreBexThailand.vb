' Specialises the base sale-XML processing by building seven-field dash codes for items, meal
' deals and condiments, and by filling in the base class's per-noun hooks. Four id lists read from
' configuration at construction drive the decisions: which items become surcharges, which
' modifiers count, and which pizza and part ids mark a half-and-half condiment whose quantity is
' halved. Change flagged as excess tender is moved into a surcharge instead of remaining change.
Imports RENVATEC.Utilities
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.Common.Data
Imports System.Xml
Imports System.Collections.Generic

Namespace MxCompris
    Public Class ComprisSyreBexThailand
        Inherits Compris

        Private ReadOnly _halfPartIds As List(Of Long)
        Private ReadOnly _allowedModifierIds As List(Of Long)
        Private ReadOnly _halfAndHalfPizzaIds As List(Of Long)
        Private ReadOnly _surchargeItemIds As List(Of Long)

        Public Sub New(ByVal connectionString As String, ByVal filePath As String, dbFactory As IDbFactory, ByVal Optional daysBeforeArchivesObsolete As Integer = 30)
            MyBase.New(connectionString, filePath, dbFactory, daysBeforeArchivesObsolete)
            ' The lists are built once here and are read-only afterwards, so this instance does
            ' not see later configuration changes.
            _halfPartIds = General.GetIdList(SyreBexTLComprisConfiguration.SyreBexTLComprisHalfPartIds, ","c)
            _allowedModifierIds = General.GetIdList(SyreBexTLComprisConfiguration.SyreBexTLComprisAllowedModifierIds, ","c)
            _halfAndHalfPizzaIds = General.GetIdList(SyreBexTLComprisConfiguration.SyreBexTLComprisHalfAndHalfPizzaIds, ","c)
            _surchargeItemIds = General.GetIdList(SyreBexTLComprisConfiguration.SyreBexTLComprisSurchargeItemIds, ","c)
        End Sub

        Protected Overrides Function GetCode(ByVal item As SaleItem) As String
            If Not item.IsSurcharge Then
                ' Example: Id 12 with adjectives 5 and 7 gives "12-" + "5-7-0-0-" + "0-0" =
                ' "12-5-7-0-0-0-0". Surcharge items use their description instead.
                Return item.Id.ToString() & "-" & GetAdjectiveCodes(item.Adjectives) & "0-0"
            End If

            Return item.Description
        End Function

        Protected Overrides Function GetCode(ByVal item As SaleMealDeal) As String
            Return item.SystemId.ToString() & "-0-0-0-0-0-0"
        End Function

        Protected Overrides Function GetCode(ByVal item As SaleCondiment) As String
            ' The item id sits in the sixth field and the first allowed modifier in the seventh:
            ' no adjectives, Id 30 and modifier 9 give "0-0-0-0-0-30-9".
            Return "0-" & GetAdjectiveCodes(item.Adjectives) & item.Id.ToString() & "-" & GetModifier(item.Modifiers)
        End Function

        Protected Overrides ReadOnly Property NounFieldToMapToId As String
            Get
                Return "system-id"
            End Get
        End Property

        Private Function GetModifier(ByVal modifiers As List(Of Modifier)) As String
            ' Only the first modifier in list order whose id is in the allowed list is used; with
            ' none, the field is "0".
            Dim allowedModifiers = modifiers.Where(Function(x) _allowedModifierIds.Contains(x.SystemId))
            If allowedModifiers.Count <= 0 Then Return "0"

            Return allowedModifiers(0).SystemId.ToString()
        End Function

        Private Shared Function GetAdjectiveCodes(ByVal adjs As ArrayList) As String
            Try
                ' Always four slots, each ending in "-". Adjectives beyond the fourth are dropped,
                ' fewer are padded with "0-", and they are taken in list order, unsorted. An
                ' exception yields an empty string, which shortens the resulting code.
                If adjs.Count <= 0 Then Return "0-0-0-0-"

                Dim s = String.Empty
                Dim remain = 4
                For Each adj As Adjective In adjs
                    s += adj.SystemId.ToString() & "-"
                    remain -= 1
                    If remain = 0 Then Exit For
                Next

                For i = 1 To remain
                    s += "0-"
                Next

                Return s
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function

        Protected Overrides Sub SpecificProcessSaleItemNoun(salesItem As SaleItem)

            ' this is for Surcharge item
            If Not _surchargeItemIds.Contains(CType(salesItem.Id, Long)) Then Return

            ' This method does not remove the item; it only adds a surcharge entry copying its
            ' price, tax and description.
            Sale.SurchargeList.Add(New SaleSurcharge() With
                                       {
                                           .Amount = salesItem.Price, .Tax = salesItem.Tax, .Type = salesItem.Description
                                       })
        End Sub

        Protected Overrides Sub SpecificProcessCondiment(ByVal condiment As SaleCondiment)
            condiment.Id = condiment.SystemId ' this is to get the real id mapped

            ' Halving needs both tests to pass: the parent noun is a configured half-and-half
            ' pizza with a half part, and at least one allowed modifier is present. A quantity of
            ' 1 becomes 0.5.
            If Not IsHalfPizza(condiment) OrElse Not IsValidModifier(condiment) Then Return
            condiment.Quantity /= 2 ' this is considered as half pizza
        End Sub

        Protected Overrides Sub SpecificProcessMealDeal(ByVal mealDeal As SaleMealDeal)
            mealDeal.PluCodeID = mealDeal.SystemId
        End Sub

        Protected Overrides Sub SpecificProcessSaleChange(ByVal xmlElem As XmlNode)
            Dim hasExcessTender As Boolean
            GetXmlAttribute(xmlElem, "excess-tender", hasExcessTender, False)

            ' Nothing is added when the attribute is absent (it defaults to False) or the change
            ' is zero.
            If Not hasExcessTender OrElse Sale.ChangeAmount = 0 Then Return

            Sale.SurchargeList.Add(New SaleSurcharge() With
                                       {
                                           .Type = "Voucher Excess", .Amount = Sale.ChangeAmount, .Tax = 0
                                       })

            ' now reset changeAmount to prevent it being captured as separate payments
            Sale.ChangeAmount = 0
        End Sub

        Private Function IsValidModifier(ByVal condiment As SaleCondiment) As Boolean
            Return condiment.Modifiers.Any() AndAlso
                    condiment.Modifiers.Select(Function(x) x.SystemId).Any(Function(id) _allowedModifierIds.Contains(id))
        End Function

        Private Function IsHalfPizza(condiment As SaleCondiment) As Boolean
            ' AndAlso short-circuits, so the null check on part info guards the SystemId read
            ' after it.
            Return _halfAndHalfPizzaIds.Contains(condiment.ParentNounId) _
                   AndAlso condiment.CondimentPartInfo IsNot Nothing _
                   AndAlso _halfPartIds.Contains(condiment.CondimentPartInfo.SystemId)
        End Function
    End Class
End Namespace
