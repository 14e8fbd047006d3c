' Builds the list of TransactionCashDeposit properties that the entity's infrastructure works
' with, on demand. Each property is looked up by name through reflection and added to a new
' PropertyInfoCollection. The doc comment says this list drives persistence and automatic property
' mapping, and ReaderPropertyInformation hands back the very same set, so whatever is registered
' here also shapes any reader built from it. Nothing is cached: every call redoes all the lookups
' and returns a fresh collection.
Imports System.text
Imports Brinofen.Common
Imports RENVATEC.Utilities

''' <summary>
''' TransactionCashDeposit class
''' </summary>
Partial Public Class TransactionCashDeposit
    Inherits Common.Domain.EntityBase


    '''' <summary>
    '''' This method is responsible to set the PropertyInfoCollection to control the behavior of the properties.
    '''' </summary>
    '''' <returns>PropertyInfoCollection</returns>
    '''' <remarks>Those definitions can be used to persist values and automap properties.</remarks>
    Public Shared Function PropertyInformation() As PropertyInfoCollection

        ' A new collection is made per call, so one caller adding to or removing from its result
        ' never alters what the next caller gets.
        Dim info As PropertyInfoCollection = New PropertyInfoCollection

        ' Lookups run against this type itself, so GetProperty finds public instance or static
        ' properties declared on TransactionCashDeposit or inherited from EntityBase. A name with
        ' no such property yields Nothing rather than raising an error.
        Dim ths As Type = GetType(TransactionCashDeposit)

        With info
            ' The strings must match property names exactly, since GetProperty compares
            ' case-sensitively by default, so renaming a property means updating its string here
            ' as well.
            .Add(ths.GetProperty("TransactionCashDepositID"))
            .Add(ths.GetProperty("EntityID"))
            .Add(ths.GetProperty("EntityTypeID"))
            .Add(ths.GetProperty("OwnerEntityID"))
            ' Only properties named in this list take part in whatever consumes the collection, so
            ' a property added to the class but not listed here is left out of it.
            .Add(ths.GetProperty("FiscalYear"))
            .Add(ths.GetProperty("StartDate"))
            .Add(ths.GetProperty("EndDate"))
            .Add(ths.GetProperty("PeriodNo"))
            .Add(ths.GetProperty("CashDepositDate"))
            .Add(ths.GetProperty("OperatorName"))
            .Add(ths.GetProperty("AuthorisedBy"))
            .Add(ths.GetProperty("RegisterNumber"))
            .Add(ths.GetProperty("RegisterSales"))
            .Add(ths.GetProperty("CashDeposit"))
            .Add(ths.GetProperty("Cheque"))
            .Add(ths.GetProperty("EFTPOS"))
            .Add(ths.GetProperty("Overing"))
            .Add(ths.GetProperty("PettyCash"))
            .Add(ths.GetProperty("CashOver"))
            .Add(ths.GetProperty("Vouchers"))
            .Add(ths.GetProperty("Promo"))
            .Add(ths.GetProperty("Type"))
            .Add(ths.GetProperty("Comments"))
            ' Dollar and Cent denominations are registered in descending order from Dollar200 down
            ' to Cent1, and each of them has an F-prefixed counterpart registered further down.
            .Add(ths.GetProperty("Dollar200"))
            .Add(ths.GetProperty("Dollar100"))
            .Add(ths.GetProperty("Dollar50"))
            .Add(ths.GetProperty("Dollar20"))
            .Add(ths.GetProperty("Dollar10"))
            .Add(ths.GetProperty("Dollar5"))
            .Add(ths.GetProperty("Dollar2"))
            .Add(ths.GetProperty("Dollar1"))
            .Add(ths.GetProperty("Cent50"))
            .Add(ths.GetProperty("Cent25"))
            .Add(ths.GetProperty("Cent20"))
            .Add(ths.GetProperty("Cent10"))
            .Add(ths.GetProperty("Cent5"))
            .Add(ths.GetProperty("Cent2"))
            .Add(ths.GetProperty("Cent1"))
            .Add(ths.GetProperty("ActualDateTime"))
            .Add(ths.GetProperty("StatusLocked"))
            .Add(ths.GetProperty("StatusAuthorised"))
            .Add(ths.GetProperty("CashFloat"))
            .Add(ths.GetProperty("CashSales"))
            ' Qty_ and Amt_ entries come in matching pairs for six suffixes (Refunds, EFTRefunds,
            ' MiscReductions, DeletionsBefore, DeletionsAfter, TransactionCount): all the Qty_
            ' names first, then the Amt_ names in the same order.
            .Add(ths.GetProperty("Qty_Refunds"))
            .Add(ths.GetProperty("Qty_EFTRefunds"))
            .Add(ths.GetProperty("Qty_MiscReductions"))
            .Add(ths.GetProperty("Qty_DeletionsBefore"))
            .Add(ths.GetProperty("Qty_DeletionsAfter"))
            .Add(ths.GetProperty("Qty_TransactionCount"))
            .Add(ths.GetProperty("Amt_Refunds"))
            .Add(ths.GetProperty("Amt_EFTRefunds"))
            .Add(ths.GetProperty("Amt_MiscReductions"))
            .Add(ths.GetProperty("Amt_DeletionsBefore"))
            .Add(ths.GetProperty("Amt_DeletionsAfter"))
            .Add(ths.GetProperty("Amt_TransactionCount"))
            .Add(ths.GetProperty("CashierName"))
            ' The F-prefixed denominations repeat the Dollar200 to Cent1 set in the same order, so
            ' each earlier denomination name has exactly one F counterpart here.
            .Add(ths.GetProperty("FDollar200"))
            .Add(ths.GetProperty("FDollar100"))
            .Add(ths.GetProperty("FDollar50"))
            .Add(ths.GetProperty("FDollar20"))
            .Add(ths.GetProperty("FDollar10"))
            .Add(ths.GetProperty("FDollar5"))
            .Add(ths.GetProperty("FDollar2"))
            .Add(ths.GetProperty("FDollar1"))
            .Add(ths.GetProperty("FCent50"))
            .Add(ths.GetProperty("FCent25"))
            .Add(ths.GetProperty("FCent20"))
            .Add(ths.GetProperty("FCent10"))
            .Add(ths.GetProperty("FCent5"))
            .Add(ths.GetProperty("FCent2"))
            .Add(ths.GetProperty("FCent1"))
            .Add(ths.GetProperty("Comments2"))
            .Add(ths.GetProperty("OperatorID"))
            .Add(ths.GetProperty("ManagerID"))
            .Add(ths.GetProperty("CreditCard"))
            .Add(ths.GetProperty("TotalOver"))
            .Add(ths.GetProperty("Qty_Promo"))
            .Add(ths.GetProperty("Qty_Vouchers"))
            .Add(ths.GetProperty("Qty_OverRing"))
            .Add(ths.GetProperty("Banked"))
            .Add(ths.GetProperty("Qty_Skims"))
            .Add(ths.GetProperty("Amt_Skims"))
            .Add(ths.GetProperty("GSTAmount"))
            .Add(ths.GetProperty("NetSales"))
            .Add(ths.GetProperty("CashInDrawer"))
            .Add(ths.GetProperty("Weather"))
            .Add(ths.GetProperty("SpecialEvent"))
            ' Card and Batch entries share one suffix set (Visa, Master, AMEX, Diners, Other and
            ' Debit) in the same order, so each Card name has a Batch name with the same suffix.
            .Add(ths.GetProperty("CardVisa"))
            .Add(ths.GetProperty("CardMaster"))
            .Add(ths.GetProperty("CardAMEX"))
            .Add(ths.GetProperty("CardDiners"))
            .Add(ths.GetProperty("CardOther"))
            .Add(ths.GetProperty("CardDebit"))
            .Add(ths.GetProperty("BatchVisa"))
            .Add(ths.GetProperty("BatchMaster"))
            .Add(ths.GetProperty("BatchAMEX"))
            .Add(ths.GetProperty("BatchDiners"))
            .Add(ths.GetProperty("BatchOther"))
            .Add(ths.GetProperty("BatchDebit"))
            .Add(ths.GetProperty("Adjustment"))
            .Add(ths.GetProperty("NotesPettycash"))
            .Add(ths.GetProperty("NotesAdjustment"))
            .Add(ths.GetProperty("AdjustedCash"))
            .Add(ths.GetProperty("CashFloat2"))
            .Add(ths.GetProperty("OtherUnPaid"))
            .Add(ths.GetProperty("TillFloat"))
            .Add(ths.GetProperty("ChangeFloat"))
            .Add(ths.GetProperty("ExplainVariance"))
            .Add(ths.GetProperty("OpenDate"))
            .Add(ths.GetProperty("CloseDate"))
            .Add(ths.GetProperty("RegisterCountRefID"))
            .Add(ths.GetProperty("FloatCountRefID"))
            .Add(ths.GetProperty("TeamMemberUserID"))
            .Add(ths.GetProperty("ManagerUserID"))
            .Add(ths.GetProperty("StatusVerificationLocked"))
            .Add(ths.GetProperty("StatusVerificationAuthorised"))
            .Add(ths.GetProperty("EFTPOSOriginal"))
            .Add(ths.GetProperty("ClerkName"))
            ' Dollar500 and Dollar1000 are listed first, then their two F counterparts.
            .Add(ths.GetProperty("Dollar500"))
            .Add(ths.GetProperty("Dollar1000"))
            .Add(ths.GetProperty("FDollar500"))
            .Add(ths.GetProperty("FDollar1000"))
            .Add(ths.GetProperty("StartingFloatCountRefID"))
            ' From DollarHalf onward, every denomination is added as a pair, with the plain name
            ' immediately followed by its F-prefixed counterpart, up to Dollar500000.
            .Add(ths.GetProperty("DollarHalf"))
            .Add(ths.GetProperty("FDollarHalf"))
            .Add(ths.GetProperty("DollarQuarter"))
            .Add(ths.GetProperty("FDollarQuarter"))
            .Add(ths.GetProperty("Dollar2000"))
            .Add(ths.GetProperty("FDollar2000"))
            .Add(ths.GetProperty("Dollar5000"))
            .Add(ths.GetProperty("FDollar5000"))
            .Add(ths.GetProperty("Dollar10000"))
            .Add(ths.GetProperty("FDollar10000"))
            .Add(ths.GetProperty("Dollar20000"))
            .Add(ths.GetProperty("FDollar20000"))
            .Add(ths.GetProperty("Dollar50000"))
            .Add(ths.GetProperty("FDollar50000"))
            .Add(ths.GetProperty("Dollar100000"))
            .Add(ths.GetProperty("FDollar100000"))
            .Add(ths.GetProperty("Dollar200000"))
            .Add(ths.GetProperty("FDollar200000"))
            .Add(ths.GetProperty("Dollar500000"))
            .Add(ths.GetProperty("FDollar500000"))
            .Add(ths.GetProperty("POSShiftID"))
            .Add(ths.GetProperty("Accounts"))
            .Add(ths.GetProperty("CashOut"))
            .Add(ths.GetProperty("GiftCertificateSold"))
            .Add(ths.GetProperty("GiftCertificateRedeemed"))
            ' Polled-suffixed entries are registered as properties separate from their unsuffixed
            ' names, so each must exist on the class under exactly its own name.
            .Add(ths.GetProperty("GiftCertificateSoldPolled"))
            .Add(ths.GetProperty("GiftCertificateRedeemedPolled"))
            .Add(ths.GetProperty("BankingEnvelope"))
            .Add(ths.GetProperty("VoucherCheques"))
            .Add(ths.GetProperty("VouchersPolled"))
            .Add(ths.GetProperty("ChequesPolled"))
            .Add(ths.GetProperty("VoucherChequesPolled"))
            .Add(ths.GetProperty("ClosingFloat"))
            .Add(ths.GetProperty("FloatNumber"))
            .Add(ths.GetProperty("CashOutPolled"))
            .Add(ths.GetProperty("WitnessUserID"))
            .Add(ths.GetProperty("Deposit"))
            .Add(ths.GetProperty("PreviousDeposit"))
            .Add(ths.GetProperty("LoyaltyCard"))
            .Add(ths.GetProperty("NonSales"))
            .Add(ths.GetProperty("PaidIn"))
            .Add(ths.GetProperty("LinkedTotalBanking"))
            .Add(ths.GetProperty("ManagerAuthorisationOverride"))
            .Add(ths.GetProperty("ManagerVerificationAuthorisationOverride"))
            .Add(ths.GetProperty("VouchersSales"))
            .Add(ths.GetProperty("VouchersOver"))
            .Add(ths.GetProperty("TeamMemberName"))
            .Add(ths.GetProperty("ManagerName"))
            .Add(ths.GetProperty("CheckDeposit"))
            .Add(ths.GetProperty("CouponCount"))
            .Add(ths.GetProperty("TotalCoupon"))
            .Add(ths.GetProperty("CouponOverShort"))
            .Add(ths.GetProperty("ShiftNumber"))
            ' CashierID is the last registration; a new property is picked up only through its own
            ' Add call with the exact property name.
            .Add(ths.GetProperty("CashierID"))

        End With

        Return info

    End Function

    ''' <summary>
    ''' Mirrors the ReaderPropertyInformation member that ActionItemList.CreateReader uses for
    ''' ActionItem. For this entity, the reader's property set is exactly the PropertyInformation
    ''' set, so the two stay identical unless this body is changed.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection

        ' Delegates rather than caching, so each reader request pays for a full rebuild of the
        ' collection.
        Return PropertyInformation()

    End Function

End Class
