' These methods turn the Aloha tables for the current check into sales records through InsertRow.
' The tables are tenders (GNDTNDR), voids (GNDVOID), items (GNDITEM), line promos and comps
' (GNDLINEPRO, GNDLINECMP) and the PRO and CMP name lists. InsertTender, InsertVoids and
' InsertItem each filter their table by the shared fields CurrentDOB and CurrentCheck, so those
' fields must be set before any of them runs. The helpers GetPLUCodeID, GetPollCount and
' GetComboId work out record IDs, quantities and combo membership from an item row. Exceptions are
' logged through LogEvent and never rethrown, so a bad row ends only the method that was
' processing it.
Imports System.Text
Imports Brinofen.POS.Aloha.Configuration
Imports Brinofen.POS.Common
Imports RENVATEC.Utilities
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.Services.LiveLink.Client.Interop
Imports Brinofen.LiveLink.Interface
Imports Brinofen.LiveLink.Interface.Impl


Partial Public Class AlohaV2

#Region "Variables"

#End Region

#Region "Insert Record Methords"
    ''' <summary>
    ''' Writes one record per tender row of the current check, and adds extra tip and deposit
    ''' records for main tenders. Promo and comp tenders are dropped here when they are recorded at
    ''' item level.
    ''' </summary>
    Private Sub InsertTender()
        Try
            Dim Coin As String = String.Empty
            Dim TenderRows() As DataRow
            Dim TenderRow As DataRow

            ' Code1 stays "F" for every tender record; only Code2 and Code3 change with the tender
            ' type.
            Dim Code1 As Object = "F" 'CodeTypeID
            Dim Code2 As Object = "P" 'SalesTypeID
            Dim Code3 As String = "Payment" 'SalesItemID
            Dim IsCategory As Integer = 0
            Dim Qty As Integer, Amount As Double = 0D
            Dim Description As String = String.Empty
            Dim TypeID As Long = 0
            Dim depositID As String

            ' CurrentType 0 gives a positive quantity and any other value gives -1. The same sign
            ' carries into the tip and deposit records; the amounts themselves are passed
            ' unchanged.
            If CurrentType = 0 Then
                Qty = 1
            Else
                Qty = -1
            End If

            Dim Filter As StringBuilder = New StringBuilder(256)
            ' DATE is compared as a quoted string and CHECK as a number. For example, DOB 20240105
            ' and check 42 give "DATE = '20240105' AND CHECK = 42".
            Filter.AppendFormat("DATE = '{0}' AND CHECK = {1}", CurrentDOB, CurrentCheck)
            ' The exclusion is added only for a configured positive type ID; zero or a negative
            ' value keeps every tender type.
            If LiveLinkConfiguration.AlohaExcludeTenderTypeID > 0 Then
                Filter.AppendFormat(" AND TYPE <> {0}", LiveLinkConfiguration.AlohaExcludeTenderTypeID)
            End If

            TenderRows = GNDTNDR.Tables("GNDTNDR").Select(String.Format(Filter.ToString))
            If Not IsNothing(TenderRows) Then
                For Each TenderRow In TenderRows
                    Amount = CType(EvalNull(TenderRow("AMOUNT"), "0").ToString.Trim, Double)
                    ' These values are reset on each pass so a previous row's promo or comp name
                    ' can't leak into the next row. Types not listed below (4, 5 and others) are
                    ' written as "P"/"Payment" described as "Cash".
                    Code2 = "P" 'SalesTypeID
                    Code3 = "Payment" 'SalesItemID
                    Description = "Cash"
                    TypeID = 0

                    depositID = EvalNull(TenderRow.Item("ID"))
                    Select Case EvalNull(TenderRow.Item("TYPE"))
                        ' Type 1 - main payment tender. The ID and type 1 records will have correspond each other
                        ' Type 2 - promotional tender, will have 2 records an with ID 1000, and ID 1001
                        ' Type 3 - compliments tender, will have 2 record with ID 10001000, and ID 10011000
                        ' Type 4 - prepaid cards tender
                        ' Type 5 - charge accounts
                        ' Type 10 - gratuity tenders. The tip info is stored on ID_X1000 record
                        Case "1"
                            Code2 = "P" 'SalesTypeID
                            Code3 = "Payment" 'SalesItemID

                            ' A CASH flag of "Y" forces the description "Cash"; other main tenders
                            ' use their NAME1 text.
                            If EvalNull(TenderRow.Item("CASH")) = "Y" Then
                                Description = "Cash"
                            Else
                                Description = EvalNull(TenderRow.Item("NAME1"))
                            End If

                            ' A non-zero TIP value becomes its own Tips/Tips record, written
                            ' before the payment record for the same row.
                            Dim tips As Double = CType(EvalNull(TenderRow.Item("TIP"), "0").ToString.Trim, Double)
                            If tips <> 0 Then
                                InsertRow(EnumUtils(Of BusinessObjects.LiveLink.SalesRecordType).GetClassName(BusinessObjects.LiveLink.SalesRecordType.Tips), _
                                          EnumUtils(Of FinancialRecordSubType).GetClassName(FinancialRecordSubType.Tips), _
                                          EnumUtils(Of FinancialRecordSubType).GetClassName(FinancialRecordSubType.Tips), _
                                          CurrentCheck, CurrentTransactionTime, Qty, tips, CurrentEmployee, CurrentEmployeeName, _
                                          Description, TypeID, CurrentRegisterID, CurrentApplyTax, 0, CurrentDOB, 0, 0, CurrentTransactionVersion)
                            End If

                            ' A non-zero NR value is written as a Deposits record under the Tips
                            ' record type, alongside the payment.
                            Dim DEP As Double = CType(EvalNull(TenderRow.Item("NR"), "0").ToString.Trim, Double)
                            If DEP <> 0 Then
                                InsertRow(EnumUtils(Of BusinessObjects.LiveLink.SalesRecordType).GetClassName(BusinessObjects.LiveLink.SalesRecordType.Tips), _
                                          EnumUtils(Of FinancialRecordSubType).GetClassName(FinancialRecordSubType.Deposits), _
                                          EnumUtils(Of FinancialRecordSubType).GetClassName(FinancialRecordSubType.Deposits), _
                                          CurrentCheck, CurrentTransactionTime, Qty, DEP, CurrentEmployee, CurrentEmployeeName, _
                                          Description, TypeID, CurrentRegisterID, CurrentApplyTax, 0, CurrentDOB, 0, 0, CurrentTransactionVersion)
                            End If
                        Case "2" 'Promotional
                            ' in NG for Promotions we never reporst the value of the promotion with negetive sign.
                            ' That is up to data analysis team to set the value to either Revenue or Promotion. If it is
                            ' revenue then the value is should be with negetive sign
                            If LiveLinkConfiguration.AlohaItemLevelPromoComp OrElse LiveLinkConfiguration.AlohaBlockPromos OrElse ShouldTenderPromoItemsBeRecordedOnItemLevel(depositID, 2) Then Continue For

                            Code2 = "Free"
                            Code3 = "Free"
                            Try

                                ' TYPEID links the tender to the PRO table. When no match is
                                ' found, Description stays "Cash" and TypeID stays 0, but the
                                ' record is still written.
                                Dim tenderTypeID As Integer = CInt(EvalNull(TenderRow.Item("TYPEID"), "0"))

                                Dim PROWres() As DataRow = PRO.Tables("PRO").Select(String.Format("ID = {0}", tenderTypeID))
                                If PROWres IsNot Nothing AndAlso PROWres.Length > 0 Then
                                    Description = EvalNull(PROWres(0).Item("NAME"))
                                    TypeID = CLng(EvalNull(PROWres(0).Item("ID"), "0"))
                                Else
                                    ' A missing PRO entry is logged but does not stop the row; the
                                    ' "Free" record is still inserted below.
                                    LogEvent(EventLogEntryType.Error, "Insert Tender (promo) Error: No matching records in PRO.DBF for ID={0}", tenderTypeID)
                                End If
                            Catch ex As Exception
                                LogEvent(EventLogEntryType.Error, "Insert Tender (promo) Exception: {0}", ex.ToString)
                            End Try
                        Case "3" 'Compliments
                            ' Unlike promos, comps are not suppressed by AlohaBlockPromos; only
                            ' the item-level setting and the per-deposit check skip them.
                            If LiveLinkConfiguration.AlohaItemLevelPromoComp OrElse ShouldTenderPromoItemsBeRecordedOnItemLevel(depositID, 3) Then Continue For

                            Code2 = "C"
                            Code3 = "Compliments"

                            Try
                                Dim tenderTypeID As Integer = CInt(EvalNull(TenderRow.Item("TYPEID"), "0"))
                                ' Same lookup as for promos, but against the CMP table; a lookup
                                ' failure leaves the defaults "Cash" and 0.
                                Dim CMPres() As DataRow = CMP.Tables("CMP").Select(String.Format("ID = {0}", tenderTypeID))
                                If CMPres IsNot Nothing AndAlso CMPres.Length > 0 Then
                                    Description = EvalNull(CMPres(0).Item("NAME"))
                                    TypeID = CLng(EvalNull(CMPres(0).Item("ID"), "0"))
                                Else
                                    LogEvent(EventLogEntryType.Error, "Insert Tender (compliments) Error: No matching records in CMP.DBF for ID={0}", tenderTypeID)
                                End If
                            Catch ex As Exception
                                LogEvent(EventLogEntryType.Error, "Insert Tender (compliments) Exception: {0}", ex.ToString)
                            End Try
                        Case "10" 'Tips
                            ' Gratuity tenders (type 10) are coded "G"/"Tips" and keep the
                            ' tender's NAME1 as description.
                            Code2 = "G"
                            Code3 = "Tips"
                            Description = EvalNull(TenderRow.Item("NAME1"))
                        Case "11" ' PaymentSplits 
                            Code2 = "PaymentSplits"
                            Code3 = "PaymentSplits"
                            Description = String.Empty
                        Case "12" 'Tax exempt
                            Code2 = "TaxExempt"
                            Code3 = "TaxExempt"
                            Description = String.Empty
                    End Select

                    ' Each row that was not skipped yields exactly one record, with the AMOUNT
                    ' column as its value and Qty carrying the sign.
                    InsertRow(Code1, Code2, Code3, CurrentCheck, CurrentTransactionTime, Qty, Amount, CurrentEmployee, CurrentEmployeeName, _
                              Description, TypeID, CurrentRegisterID, CurrentApplyTax, 0, CurrentDOB, 0, 0, CurrentTransactionVersion)
                Next
            End If

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Insert Tender Exception: {0}", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Records every void on the current check as an ItemVoid record. Each void is followed by item
    ''' records for the GNDITEM rows that share its ENTRYID. With ExistingHeaderRecord False, it
    ''' first builds a header so the voids have one to attach to.
    ''' </summary>
    Private Sub InsertVoids(Optional ByVal ExistingHeaderRecord As Boolean = True)
        Dim EmployeeId As Integer
        Dim ManagerId As String
        Dim ItemId As Integer
        Dim VoidReason As String

        Dim Qty As Double = 1
        Dim Amount As Double

        Try
            Dim VoidRows() As DataRow
            Dim VoidRow As DataRow

            Dim ItemRows() As DataRow
            Dim ItemRow As DataRow

            Dim SalesMainId As Integer

            ' Same DATE/CHECK filter as the tenders; ENTRYID is not used here, so all voids of the
            ' check are returned.
            VoidRows = GNDVOID.Tables("GNDVOID").Select(String.Format("DATE = '{0}' AND CHECK = {1}", CurrentDOB, CurrentCheck))
            If VoidRows IsNot Nothing AndAlso VoidRows.Length > 0 Then

                ' create a 'virtual' header record, if the order never had one.
                ' in NG, all orders require at least an empty header record in the
                ' GND.DBF table.
                If ExistingHeaderRecord = False Then
                    ' force this void to occur for a void from sales
                    CurrentRegisterID = 0
                    ' These assignments change the shared current-check state, and it stays
                    ' changed after this method returns. Any later insert for the same check sees
                    ' register 0, type 0 and the first void's employee.
                    CurrentType = 0 ' void would be from a sales check.

                    ' The first void row supplies the employee, name and time for the made-up
                    ' header; later void rows do not change them.
                    CurrentEmployee = CInt(EvalNull(VoidRows(0)("EMPLOYEE"), "0"))

                    ' lookup employee name
                    CurrentEmployeeName = GetEmployeeName(CurrentEmployee)

                    ' get the transaction time
                    CurrentTransactionTime = GetTransactionTime(VoidRows(0))
                    ' insert Header record
                    InsertHeader(EnumUtils(Of HeaderRecordSubType).GetClassName(HeaderRecordSubType.Guest))
                End If

                ' Each void row's own employee and manager are kept in locals, separate from
                ' CurrentEmployee, which only the header uses.
                For Each VoidRow In VoidRows
                    ' NOTE: Z-Report stats aparently show employee's that perform voids
                    EmployeeId = CInt(EvalNull(VoidRow.Item("EMPLOYEE"), "0"))

                    ' NOTE: Z-Report stats aparently show manager's that perform reasons for voids
                    ManagerId = EvalNull(VoidRow.Item("MANAGER"), "0")
                    ItemId = CInt(EvalNull(VoidRow.Item("ITEM"), "0"))
                    VoidReason = EvalNull(VoidRow.Item("REASON"))
                    Amount = CType(EvalNull(VoidRow.Item("PRICE"), "0"), Double)

                    ' The arguments are positional. ManagerId goes where other calls pass the
                    ' employee name, VoidReason where they pass the description, and ItemId where
                    ' they pass the type ID.
                    InsertRow("F", "V", "ItemVoid", CurrentCheck, CurrentTransactionTime, 1, Amount, EmployeeId, ManagerId, VoidReason, ItemId, CurrentRegisterID, CurrentApplyTax,
                              0, CurrentDOB, 0, 0, CurrentTransactionVersion)

                    ' GNDITEM keys its date on DOB rather than DATE; ENTRYID ties the item lines
                    ' to the voided entry.
                    ItemRows = GNDITEM.Tables("GNDITEM").Select(String.Format("DOB = '{0}' AND CHECK = {1} AND ENTRYID = {2}", CurrentDOB, CurrentCheck, EvalNull(VoidRow.Item("ENTRYID"), "0")))
                    For Each ItemRow In ItemRows

                        Qty = GetPollCount(ItemRow)
                        Amount = CType(EvalNull(ItemRow.Item("DISCPRIC"), "0"), Double)

                        ' The void REASON serves as both sub codes, and these item records carry
                        ' the check's CurrentEmployee rather than the employee who performed the
                        ' void.
                        InsertRow(EnumUtils(Of BusinessObjects.LiveLink.SalesRecordType).GetClassName(BusinessObjects.LiveLink.SalesRecordType.Item), EvalNull(VoidRow.Item("REASON")), EvalNull(VoidRow.Item("REASON")), CurrentCheck, CurrentTransactionTime,
                                  Qty, Amount, CurrentEmployee, CurrentEmployeeName, GetPLUCodeForSalesItem(ItemRow), GetPLUCodeID(ItemRow), CurrentRegisterID, CurrentApplyTax, 0, CurrentDOB,
                                  0, 0, CurrentTransactionVersion)
                    Next
                Next
            End If

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Insert Voids Exception: {0}", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a readable code from LONGNAME. When concatenation is enabled and MODCODE is above 1,
    ''' the modifier description is put in front. For example, LONGNAME "Burger" with a modifier
    ''' described as "Extra" gives "Extra Burger".
    ''' </summary>
    Private Function GetPLUCode(ByVal itemRow As DataRow) As String
        Dim pluCode As String = EvalNull(itemRow("LONGNAME"))

        If LiveLinkConfiguration.AlohaPLUCodeConcatenateWithModCode Then

            Dim modCode As Integer = CInt(EvalNull(itemRow.Item("MODCODE"), "0"))
            If modCode > 1 Then
                Dim modCodeDesc As String = GetModCodeDescription(modCode)

                ' If the modifier has no description, the plain LONGNAME is kept instead of
                ' producing a leading space.
                If Not String.IsNullOrEmpty(modCodeDesc) Then
                    pluCode = modCodeDesc & " " & pluCode
                End If
            End If
        End If

        Return pluCode
    End Function

    ''' <summary>
    ''' The sales code written for items is only the ITEM field as text, "0" when it is null.
    ''' </summary>
    Private Function GetPLUCodeForSalesItem(ByVal itemRow As DataRow) As String
        Return GetItemIdFieldValue(itemRow)
    End Function

    Private Function GetItemIdFieldValue(ByVal itemRow As DataRow) As String
        Return EvalNull(itemRow("ITEM"), "0")
    End Function

    ''' <summary>
    ''' Gives each modifier and item pair its own numeric ID by placing the modifier code above the
    ''' item number. For example, item 1234 with MODCODE 3 becomes 3 * 10000000 + 1234 = 30001234.
    ''' </summary>
    Private Function GetPLUCodeID(ByVal itemRow As DataRow) As Integer
        Dim itemId As Integer = CInt(GetItemIdFieldValue(itemRow))

        If LiveLinkConfiguration.AlohaPLUCodeConcatenateWithModCode Then

            Dim modCode As Integer = CInt(EvalNull(itemRow.Item("MODCODE"), "0"))

            ' Codes 0 and 1 leave the ID unchanged, so plain items keep their raw ITEM number. The
            ' Integer arithmetic raises OverflowException once the result exceeds Integer range,
            ' starting from MODCODE 215.
            If modCode > 1 Then
                itemId = (modCode * 10000000) + itemId
            End If
        End If

        Return itemId
    End Function

    ''' <summary>
    ''' Gives the depletion quantity of an item row: QUANTITY, or 0 when it can't be read. MODCODE 2
    ''' replaces it with the configured AlohaModCodeDepletionValue, whatever the row held.
    ''' </summary>
    Private Function GetPollCount(ByVal itemRow As DataRow) As Double
        Dim quantity As Double = MxDataUtility.TryGetValueFromRow(itemRow, "QUANTITY", 0.00R)

        If CInt(EvalNull(itemRow.Item("MODCODE"), "0")) = 2 Then
            ' the item was a 'No' modifier code. the amount depleted
            ' uses the configured depletion value, regardles of the item price
            quantity = LiveLinkConfiguration.AlohaModCodeDepletionValue
        End If

        Return quantity
    End Function

    ''' <summary>
    ''' Writes one item record, plus a NonSales record for non-revenue lines, plus one record per
    ''' qualifying line promo and comp. Entries that appear in GNDVOID are left to InsertVoids.
    ''' Parent may be replaced by ComboParentId when the item belongs to the current combo.
    ''' </summary>
    Private Sub InsertItem(ByVal ItemRow As DataRow, ByVal Parent As Integer, ByVal ComboParentId As Integer, ByVal currentComboId As Long, ByRef SalesMainId As Integer)
        Try
            Dim VOIDWres() As DataRow
            Dim SalesId As Long
            Dim Taxid As Integer
            Dim Qty As Double
            Dim Amount As Double
            Dim Tax As String
            Dim SalesType As Boolean
            Dim Prefix As String
            Dim ProRow As DataRow
            Dim CmpRow As DataRow

            Dim ProCode As String
            Dim ItemTaxAmount As Decimal
            Dim itemID As Integer
            Dim newItemAmount As Decimal
            Dim quickServeItemDiscount As Decimal
            Dim salesAmountDiscount As Decimal
            Dim RemoveDiscountInItem As Boolean

            'These are temp to remember them outside same tran.
            Dim SalesLineId As Long
            ' LineRecordId holds the promo or comp line ID, which the item-level checks below
            ' receive together with the ENTRYID.
            Dim LineRecordId As Long

            ' ENTRYID is the key that joins this item to its voids, line promos and line comps.
            SalesId = EvalNull(ItemRow("ENTRYID"), "0")
            Taxid = EvalNull(ItemRow("TAXID"), "0")
            ' TYPE "1" marks the line for the negative-quantity path below.
            SalesType = (EvalNull(ItemRow("TYPE"), "0") = 1)
            ItemTaxAmount = EvalNull(ItemRow("INCLTAX"), "0")
            Tax = GetTaxDescription(Taxid)
            ' Modifier lines (PARENTMOD > 0) use prefix "IM"; standalone items use "I".
            Prefix = IIf(EvalNull(ItemRow("PARENTMOD"), "0") > 0, "IM", "I")

            VOIDWres = GNDVOID.Tables("GNDVOID").Select(String.Format("DATE = '{0}' AND CHECK = {1} AND ENTRYID = {2}", _
                                                                      CurrentDOB, CurrentCheck, EvalNull(ItemRow.Item("ENTRYID"), "0")))
            ' A voided entry writes nothing here, neither the item nor its promos or comps, so it
            ' is not counted twice with InsertVoids.
            If VOIDWres IsNot Nothing AndAlso VOIDWres.Length > 0 Then
                Return
            Else

                'Using record count instead of Quantity when record count is an indication of count (fast food system)

                Qty = GetPollCount(ItemRow)

                ' Amount starts as the discounted price. It is replaced by the full PRICE only in
                ' the a la carte case below.
                Amount = EvalNull(ItemRow("DISCPRIC"), "0")
                RemoveDiscountInItem = False


                If SalesType Then
                    'For the voids we are going to need the parent mod and quantety negetive
                    'Changed for fast food system
                    Qty = If(LiveLinkConfiguration.AlohaSetRefundedInventoryUsageToZero, 0, -1)
                    RemoveDiscountInItem = False
                Else
                    'For the New voids (called well this could be an item level discount) 
                    'we are not going to use origonal price. so the discount should be taken off. becuase 
                    'bussiness may want to report it and have up to us to proove it for them.

                    If EvalNull(ItemRow("REVITEM"), "N") = "Y" OrElse EvalNull(ItemRow("TYPE"), "0") = "2" Then
                        RemoveDiscountInItem = True
                    Else
                        RemoveDiscountInItem = False
                    End If
                End If

                Dim currComboId As Long
                If Parent = 0 Then
                    currComboId = GetComboId(ItemRow)
                    ' An item with no explicit parent joins the combo parent only when its own
                    ' combo ID is non-zero and matches currentComboId.
                    If ComboParentId > 0 AndAlso currComboId > 0 AndAlso currComboId = currentComboId Then
                        Parent = ComboParentId
                    End If
                End If

                ' Negative parents are clamped to 0 before being written.
                If Parent < 0 Then
                    Parent = 0
                End If

                itemID = GetPLUCodeID(ItemRow)

                quickServeItemDiscount = Decimal.Parse(EvalNull(ItemRow("DISCPRIC"), "0"))
                newItemAmount = Decimal.Parse(EvalNull(ItemRow("PRICE"), "0"))

                ' The discount is full price minus discounted price. For example, PRICE 5.00 and
                ' DISCPRIC 4.00 give a discount of 1.00.
                salesAmountDiscount = newItemAmount - quickServeItemDiscount

                Dim isAlaCarteItem As Boolean

                ' An item with no QCID and no GCPID is treated as a la carte.
                isAlaCarteItem = (GetComboId(ItemRow) = 0)

                If Not LiveLinkConfiguration.AlohaCaptureDiscountedPriceForAlaCarteItem Then
                    ' For a discounted a la carte item, the included tax is scaled up to the full
                    ' price. For example, INCLTAX 0.40 * 5.00 / 4.00 = 0.50. The amount becomes
                    ' 5.00 and the discount 0. The non-zero DISCPRIC check also keeps this
                    ' division from dividing by zero.
                    If isAlaCarteItem AndAlso salesAmountDiscount <> 0D AndAlso quickServeItemDiscount <> 0D Then
                        ItemTaxAmount = (ItemTaxAmount * newItemAmount) / quickServeItemDiscount
                        ItemTaxAmount = Math.Round(ItemTaxAmount, 2, MidpointRounding.AwayFromZero)

                        Amount = newItemAmount
                        salesAmountDiscount = 0D
                    End If
                End If
                InsertRow(Prefix, IIf(RemoveDiscountInItem, "NonSalesItem", String.Empty), IIf(RemoveDiscountInItem, "NonSalesItem", String.Empty), CurrentCheck, CurrentTransactionTime,
                          Qty, Amount, CurrentEmployee, CurrentEmployeeName, GetPLUCodeForSalesItem(ItemRow), itemID, CurrentRegisterID, IIf(RemoveDiscountInItem, 0, Taxid), Parent, 0, CurrentDOB,
                          CType(ItemTaxAmount, Double), CType(salesAmountDiscount, Double), CurrentTransactionVersion, Tax, SalesMainId)
                If RemoveDiscountInItem Then
                    ' This second record keeps the same quantity and amount but uses the
                    ' LONGNAME-based code from GetPLUCode.
                    InsertRow("F", "NonSales", "NonSales", CurrentCheck, CurrentTransactionTime, Qty, Amount, CurrentEmployee, CurrentEmployeeName, GetPLUCode(ItemRow), itemID,
                              CurrentRegisterID, 0, 0, 0, CurrentDOB, 0, 0, CurrentTransactionVersion, String.Empty, SalesLineId)
                End If

                ' Only GNDLINEPRO rows of TYPE 2 for this entry are treated as promos here.
                Dim ProWres() As DataRow = GNDLINEPRO.Tables("GNDLINEPRO").Select(String.Format("ENTRYID = {0} AND TYPE = {1}", SalesId, 2))
                For Each ProRow In ProWres
                    ProCode = EvalNull(ProRow.Item("NAME"))
                    itemID = EvalNull(ProRow.Item("TYPEID"), "0")
                    Qty = 1
                    Amount = Val(EvalNull(ProRow.Item("AMT"), "0"))
                    LineRecordId = EvalNull(ProRow.Item("ID"), "0")

                    ' A promo record needs a non-zero amount and unblocked promos, and this line
                    ' must be chosen for item-level recording. SalesMainId is passed in the parent
                    ' position.
                    If Amount <> 0 AndAlso LiveLinkConfiguration.AlohaBlockPromos = False AndAlso ShouldPromoItemBeRecordedOnItemLevel(LineRecordId, SalesId) Then
                        InsertRow("F", "Free", "Free", CurrentCheck, CurrentTransactionTime, Qty, Amount, CurrentEmployee, CurrentEmployeeName, ProCode, itemID, CurrentRegisterID, Taxid, SalesMainId, 0, CurrentDOB,
                                  0, 0, CurrentTransactionVersion, String.Empty, SalesLineId)
                    End If
                Next

                ' Every GNDLINECMP row for the entry is considered, with no type filter and no
                ' AlohaBlockPromos check.
                Dim CmpWres() As DataRow = GNDLINECMP.Tables("GNDLINECMP").Select(String.Format("ENTRYID = {0}", SalesId))
                For Each CmpRow In CmpWres
                    ProCode = EvalNull(CmpRow.Item("NAME"))
                    itemID = EvalNull(CmpRow.Item("TYPEID"), "0")
                    Qty = 1
                    Amount = Val(EvalNull(CmpRow.Item("AMT"), "0"))
                    LineRecordId = EvalNull(CmpRow.Item("ID"), "0")

                    If Amount <> 0 AndAlso ShouldCompItemBeRecordedOnItemLevel(LineRecordId, SalesId) Then
                        InsertRow("F", "Compliments", "Compliments", CurrentCheck, CurrentTransactionTime, Qty, Amount, CurrentEmployee, CurrentEmployeeName, ProCode, itemID, CurrentRegisterID, Taxid, SalesMainId, 0, CurrentDOB,
                                  0, 0, CurrentTransactionVersion, String.Empty, SalesLineId)
                    End If
                Next

            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Insert Item Exception: {0}", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' QCID takes priority over GCPID; each falls back to 0 when the row can't supply it. A result
    ''' of 0 means the item is in no combo.
    ''' </summary>
    Private Function GetComboId(ByVal itemRow As DataRow) As Long
        Dim currComboId As Long = MxDataUtility.TryGetValueFromRow(itemRow, "QCID", 0L)
        Dim gcItem As Long = MxDataUtility.TryGetValueFromRow(itemRow, "GCPID", 0L)

        If currComboId <> 0 Then
            Return currComboId
        ElseIf gcItem <> 0 Then
            Return gcItem
        End If

        Return 0
    End Function

#End Region

End Class
