' Holds the plain data objects a parsed sale is built from: items, meal deals and condiments with
' their adjectives and modifiers, plus discounts, coupons, surcharges, totals, tenders, card
' details, tax details and delivery data. Most classes are public fields with no logic. The
' exceptions derive values on read from configuration settings, chiefly the Code properties, whose
' format is chosen by the configured PLU code field, and the discount and coupon ToString, which
' can join description and department. Option Strict Off lets Double values convert implicitly
' into Decimal fields.
Option Strict Off
Option Explicit On
Imports System.Collections.Generic
Imports System.Xml
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.POS.Common

Namespace MxCompris


#Region " OutletItem Class "
    ''' <summary>
    ''' One sold item. Tax is only filled when CalculateTax runs, so it must be called after the
    ''' prices and Quantity are set.
    ''' </summary>
    Public Class SaleItem

        Public Id As Integer
        Public PLU As String
        Public Description As String
        Public Price As Double
        Public NetPrice As Decimal
        Public GrossPrice As Decimal
        Public Tax As Decimal
        Public UnitPrice As Double
        Public UnitPriceNet As Double
        Public AltPrice As Double
        ''' <summary>
        ''' Whole units only, unlike SaleCondiment.Quantity, which is Double so it can be halved.
        ''' </summary>
        Public Quantity As Integer

        Public Type As String
        Public VoidType As String
        Public PostModify As Boolean
        Public TaxExempt As Boolean

        Public Discount As SaleDiscount
        Public Condiments As New ArrayList
        Public Adjectives As New ArrayList
        Public NonSalesItem As Boolean = False
        Public FoodType As String = ""

        Public IncludedTax As Double = 0
        Public DepartmentID As Integer
        Public DepartmentName As String
        Public ClassID As Integer
        Public ClassName As String

        ''' <summary>
        ''' When set, the condiment-splitting GetCode override returns Description rather than a
        ''' dash code.
        ''' </summary>
        Public IsSurcharge As Boolean = False

        Public ReadOnly Property AdjectiveCode() As String
            Get
                Dim s As String
                If (Adjectives.Count > 0) Then
                    Try
                        s = String.Empty

                        Dim adjComparer = New AdjectiveSortBySystemId()
                        ' Sorts the Adjectives list itself in place, so FullDescription and
                        ' anything else that iterates it afterwards see ascending SystemId order
                        ' too.
                        Adjectives.Sort(adjComparer)

                        Dim adj As Adjective
                        For Each adj In Adjectives
                            ' Each id is followed by "-": adjectives 7 and 3 give "3-7-", ready to
                            ' prefix the item id.
                            s = s + adj.SystemId.ToString() + "-"
                        Next adj
                        Return s
                    Catch ex As Exception
                        Return String.Empty
                    End Try
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property FullDescription() As String
            Get
                Dim s As String
                Dim adj As Adjective

                If (Adjectives.Count > 0) Then
                    Try
                        s = String.Empty
                        For Each adj In Adjectives
                            ' Adjective words come before the item name, each followed by a space:
                            ' "Large" and "Hot" with "Pizza" give "Large Hot Pizza".
                            s = s + adj.Description.ToString() + " "
                        Next adj
                        Return (s + Description)
                    Catch ex As Exception
                        Return Description
                    End Try
                Else
                    Return Description
                End If
            End Get
        End Property

        Public ReadOnly Property Code As String
            Get
                ' Any value that matches neither case selects the description-based code.
                Select Case LiveLinkConfiguration.ComprisSalesItemPLUCodeField
                    Case "ItemDeptClassIdWithPLUCodeId"
                        ' Example: department 4, class 9 and Id 12 give "4-9-12".
                        Return DepartmentID.ToString() & "-" & ClassID.ToString() & "-" & Id.ToString()
                    Case "AdjectiveIdWithPLUCodeId"
                        ' AdjectiveCode already ends in "-", so adjectives 3 and 7 with Id 12 give
                        ' "3-7-12"; without adjectives it is just "12".
                        Return AdjectiveCode + Id.ToString()
                    Case Else
                        Return FullDescription
                End Select
            End Get
        End Property

        Public Sub CalculateTax()
            If LiveLinkConfiguration.ComprisCalculateItemTax Then
                ' Included-tax mode copies IncludedTax as is, ignoring prices and quantity.
                If LiveLinkConfiguration.ComprisItemIncludedTax Then
                    Tax = IncludedTax
                Else
                    If UnitPrice = 0 OrElse UnitPriceNet = 0 Then
                        ' sale item without tax
                        Tax = 0
                    Else
                        ' Tax is the per-unit gross-minus-net difference times quantity: (10.70 -
                        ' 10.00) x 2 = 1.40. A zero on either price skips this, so unpriced items
                        ' carry no tax.
                        Tax = CType((UnitPrice - UnitPriceNet) * Quantity, Decimal)
                    End If
                End If
            Else
                ' With item tax calculation turned off, any earlier Tax value is cleared.
                Tax = 0
            End If
        End Sub

    End Class

    ''' <summary>
    ''' A meal deal with its component items in Items; configuration chooses which field the Id
    ''' property returns.
    ''' </summary>
    Public Class SaleMealDeal

        Public Type As String
        Public Quantity As Integer
        Public Description As String
        Public UnitPrice As Double
        Public UnitDiscountAmount As Double
        Public PromotionCode As Integer
        Public SystemId As Integer
        Public ExtLinkID As Integer
        Public DepartmentID As Integer
        Public DepartmentName As String
        Public ClassID As Integer
        Public ClassName As String
        Public voidType As String

        ''' <summary>
        ''' Set from SystemId by the meal-deal hook in the per-noun processing; the Code property
        ''' below does not read it.
        ''' </summary>
        Public PluCodeID As Integer
        Public Discount As SaleDiscount
        Public Items As New List(Of SaleItem)

        Private Const _discountMealDeal As String = "MEAL DEAL"

        ReadOnly Property Id() As Integer
            Get
                ' Only "ext-link-id" selects ExtLinkID; "promotion-code" and any other value fall
                ' back to PromotionCode.
                Select Case LiveLinkConfiguration.ComprisMealDealCodeField
                    Case "ext-link-id"
                        Return ExtLinkID
                    Case "promotion-code"
                        Return PromotionCode
                End Select

                Return PromotionCode
            End Get
        End Property

        ''' <summary>
        ''' Typed Object but returns a string in both branches: the fixed "MEAL DEAL" label or the
        ''' deal's own description.
        ''' </summary>
        ReadOnly Property DiscountName As Object
            Get
                If LiveLinkConfiguration.ComprisUseMealDealDefaultDiscountName Then
                    Return _discountMealDeal
                Else
                    Return Me.Description
                End If
            End Get
        End Property

        Public ReadOnly Property Code As String
            Get
                Select Case LiveLinkConfiguration.ComprisSalesItemPLUCodeField
                    Case "ItemDeptClassIdWithPLUCodeId"
                        Return DepartmentID.ToString() & "-" & ClassID.ToString() & "-" & Id.ToString()
                    Case "AdjectiveIdWithPLUCodeId"
                        ' Meal deals have no adjective list, so in adjective mode the code is just
                        ' the configured Id.
                        Return Id.ToString()
                    Case Else
                        Return Description
                End Select
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A condiment attached to a noun. ParentNounId identifies that noun, and the half-pizza check
    ''' compares it against configured ids.
    ''' </summary>
    Public Class SaleCondiment
        Public Type As String
        Public Id As Integer
        Public SystemId As Integer
        Public ParentNounId As Integer
        Public Description As String
        Public Price As Decimal
        Public UnitPrice As Decimal
        Public UnitPriceNet As Decimal
        Public AltPrice As Decimal
        Public Quantity As Double

        Public CondimentPartInfo As CondimentPartInfo
        Public DepartmentID As Integer
        Public DepartmentName As String
        Public ClassID As Integer
        Public ClassName As String

        Public Discount As SaleDiscount

        Public Adjectives As New ArrayList
        Public Modifiers As New List(Of Modifier)

        ''' <summary>
        ''' Computed on every read rather than stored, so it follows later changes to Quantity: a
        ''' 0.70 unit difference on a halved quantity of 0.5 gives 0.35.
        ''' </summary>
        Public ReadOnly Property Tax() As Decimal
            Get
                Return ((UnitPrice - UnitPriceNet) * Quantity)
            End Get
        End Property

        Public ReadOnly Property TaxExempt() As Boolean
            Get
                ' Exempt only when net equals gross and is non-zero; a free condiment with both
                ' prices zero is not exempt.
                Return ((UnitPriceNet = UnitPrice) AndAlso (UnitPriceNet <> 0))
            End Get
        End Property

        Public ReadOnly Property AdjectiveCode() As String
            Get
                Dim s As String
                If (Adjectives.Count > 0) Then
                    Try
                        s = String.Empty

                        Dim adjComparer = New AdjectiveSortBySystemId()
                        ' Same in-place sort as on SaleItem, so the list order changes on the
                        ' first read.
                        Adjectives.Sort(adjComparer)

                        Dim adj As Adjective
                        For Each adj In Adjectives
                            s += adj.SystemId.ToString() + "-"
                        Next adj

                        Return s
                    Catch ex As Exception
                        Return String.Empty
                    End Try
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property FullDescription() As String
            Get
                Dim s As String
                Dim adj As Adjective

                If (Adjectives.Count > 0) Then
                    Try
                        s = String.Empty
                        For Each adj In Adjectives
                            s += adj.Description.ToString() & " "
                        Next adj

                        Return (s & Description)
                    Catch ex As Exception
                        Return Description
                    End Try
                Else
                    Return Description
                End If
            End Get
        End Property

        Public ReadOnly Property Code As String
            Get
                Select Case LiveLinkConfiguration.ComprisSalesItemPLUCodeField
                    Case "ItemDeptClassIdWithPLUCodeId"
                        ' Uses Id, which the condiment hook in the per-noun processing overwrites
                        ' with SystemId.
                        Return DepartmentID.ToString() & "-" & ClassID.ToString() & "-" & Id.ToString()
                    Case "AdjectiveIdWithPLUCodeId"
                        Return AdjectiveCode + Id.ToString()
                    Case Else
                        Return FullDescription
                End Select
            End Get
        End Property

    End Class

    Public Class SaleOperator
        Public OperatorId As Integer
        Public OperatorAMWSId As Integer
        Public OperatorName As String
        Public ShiftId As Integer

        Public Sub New()

        End Sub
    End Class

    Public Class Adjective
        Public Description As String
        Public Id As Integer
        Public SystemId As Long
    End Class

    Public Class Modifier
        Public Description As String
        Public SystemId As Long
        Public Quantity As Decimal
    End Class

    ''' <summary>
    ''' Describes the part of a split item that a condiment belongs to. Its SystemId is matched
    ''' against the configured half-part ids when deciding whether to halve the quantity.
    ''' </summary>
    Public Class CondimentPartInfo
        Public SystemId As Long
        Public Description As String
        Public MaximumParts As Integer
    End Class

    ''' <summary>
    ''' Orders adjectives ascending by SystemId for the AdjectiveCode properties.
    ''' </summary>
    Public Class AdjectiveSortBySystemId
        Implements IComparer

        Function Compare(x As Object, y As Object) As Integer Implements System.Collections.IComparer.Compare
            ' CType throws InvalidCastException for a non-Adjective element; the AdjectiveCode
            ' properties catch it and return an empty code.
            Dim adjFirst As Adjective = CType(x, Adjective)
            Dim adjSecond As Adjective = CType(y, Adjective)
            Return adjFirst.SystemId.CompareTo(adjSecond.SystemId)
        End Function

    End Class

#End Region

#Region "Sale Discount Class"
    Public Class SaleDiscount

        Public Type As Integer
        Public plu As String
        Public Description As String
        Public Percent As Double
        Public Amount As Double
        Public DepartmentId As Integer
        Public DepartmentName As String
        Public ClassId As Integer
        Public ClassName As String

        ''' <summary>
        ''' Created with the discount, so the operator is never Nothing unless it is replaced.
        ''' </summary>
        Public SecurityOperator As New SaleOperator

        Private Const _fieldSplit As String = ">><<"

        Public Overrides Function ToString() As String
            ' With combining off, only Description is returned, which may be Nothing.
            If Not LiveLinkConfiguration.CombineControlInformationDetail Then
                Return Me.Description
            End If

            Dim result As String = String.Empty

            If (Not String.IsNullOrEmpty(Me.Description)) Then
                result = result & Me.Description
            End If

            If (Not String.IsNullOrEmpty(Me.DepartmentName)) Then
                ' The ">><<" separator appears only when both parts are present: "Staff 10%" and
                ' "Bar" give "Staff 10%>><<Bar", department alone gives "Bar", and neither gives
                ' an empty string.
                result = result + If(String.IsNullOrEmpty(result), Me.DepartmentName, _fieldSplit + Me.DepartmentName)
            End If

            Return result
        End Function
    End Class
#End Region

#Region "Sale Coupon Class"
    Public Class SaleCoupon

        Public Type As Integer
        Public plu As String
        Public Description As String
        Public Amount As Double
        Public Quantity As Integer = 1
        Public DepartmentId As Integer
        Public DepartmentName As String
        Public ClassId As Integer
        Public ClassName As String

        Public SecurityOperator As New SaleOperator

        Private Const _fieldSplit As String = ">><<"

        ''' <summary>
        ''' Same joining rule and separator as SaleDiscount.ToString.
        ''' </summary>
        Public Overrides Function ToString() As String
            If Not LiveLinkConfiguration.CombineControlInformationDetail Then
                Return Me.Description
            End If

            Dim result As String = String.Empty

            If (Not String.IsNullOrEmpty(Me.Description)) Then
                result = result & Me.Description
            End If

            If (Not String.IsNullOrEmpty(Me.DepartmentName)) Then
                result = result + If(String.IsNullOrEmpty(result), Me.DepartmentName, _fieldSplit + Me.DepartmentName)
            End If

            Return result
        End Function
    End Class
#End Region

#Region "Sale Surcharge Class"
    ''' <summary>
    ''' The per-noun processing adds entries for configured surcharge items and for voucher excess
    ''' tender, setting Type, Amount and Tax but leaving Rate at zero.
    ''' </summary>
    Public Class SaleSurcharge
        Public Type As String
        Public Rate As Decimal
        Public Amount As Decimal
        Public Tax As Decimal
    End Class
#End Region

#Region "Sale Total Class"
    Public Class SaleTotal

        Public Type As String
        Public Amount As Double
        Public NetAmount As Double
        Public GrossAmount As Double
        Public DepartmentID As Integer
        Public DepartmentName As String
        Public ClassID As Integer
        Public ClassName As String
        Public Service As SalesServiceType
    End Class
#End Region

#Region "Sale Tender Class"
    ''' <summary>
    ''' A payment. EftDetails is an untyped ArrayList, so its items need a cast when read.
    ''' </summary>
    Public Class SaleTender
        Public Id As Integer
        Public Type As String
        Public Amount As Double
        Public Quantity As Integer
        Public ClassID As Integer
        Public ClassName As String

        Public EftDetails As New ArrayList
    End Class
#End Region

#Region "Sale Eft Detail Class"
    Public Class SaleEftDetail
        Public Type As String
        Public ManualEntry As Boolean
        Public ManualAuth As Boolean
        Public BelowFloorLimit As Boolean
        Public Reversal As Boolean
        Public HotelCharge As Boolean

        Public AuthCode As String
        Public CreditCardNumber As String

        Public ChargeAmount As Double
        Public AuthAmount As Double
        Public ChargeTip As Double
        Public DebitCashBack As Double
        Public DebitTransactionFee As Double
    End Class
#End Region

#Region "Sale TaxDetail Class"
    Public Class SaleTaxDetail
        Public Type As String
        Public Index As Integer

        Public Amount As Double
        Public Rate As Double
        Public Description As String
        Public GrossSalesAmount As Double
        Public NetSalesAmount As Double
    End Class
#End Region

#Region "Suggested Tip Class"
    Public Class SaleChargedTip
        Public Type As String
    End Class
#End Region

#Region "Delivery Grid"
    Public Class SaleDeliveryGrid
        Public DeliveryTime As DateTime
        Public PromiseTime As DateTime
        Public DeliveryGrid As String
        Public DeliveryDuration As Integer
        Public NumberOfOrdersDispatched As Integer
        Public DispatchId As Integer

        Public OriginalClerkId As Long
        Public AdditionalInfo As XmlDocument
    End Class
#End Region

End Namespace
