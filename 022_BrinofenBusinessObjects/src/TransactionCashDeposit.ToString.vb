' Builds a single-line text description of a TransactionCashDeposit by reading named values from
' Items and writing each one as name='value'. ToString is the only member here. It walks a fixed,
' hand-written list of keys in a set order, so every call produces one entry per listed key in the
' same sequence. Values that come back as Nothing are shown as the word null. The rest of the text
' is driven entirely by whatever Items returns at the moment of the call.
Imports RENVATEC.Utility
Imports System.Runtime.CompilerServices
Imports RENVATEC.Internal
Imports Brinofen.Common.Utils
Imports System.Text
Imports Brinofen.Common.BusinessRules
Imports Brinofen.Common.Exceptions
Imports Brinofen.Common.Domain
Imports Brinofen.BusinessObjects.Facades

Partial Public Class TransactionCashDeposit
   Inherits EntityBase


  ''' <summary>
  ''' Overrides Object.ToString, so anything that turns the entity into text implicitly gets this
  ''' dump, including string concatenation, interpolation and a debugger display that uses ToString.
  ''' It reads 177 keys one after another and returns one long line with no line breaks. There is no
  ''' Try block. If the Items lookup throws for any key, the exception propagates to the caller and
  ''' no partial text is returned.
  ''' </summary>
  Public Overrides Function ToString() As String
 		
      ' A StringBuilder collects the many appends into one buffer. Plain string concatenation
      ' would copy the growing text again at every step.
      Dim sb As new Text.StringBuilder
      ' Opens the record with the class name. Each field entry below starts with its own leading
      ' space, so the output begins like [TransactionCashDeposit: TransactionCashDepositID='...'.
      sb.Append("[TransactionCashDeposit:")
      ' This is the pattern for every following line. {0} is the key written as a literal label,
      ' and {1:} is the value looked up under the same key, with an empty format specifier so the
      ' value is formatted the default way for its type. The two-argument If returns the value
      ' unless it is Nothing, in which case it returns the string null. For example, a PeriodNo of
      ' 3 appends PeriodNo='3', and a missing value appends 'null'. The label and the lookup key
      ' are separate literals, so a typo in one does not affect the other.
      sb.AppendFormat(" {0}='{1:}'", "TransactionCashDepositID", If(Items("TransactionCashDepositID"), "null"))
      ' A value that is Nothing and a stored string null print identically. If Items hands back
      ' DBNull.Value instead of Nothing, If does not substitute, and DBNull formats as an empty
      ' string, giving EntityID='' rather than EntityID='null'.
      sb.AppendFormat(" {0}='{1:}'", "EntityID", If(Items("EntityID"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "EntityTypeID", If(Items("EntityTypeID"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "OwnerEntityID", If(Items("OwnerEntityID"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FiscalYear", If(Items("FiscalYear"), "null"))
      ' AppendFormat is called without a format provider, so date and number values such as
      ' StartDate and EndDate follow the current thread culture. The same record can therefore
      ' print differently under different regional settings.
      sb.AppendFormat(" {0}='{1:}'", "StartDate", If(Items("StartDate"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "EndDate", If(Items("EndDate"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "PeriodNo", If(Items("PeriodNo"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "CashDepositDate", If(Items("CashDepositDate"), "null"))
      ' Text values such as names and comments are inserted verbatim, with no escaping. A value
      ' containing a single quote or a closing bracket appears as is, so code that splits this
      ' output cannot rely on those characters as delimiters.
      sb.AppendFormat(" {0}='{1:}'", "OperatorName", If(Items("OperatorName"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "AuthorisedBy", If(Items("AuthorisedBy"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "RegisterNumber", If(Items("RegisterNumber"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "RegisterSales", If(Items("RegisterSales"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "CashDeposit", If(Items("CashDeposit"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Cheque", If(Items("Cheque"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "EFTPOS", If(Items("EFTPOS"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Overing", If(Items("Overing"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "PettyCash", If(Items("PettyCash"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "CashOver", If(Items("CashOver"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Vouchers", If(Items("Vouchers"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Promo", If(Items("Promo"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Type", If(Items("Type"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Comments", If(Items("Comments"), "null"))
      ' These counts run from Dollar200 down to Cent1 in descending order. The larger Dollar keys,
      ' plus the half and quarter keys, are not in this block; they appear much further down,
      ' starting at Dollar500.
      sb.AppendFormat(" {0}='{1:}'", "Dollar200", If(Items("Dollar200"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Dollar100", If(Items("Dollar100"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Dollar50", If(Items("Dollar50"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Dollar20", If(Items("Dollar20"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Dollar10", If(Items("Dollar10"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Dollar5", If(Items("Dollar5"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Dollar2", If(Items("Dollar2"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Dollar1", If(Items("Dollar1"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Cent50", If(Items("Cent50"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Cent25", If(Items("Cent25"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Cent20", If(Items("Cent20"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Cent10", If(Items("Cent10"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Cent5", If(Items("Cent5"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Cent2", If(Items("Cent2"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Cent1", If(Items("Cent1"), "null"))
      ' ActualDateTime, like the other date values, uses the culture-dependent default format, so
      ' its output carries both date and time parts in whatever pattern the current culture gives.
      sb.AppendFormat(" {0}='{1:}'", "ActualDateTime", If(Items("ActualDateTime"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "StatusLocked", If(Items("StatusLocked"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "StatusAuthorised", If(Items("StatusAuthorised"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "CashFloat", If(Items("CashFloat"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "CashSales", If(Items("CashSales"), "null"))
      ' The Qty_ keys here and the Amt_ keys that follow form two blocks in the same order:
      ' Refunds, EFTRefunds, MiscReductions, DeletionsBefore, DeletionsAfter, TransactionCount.
      ' The nth Qty_ entry lines up with the nth Amt_ entry. Adding a suffix to one block without
      ' the other breaks that alignment.
      sb.AppendFormat(" {0}='{1:}'", "Qty_Refunds", If(Items("Qty_Refunds"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Qty_EFTRefunds", If(Items("Qty_EFTRefunds"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Qty_MiscReductions", If(Items("Qty_MiscReductions"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Qty_DeletionsBefore", If(Items("Qty_DeletionsBefore"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Qty_DeletionsAfter", If(Items("Qty_DeletionsAfter"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Qty_TransactionCount", If(Items("Qty_TransactionCount"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Amt_Refunds", If(Items("Amt_Refunds"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Amt_EFTRefunds", If(Items("Amt_EFTRefunds"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Amt_MiscReductions", If(Items("Amt_MiscReductions"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Amt_DeletionsBefore", If(Items("Amt_DeletionsBefore"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Amt_DeletionsAfter", If(Items("Amt_DeletionsAfter"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Amt_TransactionCount", If(Items("Amt_TransactionCount"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "CashierName", If(Items("CashierName"), "null"))
      ' The F-prefixed keys repeat the Dollar200 to Cent1 names in exactly the same order, with an
      ' F in front. Keeping the order identical lets the two blocks be read side by side in the
      ' output.
      sb.AppendFormat(" {0}='{1:}'", "FDollar200", If(Items("FDollar200"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FDollar100", If(Items("FDollar100"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FDollar50", If(Items("FDollar50"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FDollar20", If(Items("FDollar20"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FDollar10", If(Items("FDollar10"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FDollar5", If(Items("FDollar5"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FDollar2", If(Items("FDollar2"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FDollar1", If(Items("FDollar1"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FCent50", If(Items("FCent50"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FCent25", If(Items("FCent25"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FCent20", If(Items("FCent20"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FCent10", If(Items("FCent10"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FCent5", If(Items("FCent5"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FCent2", If(Items("FCent2"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FCent1", If(Items("FCent1"), "null"))
      ' Comments2 is a separate key from Comments. An empty string is not Nothing, so an empty
      ' value prints as Comments2='' rather than 'null'.
      sb.AppendFormat(" {0}='{1:}'", "Comments2", If(Items("Comments2"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "OperatorID", If(Items("OperatorID"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "ManagerID", If(Items("ManagerID"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "CreditCard", If(Items("CreditCard"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "TotalOver", If(Items("TotalOver"), "null"))
      ' Qty_Promo, Qty_Vouchers and Qty_OverRing sit apart from the earlier Qty_ block. None of
      ' them has an Amt_ partner in this list.
      sb.AppendFormat(" {0}='{1:}'", "Qty_Promo", If(Items("Qty_Promo"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Qty_Vouchers", If(Items("Qty_Vouchers"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Qty_OverRing", If(Items("Qty_OverRing"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Banked", If(Items("Banked"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Qty_Skims", If(Items("Qty_Skims"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Amt_Skims", If(Items("Amt_Skims"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "GSTAmount", If(Items("GSTAmount"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "NetSales", If(Items("NetSales"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "CashInDrawer", If(Items("CashInDrawer"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Weather", If(Items("Weather"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "SpecialEvent", If(Items("SpecialEvent"), "null"))
      ' The Card keys and the Batch keys below use the same six suffixes in the same order: Visa,
      ' Master, AMEX, Diners, Other, Debit. Extending one group means extending the other at the
      ' matching position to keep them parallel.
      sb.AppendFormat(" {0}='{1:}'", "CardVisa", If(Items("CardVisa"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "CardMaster", If(Items("CardMaster"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "CardAMEX", If(Items("CardAMEX"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "CardDiners", If(Items("CardDiners"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "CardOther", If(Items("CardOther"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "CardDebit", If(Items("CardDebit"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "BatchVisa", If(Items("BatchVisa"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "BatchMaster", If(Items("BatchMaster"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "BatchAMEX", If(Items("BatchAMEX"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "BatchDiners", If(Items("BatchDiners"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "BatchOther", If(Items("BatchOther"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "BatchDebit", If(Items("BatchDebit"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Adjustment", If(Items("Adjustment"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "NotesPettycash", If(Items("NotesPettycash"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "NotesAdjustment", If(Items("NotesAdjustment"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "AdjustedCash", If(Items("AdjustedCash"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "CashFloat2", If(Items("CashFloat2"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "OtherUnPaid", If(Items("OtherUnPaid"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "TillFloat", If(Items("TillFloat"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "ChangeFloat", If(Items("ChangeFloat"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "ExplainVariance", If(Items("ExplainVariance"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "OpenDate", If(Items("OpenDate"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "CloseDate", If(Items("CloseDate"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "RegisterCountRefID", If(Items("RegisterCountRefID"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FloatCountRefID", If(Items("FloatCountRefID"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "TeamMemberUserID", If(Items("TeamMemberUserID"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "ManagerUserID", If(Items("ManagerUserID"), "null"))
      ' StatusVerificationLocked and StatusVerificationAuthorised are keys distinct from
      ' StatusLocked and StatusAuthorised above, and all four print. A Boolean value would appear
      ' as True or False.
      sb.AppendFormat(" {0}='{1:}'", "StatusVerificationLocked", If(Items("StatusVerificationLocked"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "StatusVerificationAuthorised", If(Items("StatusVerificationAuthorised"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "EFTPOSOriginal", If(Items("EFTPOSOriginal"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "ClerkName", If(Items("ClerkName"), "null"))
      ' Dollar500 and Dollar1000, with their F counterparts, come after the main denomination
      ' blocks. From DollarHalf to Dollar500000 the plain and F keys alternate pair by pair, so
      ' denomination entries are not sorted in the output. New keys added at the end leave the
      ' positions of earlier entries unchanged.
      sb.AppendFormat(" {0}='{1:}'", "Dollar500", If(Items("Dollar500"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Dollar1000", If(Items("Dollar1000"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FDollar500", If(Items("FDollar500"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FDollar1000", If(Items("FDollar1000"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "StartingFloatCountRefID", If(Items("StartingFloatCountRefID"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "DollarHalf", If(Items("DollarHalf"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FDollarHalf", If(Items("FDollarHalf"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "DollarQuarter", If(Items("DollarQuarter"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FDollarQuarter", If(Items("FDollarQuarter"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Dollar2000", If(Items("Dollar2000"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FDollar2000", If(Items("FDollar2000"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Dollar5000", If(Items("Dollar5000"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FDollar5000", If(Items("FDollar5000"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Dollar10000", If(Items("Dollar10000"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FDollar10000", If(Items("FDollar10000"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Dollar20000", If(Items("Dollar20000"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FDollar20000", If(Items("FDollar20000"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Dollar50000", If(Items("Dollar50000"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FDollar50000", If(Items("FDollar50000"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Dollar100000", If(Items("Dollar100000"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FDollar100000", If(Items("FDollar100000"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Dollar200000", If(Items("Dollar200000"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FDollar200000", If(Items("FDollar200000"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Dollar500000", If(Items("Dollar500000"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FDollar500000", If(Items("FDollar500000"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "POSShiftID", If(Items("POSShiftID"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Accounts", If(Items("Accounts"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "CashOut", If(Items("CashOut"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "GiftCertificateSold", If(Items("GiftCertificateSold"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "GiftCertificateRedeemed", If(Items("GiftCertificateRedeemed"), "null"))
      ' The Polled keys are separate entries from the keys of the same stem without Polled. Both
      ' are printed, each with its own null substitution.
      sb.AppendFormat(" {0}='{1:}'", "GiftCertificateSoldPolled", If(Items("GiftCertificateSoldPolled"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "GiftCertificateRedeemedPolled", If(Items("GiftCertificateRedeemedPolled"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "BankingEnvelope", If(Items("BankingEnvelope"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "VoucherCheques", If(Items("VoucherCheques"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "VouchersPolled", If(Items("VouchersPolled"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "ChequesPolled", If(Items("ChequesPolled"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "VoucherChequesPolled", If(Items("VoucherChequesPolled"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "ClosingFloat", If(Items("ClosingFloat"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "FloatNumber", If(Items("FloatNumber"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "CashOutPolled", If(Items("CashOutPolled"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "WitnessUserID", If(Items("WitnessUserID"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "Deposit", If(Items("Deposit"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "PreviousDeposit", If(Items("PreviousDeposit"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "LoyaltyCard", If(Items("LoyaltyCard"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "NonSales", If(Items("NonSales"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "PaidIn", If(Items("PaidIn"), "null"))
      ' LinkedTotalBanking and the two override keys after it are read like every other key. Only
      ' keys spelled out in this list ever reach the output; anything else Items holds is left
      ' out.
      sb.AppendFormat(" {0}='{1:}'", "LinkedTotalBanking", If(Items("LinkedTotalBanking"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "ManagerAuthorisationOverride", If(Items("ManagerAuthorisationOverride"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "ManagerVerificationAuthorisationOverride", If(Items("ManagerVerificationAuthorisationOverride"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "VouchersSales", If(Items("VouchersSales"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "VouchersOver", If(Items("VouchersOver"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "TeamMemberName", If(Items("TeamMemberName"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "ManagerName", If(Items("ManagerName"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "CheckDeposit", If(Items("CheckDeposit"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "CouponCount", If(Items("CouponCount"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "TotalCoupon", If(Items("TotalCoupon"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "CouponOverShort", If(Items("CouponOverShort"), "null"))
      sb.AppendFormat(" {0}='{1:}'", "ShiftNumber", If(Items("ShiftNumber"), "null"))
      ' CashierID is the last field. A new key must be added as another line before the closing
      ' bracket below, or it will never appear in the text.
      sb.AppendFormat(" {0}='{1:}'", "CashierID", If(Items("CashierID"), "null"))
      ' Closes the record opened by the prefix. Because each entry carries a leading space and no
      ' trailing one, the text ends directly after the last value, for example CashierID='5'].
      sb.Append("]")
      ' The string is built anew on every call and nothing is cached. It reflects the values in
      ' Items at the time of the call, so two calls separated by a change to the entity return
      ' different text.
      Return sb.ToString()
  
     End Function

End Class
