' Supports the sales import path. POSHelper reports business errors and warnings by writing to the
' MxLogger log and, when LiveLinkConfiguration.SendDataType is "Alert", also posting an alert
' through SalesMainService.InsertAlertMessage. The constant classes hold the short codes stored as
' a record's RecordType and RecordSubType. The *Description classes hold the matching readable
' names, of the kind SalesRecord stores in SubTypeDescription. SalesRecord carries one row's
' values in public fields: a concrete subclass supplies RecordType, the caller fills the fields,
' then calls Import with an open connection to insert one row into tbSalesMain.
Imports System.Data.SqlClient
Imports Brinofen.BusinessObjects.LiveLink.V200401
Imports RENVATEC.Utilities
Imports Brinofen.Common.LiveLink.V200401
Imports Brinofen.Services.LiveLink
Imports Brinofen.Services.LiveLink.V200401
Imports Brinofen.BusinessObjects.LiveLink

''' <summary>
''' Both methods are Shared and keep no state. Logging and alerting are independent, so an empty
''' messageFormat still lets the alert go out, and a disabled alert setting still lets the log entry
''' be written.
''' </summary>
Public Class POSHelper
    ''' <summary>
    ''' Logs the exception and sends the alert to Mosaic (if enabled in LiveLinkConfiguration)
    ''' </summary>
    ''' <param name="entityID">The record's EntityID</param>
    ''' <param name="msgTitle">The title for the Alert message sent to Mosaic</param>
    ''' <param name="msgDetail">The details for the Alert (include the Exception details)</param>
    ''' <param name="messageFormat">The exception message</param>
    ''' <param name="parameters">The list of parameters for the exception message</param>
    Public Shared Sub OnError(ByVal entityID As Long, ByVal msgTitle As String, ByVal msgDetail As String, ByVal messageFormat As String, ByVal ParamArray parameters() As Object)
        ' A Nothing or empty format skips only the log entry; parameters go with it as the
        ' format's arguments.
        If Not String.IsNullOrEmpty(messageFormat) Then
            MxLogger.LogError(MxLogger.LogCategory.Business, messageFormat, parameters)
        End If

        ' Send the AlertMessage to Mosaic by calling the SalesMainService.InsertAlertMessage
        If LiveLinkConfiguration.SendDataType = "Alert" Then
            ' CInt throws OverflowException when entityID lies outside the Int32 range, so such an
            ' ID reaches the log entry above but raises before any alert is sent.
            Brinofen.Services.LiveLink.SalesMainService.InsertAlertMessage(CInt(entityID), AlertRecordSubType.Exception,
                                                                     msgTitle, msgDetail)
        End If
    End Sub

    ''' <summary>
    ''' Logs the warning and sends the alert to Mosaic (if enabled in LiveLinkConfiguration)
    ''' </summary>
    ''' <param name="entityID">The record's EntityID</param>
    ''' <param name="msgTitle">The title for the Alert message sent to Mosaic</param>
    ''' <param name="msgDetail">The details for the Alert (include the warning details)</param>
    ''' <param name="messageFormat">The warning message</param>
    ''' <param name="parameters">The list of parameters for the warning message</param>
    Public Shared Sub OnWarning(ByVal entityID As Long, ByVal msgTitle As String, ByVal msgDetail As String, ByVal messageFormat As String, ByVal ParamArray parameters() As Object)
        ' Same gating as OnError, but the entry is written at warning level.
        If Not String.IsNullOrEmpty(messageFormat) Then
            MxLogger.LogWarning(MxLogger.LogCategory.Business, messageFormat, parameters)
        End If

        ' Send the AlertMessage to Mosaic by calling the SalesMainService.InsertAlertMessage
        If LiveLinkConfiguration.SendDataType = "Alert" Then
            ' Differs from OnError only in the Warning sub-type; the same Int32 range limit
            ' applies to entityID.
            Brinofen.Services.LiveLink.SalesMainService.InsertAlertMessage(CInt(entityID), AlertRecordSubType.Warning,
                                                                     msgTitle, msgDetail)
        End If

    End Sub

End Class

''' <summary>
''' Codes for a record's RecordType column. The same letters recur with other meanings in the
''' sub-type classes: "S" is a Service record here, a StoredOrder service sub-type, a TimeStamp
''' control sub-type and a ShiftStart time sub-type. A sub-type code therefore only has meaning
''' together with its record type.
''' </summary>
<Obsolete("Please use Brinofen.BusinessObjects.Livelink.Sales")> _
Public Class SalesRecordType
    Public Const Control As String = "C"
    Public Const Financial As String = "F"
    Public Const Header As String = "H"
    Public Const Item As String = "I"
    Public Const ItemModifier As String = "IM"
    Public Const Time As String = "T"
    Public Const [Service] As String = "S"
    Public Const CustomerInfo As String = "M"
    Public Const StoreInfo As String = "SI"
    ''' <summary>
    ''' An item void has its own record type "IV" here and, separately, a financial sub-type "V" in
    ''' SalesFinancialRecordSubType.
    ''' </summary>
    Public Const ItemVoid As String = "IV"
End Class

''' <summary>
''' Sub-types for StoreInfo ("SI") records; here the stored code is already the readable word.
''' </summary>
Public Class StoreInfoRecordSubType
    Public Const Name As String = "Name"
    Public Const StoreNumber As String = "Number"
    Public Const Address As String = "Address"
    Public Const City As String = "City"
    Public Const State As String = "State"
    Public Const PostCode As String = "PostCode"
    Public Const PhoneNumber As String = "PhoneNumber"
End Class

''' <summary>
''' Financial sub-type codes. Each member has a same-named member in
''' SalesFinancialSubTypeDescription holding its readable name; for example Tips is stored as "G"
''' and described as "Tips".
''' </summary>
<Obsolete("Please use Brinofen.BusinessObjects.Livelink.Sales")> _
Public Class SalesFinancialRecordSubType
    Public Const AllVoids As String = "A"
    Public Const Compliments As String = "C"
    Public Const Discount As String = "D"
    Public Const Free As String = "F"
    Public Const Tips As String = "G"
    Public Const Training As String = "M"
    Public Const Other As String = "O"
    Public Const Payment As String = "P"
    Public Const TaxAmount As String = "T"
    Public Const ItemVoid As String = "V"
    Public Const Waste As String = "W"
    ''' <summary>
    ''' Rounding is the only digit code in this class; the other single-character codes are letters.
    ''' </summary>
    Public Const Rounding As String = "9"
    Public Const OrderTotalVariance As String = "U"
    'Sphere POS, LiveLink-Specific Convert List for incoming data
    Public Const VatTaxReduction As String = "VatTaxReduction"
    ''' <summary>
    ''' This code and its neighbours VatTaxReduction and GiftCardFailedActivationRefund are full
    ''' words, identical to their description values.
    ''' </summary>
    Public Const CalcVatTaxReduction As String = "CalcVatTaxReduction"
    Public Const GiftCardFailedActivationRefund As String = "GiftCardFailedActivationRefund"
End Class

''' <summary>
''' Additional Sales Item Record Sub Types
''' </summary>
Public Class SalesItemRecordSubType
    Public Const NonSalesItem As String = "NonSalesItem"
End Class

''' <summary>
''' Control sub-type codes mix digits, letters and words. Most have a same-named member in
''' SalesControlSubTypeDescription, for example DrawerPull "5" described as "DrawerPull".
''' </summary>
<Obsolete("Please use Brinofen.BusinessObjects.Livelink.Sales")> _
Public Class SalesControlRecordSubType
    Public Const EFTTenderKey As String = "0"
    Public Const GiftCertificateSold As String = "1"
    Public Const GiftCertificateRedeemed As String = "G"
    Public Const MiscellaneousIncome As String = "2"
    Public Const OverringPerformedIndicator As String = "3"
    Public Const FixedVoucherKey As String = "4"
    Public Const DrawerPull As String = "5"
    Public Const DeletionBefore As String = "6"
    Public Const DeletionAfter As String = "7"
    Public Const OrderClosedIndicator As String = "8"
    Public Const PreDiscountedOrderTotal As String = "B"
    Public Const VoucherExcess As String = "E"
    Public Const ShiftClose As String = "H"
    Public Const PromoGiftCertificateSold As String = "J"
    Public Const OpenVoucherKey As String = "K"
    Public Const LoyaltyCard As String = "L"
    Public Const SoldOrderWaste As String = "N"
    Public Const GrossOrderTotal As String = "Q"
    Public Const RefundedOrderIndicator As String = "R"
    Public Const TimeStamp As String = "S"
    Public Const PaidOut As String = "U"
    ''' <summary>
    ''' PaidIn uses its full name as code, unlike PaidOut, which is "U".
    ''' </summary>
    Public Const PaidIn As String = "PaidIn"
    Public Const CreditCardKey As String = "X"
    Public Const RegisterType As String = "Y"
    Public Const UnSoldOrderWaste As String = "Z"
    'Sphere POS, LiveLink-Specific additions and modifications to the Convert List for incoming data
    Public Const StartOfBusiness As String = "SOD"
    ''' <summary>
    ''' Here code and description differ even though the code is a word: "SOD" and "EOD" are
    ''' described as StartOfBusiness and EndOfBusiness.
    ''' </summary>
    Public Const EndOfBusiness As String = "EOD"
    Public Const Cancelled As String = "Cancelled"
    Public Const DayClose As String = "DayClose"
    Public Const DayOpen As String = "DayOpen"
    Public Const CodeRegister As String = "CodeRegister"
    'Sphere POS Fuel LiveLink
    Public Const DrawerLoan As String = "DL"
    ''' <summary>
    ''' Two- and three-letter codes from here on pair with full-word descriptions, such as "TB" with
    ''' "TillBalance" and "COP" with "CashierOpen".
    ''' </summary>
    Public Const TillBalance As String = "TB"
    Public Const CashierOpen As String = "COP"
    Public Const CashierClose As String = "CCL"
    Public Const CashierOn As String = "CON"
    Public Const CashierOff As String = "COF"
    Public Const Reduction As String = "RED"
    ' These FuelMeterRecords are sent by Sitecom for each Pump's Meter(n)
    Public Const OpeningReading As String = "OpeningReading"
    ''' <summary>
    ''' The four meter-reading codes equal their description values.
    ''' </summary>
    Public Const ClosingReading As String = "ClosingReading"
    Public Const ForeverOpeningReading As String = "ForeverOpeningReading"
    Public Const ForeverClosingReading As String = "ForeverClosingReading"
End Class

''' <summary>
''' Service sub-type codes. Each has a same-named description in SalesServiceSubTypeDescription; for
''' example Ticket "N" is described as "Ticket".
''' </summary>
<Obsolete("Please use Brinofen.BusinessObjects.Livelink.Sales")> _
Public Class SalesServiceRecordSubType
    Public Const Ticket As String = "N"
    Public Const FirstItem As String = "F"
    Public Const OrderTotal As String = "T"
    Public Const AmountTender As String = "A"
    Public Const DrawerClose As String = "D"
    Public Const AssemblyBump As String = "B"
    Public Const ServedOrder As String = "C"
    Public Const Dispatch As String = "U"
    Public Const Delivery As String = "V"
    Public Const Miscellaneous As String = "M"
    Public Const StoredOrder As String = "S"
    Public Const RecalledOrder As String = "R"
    Public Const ParkedOrder As String = "P"
    Public Const OverringOrder As String = "O"
    'Sphere POS, LiveLink-Specific additions and modifications to the Convert List for incoming data
    Public Const OrderAssigned As String = "OrderAssigned"
End Class

''' <summary>
''' Time record sub-types. Each has a readable name in TimeSubTypeDescription; for example BreakEnd
''' "K" is "BreakEnd".
''' </summary>
Public Class TimeRecordSubType
    Public Const ShiftStart As String = "S"
    Public Const BreakStart As String = "B"
    Public Const BreakEnd As String = "K"
    Public Const ShiftEnd As String = "E"
End Class

''' <summary>
''' Readable names for financial sub-types, matched to SalesFinancialRecordSubType by member name;
''' each value is the member name spelled out.
''' </summary>
Public Class SalesFinancialSubTypeDescription
    Public Const Discount As String = "Discount"
    Public Const Waste As String = "Waste"
    Public Const Compliments As String = "Compliments"
    Public Const Free As String = "Free"
    Public Const TaxAmount As String = "TaxAmount"
    Public Const Payment As String = "Payment"
    Public Const Tips As String = "Tips"
    Public Const AllVoids As String = "AllVoids"
    Public Const Training As String = "Training"
    Public Const ItemVoid As String = "ItemVoid"
    Public Const Other As String = "Other"
    Public Const Rounding As String = "Rounding"
    Public Const OrderTotalVariance As String = "OrderTotalVariance"
    'Sphere POS, LiveLink-Specific Convert List for incoming data
    Public Const VatTaxReduction As String = "VatTaxReduction"
    Public Const CalcVatTaxReduction As String = "CalcVatTaxReduction"
    Public Const GiftCardFailedActivationRefund As String = "GiftCardFailedActivationRefund"
End Class

''' <summary>
''' Values equal their member names, so the text written to SubTypeDescription matches the
''' constant's name exactly.
''' </summary>
Public Class SalesControlSubTypeDescription
    Public Const TimeStamp As String = "TimeStamp"
    Public Const PreDiscountedOrderTotal As String = "PreDiscountedOrderTotal"
    Public Const GrossOrderTotal As String = "GrossOrderTotal"
    Public Const OverringPerformedIndicator As String = "OverringPerformedIndicator"
    Public Const CreditCardKey As String = "CreditCardKey"
    Public Const FixedVoucherKey As String = "FixedVoucherKey"
    Public Const OpenVoucherKey As String = "OpenVoucherKey"
    Public Const VoucherExcess As String = "VoucherExcess"
    Public Const RefundedOrderIndicator As String = "RefundedOrderIndicator"
    Public Const LoyaltyCard As String = "LoyaltyCard"
    Public Const ShiftClose As String = "ShiftClose"
    Public Const RegisterType As String = "RegisterType"
    Public Const GiftCertificateSold As String = "GiftCertificateSold"
    Public Const GiftCertificateRedeemed As String = "GiftCertificateRedeemed"
    Public Const PromoGiftCertificateSold As String = "PromoGiftCertificateSold"
    Public Const SoldOrderWaste As String = "SoldOrderWaste"
    Public Const UnSoldOrderWaste As String = "UnSoldOrderWaste"
    Public Const EFTTenderKey As String = "EFTTenderKey"
    Public Const MiscellaneousIncome As String = "MiscellaneousIncome"
    Public Const PaidOut As String = "PaidOut"
    Public Const PaidIn As String = "PaidIn"
    Public Const DrawerPull As String = "DrawerPull"
    Public Const DeletionBefore As String = "DeletionBefore"
    Public Const DeletionAfter As String = "DeletionAfter"
    Public Const OrderClosedIndicator As String = "OrderClosedIndicator"
    'Sphere POS, LiveLink-Specific Convert List for incoming data
    Public Const StartOfBusiness As String = "StartOfBusiness"
    Public Const EndOfBusiness As String = "EndOfBusiness"
    Public Const Cancelled As String = "Cancelled"
    'Sphere POS Fuel LiveLink
    Public Const DrawerLoan As String = "DrawerLoan"
    Public Const TillBalance As String = "TillBalance"
    Public Const CashierOpen As String = "CashierOpen"
    Public Const CashierClose As String = "CashierClose"
    Public Const CashierOn As String = "CashierOn"
    Public Const CashierOff As String = "CashierOff"
    Public Const Reduction As String = "Reduction"
    Public Const OpeningReading As String = "OpeningReading"
    Public Const ClosingReading As String = "ClosingReading"
    Public Const ForeverOpeningReading As String = "ForeverOpeningReading"
    Public Const ForeverClosingReading As String = "ForeverClosingReading"
End Class

''' <summary>
''' Readable service sub-type names; each value equals its member name.
''' </summary>
Public Class SalesServiceSubTypeDescription
    Public Const Ticket As String = "Ticket"
    Public Const FirstItem As String = "FirstItem"
    Public Const OrderTotal As String = "OrderTotal"
    Public Const AmountTender As String = "AmountTender"
    Public Const DrawerClose As String = "DrawerClose"
    Public Const AssemblyBump As String = "AssemblyBump"
    Public Const ServedOrder As String = "ServedOrder"
    Public Const Dispatch As String = "Dispatch"
    Public Const Delivery As String = "Delivery"
    Public Const Miscellaneous As String = "Miscellaneous"
    Public Const StoredOrder As String = "StoredOrder"
    Public Const RecalledOrder As String = "RecalledOrder"
    Public Const ParkedOrder As String = "ParkedOrder"
    Public Const OverringOrder As String = "OverringOrder"
    'Sphere POS, LiveLink-Specific additions and modifications to the Convert List for incoming data
    Public Const OrderAssigned As String = "OrderAssigned"
    Public Const HeldOrder As String = "HeldOrder"
End Class

Public Class TimeSubTypeDescription
    Public Const ShiftStart As String = "ShiftStart"
    Public Const BreakStart As String = "BreakStart"
    Public Const BreakEnd As String = "BreakEnd"
    Public Const ShiftEnd As String = "ShiftEnd"
End Class

''' <summary>
''' One tbSalesMain row. Fields are public and start at zero, empty text or the default Date, so any
''' field a subclass or caller leaves unset is inserted with that default.
''' </summary>
Public MustInherit Class [SalesRecord]
    Public TransactionID As Long = 0
    Public POSTransactionID As Long = 0
    Public RecordSubType As String = ""
    ''' <summary>
    ''' EntityId, RegisterId, ClerkId and PollCount are Single, which holds whole numbers exactly
    ''' only up to 16,777,216.
    ''' </summary>
    Public EntityId As Single = 0.0
    Public RegisterId As Single = 0.0
    Public PollDate As Date = New Date
    Public PollCount As Single = 0.0
    Public PollAmount As Decimal = 0D
    Public ClerkId As Single = 0.0
    Public ClerkName As String = ""
    Public CustomerId As String = ""
    ''' <summary>
    ''' Synced starts at 100 rather than zero, and that value is inserted unless it is changed
    ''' before Import.
    ''' </summary>
    Public Synced As Integer = 100
    Public PluCodeId As Integer = 0
    Public PluCode As String = ""
    Public SequenceNo As Integer = 0
    Public Flag As Integer = 0
    Public ApplyTax As Integer = 0
    ''' <summary>
    ''' Import does not send DateAdded; the row's DateAdded column is filled by the server's
    ''' getdate() at insert time.
    ''' </summary>
    Public DateAdded As Date = New DateTime

    ''' <summary>
    ''' Free text for the readable sub-type name, such as a value from the *SubTypeDescription
    ''' classes.
    ''' </summary>
    Public SubTypeDescription As String = ""

    ' Abstract property - so that this abstract class doesn't need a RecordType tied into a specific POS Record
    Public MustOverride ReadOnly Property RecordType() As String

    ' Currently used by WinClient
    Public Const DateTimeMinValue As Date = #1/1/0001#

    ''' <summary>
    ''' Inserts exactly one row per call with no check for an existing row, so calling it twice for
    ''' the same record writes two rows. The connection must already be open, since ExecuteNonQuery
    ''' raises InvalidOperationException on a closed one. The caller keeps ownership of the
    ''' connection; only the command is disposed here.
    ''' </summary>
    Public Sub Import(ByVal Connection As SqlConnection)
        ' All values travel as named parameters, so quotes or other characters in ClerkName,
        ' CustomerId or PluCode go in as data rather than as SQL text.
        Using Command As New SqlCommand("INSERT INTO [tbSalesMain] " & _
              "(RecordType, TransactionID, RecordSubType, EntityID, RegisterID, PollDate, PollCount, " & _
              "PollAmount, ClerkID, ClerkName, CustomerID, Synced, PluCodeID, PluCode, SequenceNO, " & _
              "Flag, ApplyTax, DateAdded, SubTypeDescription, POSTransactionID) VALUES " & _
              "(@RecordType, @TransactionID, @RecordSubType, @EntityID, @RegisterID, @PollDate, @PollCount, " & _
              "@PollAmount, @ClerkID, @ClerkName, @CustomerID, @Synced, @PluCodeID, @PluCode, @SequenceNo, " & _
              "@Flag, @ApplyTax, getdate(), @SubTypeDescription, @POSTransactionID)", Connection)
        ' RecordType is read through the subclass override, so each derived record decides the
        ' code stored in the RecordType column.
        Command.Parameters.Add("@RecordType", CObj(RecordType))
        Command.Parameters.Add("@TransactionID", CObj(TransactionID))
        Command.Parameters.Add("@RecordSubType", CObj(RecordSubType))
        ' Add(name, value) lets SqlClient infer the SQL type from the boxed value, so the Single
        ' IDs go as real values and PollAmount goes as decimal.
        Command.Parameters.Add("@EntityID", CObj(EntityId))
        Command.Parameters.Add("@RegisterID", CObj(RegisterId))
        ' PollDate is sent as text, not as a date. "MMM" takes the month abbreviation from the
        ' invariant culture and the seconds are the finest part kept.
        Command.Parameters.Add("@PollDate", CObj(PollDate.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)))
        Command.Parameters.Add("@PollCount", CObj(PollCount))
        Command.Parameters.Add("@PollAmount", CObj(PollAmount))
        Command.Parameters.Add("@ClerkID", CObj(ClerkId))
        Command.Parameters.Add("@ClerkName", CObj(ClerkName))
        Command.Parameters.Add("@CustomerID", CObj(CustomerId))
        Command.Parameters.Add("@Synced", CObj(Synced))
        Command.Parameters.Add("@PluCodeID", CObj(PluCodeId))
        Command.Parameters.Add("@PluCode", CObj(PluCode))
        Command.Parameters.Add("@SequenceNo", CObj(SequenceNo))
        Command.Parameters.Add("@Flag", CObj(Flag))
        Command.Parameters.Add("@ApplyTax", CObj(ApplyTax))
        Command.Parameters.Add("@SubTypeDescription", CObj(SubTypeDescription))
        Command.Parameters.Add("@POSTransactionID", CObj(POSTransactionID))
        ' Any SqlException from the insert, such as a constraint or conversion failure, propagates
        ' to the caller; the Using block still disposes the command.
        Command.ExecuteNonQuery()
        End Using
    End Sub
End Class
