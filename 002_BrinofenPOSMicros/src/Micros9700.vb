' Copies closed checks from the MCRSPOS.microsdb tables into tbSalesMain, one row per header,
' item, discount, charge, tender, tax and cover line. Micros9700_CreateStoredProcedures must run
' first, because it installs the three procedures that the other methods run by name.
' Micros9700_ImportData lists the unimported checks closed after the trading date. For each one it
' reads the detail rows with Micros9700_GetCheckDetails, and ProcessCheck and ImportRow insert
' them with Synced set to 100. ImportData then deletes that check's staged rows if any insert
' failed, and sets the staged rows to Synced 0. The SQLEncode overloads turn every value into an
' inline SQL literal.
Imports Brinofen.POS.Common


Public Module Micros9700

    ''' <summary>
    ''' Used only by the Date overload of SQLEncode. MMM writes the current culture's abbreviated
    ''' month name, and "/" and ":" write the current culture's date and time separators, so the
    ''' text the server must parse depends on the culture of the process.
    ''' </summary>
    Private Const SybaseDateFormat As String = "yyyy/MMM/dd HH:mm:ss"

    ''' <summary>
    ''' Three Try blocks each install one procedure, and each block runs even when an earlier one
    ''' failed. The result starts True and turns False only when an Execute call reports failure. An
    ''' exception in a block is caught and dropped without changing the result. Choosing CREATE or
    ''' ALTER makes a repeat call replace the procedure bodies rather than fail on an existing name.
    ''' </summary>
    Public Function Micros9700_CreateStoredProcedures() As Boolean
        Dim SQL As String
        Dim dsTemp As DataSet
        Dim ErrorDescription As String = String.Empty
        Micros9700_CreateStoredProcedures = True

        Try

            'spMicros9700_GetClosedChecks
            SQL = "SELECT * FROM dbo.sysobjects WHERE id = object_id(N'[dbo].[spMicros9700_GetClosedChecks]') AND OBJECTPROPERTY(id, N'IsProcedure') = 1"
            ' The sysobjects query returns one row when a procedure of this name exists, and none
            ' when it does not. Only that row count matters here.
            If RENVATECGeneric_ListAll(SQL, "Objects", dsTemp, ErrorDescription) = True Then
                ' With no row the header is CREATE; otherwise it is ALTER, which replaces the body
                ' of the existing procedure in place. The parameter list and body appended below
                ' are the same either way.
                If dsTemp.Tables("Objects").Rows.Count <= 0 Then
                    'Insert
                    SQL = "CREATE PROCEDURE [dbo].[spMicros9700_GetClosedChecks]" & vbNewLine
                Else
                    'Update
                    SQL = "ALTER PROCEDURE [dbo].[spMicros9700_GetClosedChecks]" & vbNewLine
                End If
            End If
            ' ImportData supplies this as the trading date, written as a quoted string that the
            ' server converts to DateTime.
            SQL &= vbTab & "@CloseDate DateTime" & vbNewLine
            SQL &= "AS" & vbNewLine
            SQL &= "SELECT" & vbNewLine
            SQL &= vbTab & "CheckNumber" & vbNewLine
            SQL &= "FROM" & vbNewLine
            ' The three-part name reads the checks from another database on the same server, while
            ' tbSalesMain on the last line is resolved in the database where the procedure is
            ' created.
            SQL &= vbTab & "MCRSPOS.microsdb.Checks" & vbNewLine
            SQL &= "WHERE" & vbNewLine
            SQL &= vbTab & "Checkclose IS NOT NULL" & vbNewLine
            ' The comparison is strict, so a check closed exactly at @CloseDate is not returned.
            SQL &= "AND" & vbTab & "Checkclose > @CloseDate" & vbNewLine
            ' Checks whose ReopenedToCheckNum or AddedToCheckNum is set are left out; only checks
            ' with both columns NULL are listed.
            SQL &= "AND" & vbTab & "ReopenedToCheckNum IS NULL" & vbNewLine
            SQL &= "AND" & vbTab & "AddedToCheckNum IS NULL" & vbNewLine
            ' Any check number already present in tbSalesMain is skipped, whatever its Synced
            ' value, and this is what stops repeated imports from writing a check twice. NOT IN
            ' matches nothing if the subquery returns a NULL, but ImportRow always writes an
            ' integer TransactionId.
            SQL &= "AND" & vbTab & "CheckNumber NOT IN (SELECT TransactionId FROM tbSalesMain)"
            ErrorDescription = String.Empty
            ' A failure here only clears the overall result; the next two blocks still try to
            ' install their procedures.
            If RENVATECGeneric_Execute(SQL, ErrorDescription) = False Then
                Micros9700_CreateStoredProcedures = False
            End If

        Catch ex As Exception

        End Try


        Try
            'spMicros9700_GetLatestClosedCheck
            dsTemp.Clear()
            ErrorDescription = String.Empty
            SQL = "SELECT * FROM dbo.sysobjects WHERE id = object_id(N'[dbo].[spMicros9700_GetLatestClosedCheck]') AND OBJECTPROPERTY(id, N'IsProcedure') = 1"
            If RENVATECGeneric_ListAll(SQL, "Objects", dsTemp, ErrorDescription) = True Then
                If dsTemp.Tables("Objects").Rows.Count <= 0 Then
                    'Insert
                    SQL = "CREATE PROCEDURE [dbo].[spMicros9700_GetLatestClosedCheck]" & vbNewLine
                Else
                    'Update
                    SQL = "ALTER PROCEDURE [dbo].[spMicros9700_GetLatestClosedCheck]" & vbNewLine
                End If
            End If
            SQL &= "AS" & vbNewLine
            SQL &= "SELECT" & vbNewLine
            ' The query returns exactly one row. When no check has a close time, MAX gives NULL in
            ' that row rather than an empty result.
            SQL &= vbTab & "MAX(CheckClose)" & vbNewLine
            SQL &= "FROM" & vbNewLine
            SQL &= vbTab & "MCRSPOS.microsdb.Checks" & vbNewLine
            SQL &= "WHERE" & vbNewLine
            SQL &= vbTab & "CheckClose IS NOT NULL" & vbNewLine
            ErrorDescription = String.Empty
            If RENVATECGeneric_Execute(SQL, ErrorDescription) = False Then
                Micros9700_CreateStoredProcedures = False
            End If

        Catch ex As Exception

        End Try


        Try
            'spMicros9700_GetCheckDetails
            dsTemp.Clear()
            ErrorDescription = String.Empty
            SQL = "SELECT * FROM dbo.sysobjects WHERE id = object_id(N'[dbo].[spMicros9700_GetCheckDetails]') AND OBJECTPROPERTY(id, N'IsProcedure') = 1"
            If RENVATECGeneric_ListAll(SQL, "Objects", dsTemp, ErrorDescription) = True Then
                If dsTemp.Tables("Objects").Rows.Count <= 0 Then
                    'Insert
                    SQL = "CREATE PROCEDURE [dbo].[spMicros9700_GetCheckDetails]" & vbNewLine
                Else
                    'Update
                    SQL = "ALTER PROCEDURE [dbo].[spMicros9700_GetCheckDetails]" & vbNewLine
                End If
            End If

            ' ImportData passes CheckNumber as quoted text, and each branch compares it with the
            ' check's CheckNumber column.
            SQL &= vbTab & "@CheckNumber varchar(50)" & vbNewLine
            SQL &= "AS" & vbNewLine

            SQL &= "/* GET DISTINCT CHECK NUMBERS */" & vbNewLine
            ' Header branch: one row per matching check, with SubTotal as the amount, a count of
            ' '1', a sequence of '0' and the open time as PollDate. Under UNION ALL the aliases of
            ' this first SELECT name the result columns. Every later branch must keep these 14
            ' columns in the same order with compatible types.
            SQL &= "SELECT  'H' AS RecordType, '' AS RecordSubType, CheckNumber AS TransactionID, '' AS PLUCodeId, '' AS PLUCode, '1' AS PollCount, SubTotal AS PollAmount," & vbNewLine
            ' ClerkId is the employee's ObjectNumber. ProcessCheck converts it with CInt, so it
            ' must be numeric or NULL.
            SQL &= "       (SELECT ObjectNumber FROM MCRSPOS.microsdb.employee AS e WHERE e.EmployeeID = c.employeeID) AS ClerkId," & vbNewLine
            ' ClerkName is first name, a space, then last name. Each part is cast to char(16),
            ' which cuts a 20-letter name to 16 characters and pads a short one, and RTrim then
            ' removes the padding. If either part is NULL the whole name is NULL, and ProcessCheck
            ' replaces it.
            SQL &= "       (SELECT  (                              " & vbNewLine
            SQL &= "	    (SELECT RTrim(cast(t.StringText AS char(16)))" & vbNewLine
            SQL &= "	     FROM          MCRSPOS.microsdb.STRING_TABLE AS t" & vbNewLine
            SQL &= "	     WHERE      t.StringNumberID = e.FirstNameID) + ' ' +" & vbNewLine
            SQL &= "	    (SELECT     RTrim(cast(t.StringText AS char(16)))" & vbNewLine
            SQL &= "	     FROM          MCRSPOS.microsdb.STRING_TABLE AS t" & vbNewLine
            SQL &= "	     WHERE      t.StringNumberID = e.LastNameID ) ) " & vbNewLine
            SQL &= "	     FROM         MCRSPOS.microsdb.EMPLOYEE AS e" & vbNewLine
            SQL &= "	WHERE e.EmployeeID = c.EmployeeID) AS ClerkName," & vbNewLine
            SQL &= "	'0' AS ApplyTax,               " & vbNewLine
            SQL &= "       (SELECT r.ObjectNumber" & vbNewLine
            SQL &= "	FROM MCRSPOS.microsdb.REVENUE_CENTER AS r " & vbNewLine
            SQL &= "	WHERE r.RevCtrID = c.RevCtrID) AS RVCNum," & vbNewLine
            SQL &= "	LastWorkstationID AS RegisterID," & vbNewLine
            SQL &= "	'0' as SequenceNo," & vbNewLine
            SQL &= "	c.CheckOpen as PollDate" & vbNewLine
            SQL &= "" & vbNewLine
            SQL &= " FROM MCRSPOS.microsdb.Checks AS c" & vbNewLine
            SQL &= " WHERE c.checkclose IS NOT NULL AND c.CheckNumber = @CheckNumber" & vbNewLine
            SQL &= "" & vbNewLine
            ' Rows are dropped when the 18th character of status is '1', and also when status is
            ' NULL, because the comparison is then unknown. A status shorter than 18 characters
            ' yields '' and passes. Every branch repeats this test, so an excluded check returns
            ' no rows at all, stays out of tbSalesMain and is listed again on each run.
            SQL &= " AND substring(c.status,18,1) <> '1'" & vbNewLine
            SQL &= "" & vbNewLine
            ' UNION ALL keeps every row of every branch, and no ORDER BY is applied to the
            ' combined result.
            SQL &= " UNION ALL" & vbNewLine
            SQL &= "" & vbNewLine
            SQL &= "/* Items */" & vbNewLine
            ' Item branch: one row per menu item detail line. PLUCodeId is the master item's
            ' ObjectNumber, and the count and amount come from salesCount and total.
            SQL &= "SELECT 'I' AS RecordType, '' AS RecordSubType, m.CheckNumber AS TransactionId, a.ObjectNumber AS PLUCodeId," & vbNewLine
            ' Unlike the clerk name, the item name is cast to char(16) without RTrim, so it
            ' arrives padded to 16 characters and ImportRow stores it as given.
            SQL &= "      (SELECT     cast (StringText AS char(16))" & vbNewLine
            SQL &= "       FROM         MCRSPOS.microsdb.STRING_TABLE" & vbNewLine
            SQL &= "       WHERE     (StringNumberID = n.Name1ID)) AS PLUCode," & vbNewLine
            SQL &= "    salesCount AS PollCount, total AS PollAmount," & vbNewLine
            SQL &= "       (SELECT ObjectNumber FROM MCRSPOS.microsdb.employee AS e WHERE e.EmployeeID = d.employeeID) AS ClerkID," & vbNewLine
            SQL &= "       (SELECT  (                              " & vbNewLine
            SQL &= "	    (SELECT RTrim(cast(t.StringText AS char(16)))" & vbNewLine
            SQL &= "	     FROM          MCRSPOS.microsdb.STRING_TABLE AS t" & vbNewLine
            SQL &= "	     WHERE      t.StringNumberID = e.FirstNameID) + ' ' +" & vbNewLine
            SQL &= "	    (SELECT     RTrim(cast(t.StringText AS char(16)))" & vbNewLine
            SQL &= "	     FROM          MCRSPOS.microsdb.STRING_TABLE AS t" & vbNewLine
            SQL &= "	     WHERE      t.StringNumberID = e.LastNameID ) ) " & vbNewLine
            SQL &= "	     FROM         MCRSPOS.microsdb.EMPLOYEE AS e" & vbNewLine
            SQL &= "	WHERE e.EmployeeID = d.EmployeeID) AS ClerkName," & vbNewLine
            ' With several tax rows on one detail line only a single taxtype is returned. With
            ' none the value is NULL, and ProcessCheck turns that into 0.
            SQL &= "       (SELECT top 1 tax.taxtype" & vbNewLine
            SQL &= "	FROM MCRSPOS.microsdb.tax AS tax" & vbNewLine
            SQL &= "	JOIN MCRSPOS.microsdb.check_detail_tax AS tc ON tax.taxid = tc.taxid" & vbNewLine
            SQL &= "	WHERE tc.checkdetailid = c.checkdetailID) AS ApplyTax, /* put a case round the tax type, to modify to ApplyTax  */" & vbNewLine
            SQL &= "       (SELECT r.ObjectNumber" & vbNewLine
            SQL &= "	FROM MCRSPOS.microsdb.REVENUE_CENTER AS r " & vbNewLine
            SQL &= "	WHERE r.RevCtrID = c.RevCtrID) AS RVCNum," & vbNewLine
            SQL &= "	m.LastWorkstationID AS RegisterID," & vbNewLine
            ' SequenceNo carries CheckDetailId, so each detail line of a check gets its own
            ' number, while header, tax and cover rows all carry '0'.
            SQL &= "	d.CheckDetailId As SequenceNo," & vbNewLine
            ' Detail rows are dated by their posting time, not by the check's open or close time.
            SQL &= "	c.DetailPostingTime as PollDate" & vbNewLine
            SQL &= "" & vbNewLine
            SQL &= " FROM MCRSPOS.microsdb.checks AS m " & vbNewLine
            ' These are inner joins, so a detail line without a menu item definition or master
            ' item is dropped from this branch.
            SQL &= " JOIN MCRSPOS.microsdb.check_detail AS c ON m.CheckID = c.CheckID" & vbNewLine
            SQL &= " JOIN MCRSPOS.microsdb.menu_Item_detail AS d ON c.checkdetailid = d.checkdetailid" & vbNewLine
            SQL &= " JOIN MCRSPOS.microsdb.menu_item_definition AS n ON n.MenuItemDefID = d.MenuItemDefID" & vbNewLine
            SQL &= " JOIN MCRSPOS.microsdb.menu_item_master AS a ON n.MenuItemMasterID = a.MenuItemMasterID" & vbNewLine
            ' A detail row matches this branch when both total and salesCount are zero or more,
            ' and the refund branch below when either is negative. A row where both are NULL
            ' matches neither.
            SQL &= " WHERE (total >= 0 AND salesCount >= 0) AND m.CheckNumber = @CheckNumber" & vbNewLine
            SQL &= " AND substring(m.status,18,1) <> '1'" & vbNewLine
            SQL &= "" & vbNewLine
            SQL &= " UNION ALL" & vbNewLine
            SQL &= "" & vbNewLine
            ' Same columns as the item branch, typed 'F' with an empty subtype, for menu item
            ' lines with a negative total or count.
            SQL &= "SELECT 'F' AS RecordType, '' AS RecordSubType, m.CheckNumber AS TransactionId, a.ObjectNumber AS PLUCodeId," & vbNewLine
            SQL &= "      (SELECT     cast (StringText AS char(16))" & vbNewLine
            SQL &= "       FROM         MCRSPOS.microsdb.STRING_TABLE" & vbNewLine
            SQL &= "       WHERE     (StringNumberID = n.Name1ID)) AS PLUCode," & vbNewLine
            SQL &= "    salesCount AS PollCount, total AS PollAmount," & vbNewLine
            SQL &= "       (SELECT ObjectNumber FROM MCRSPOS.microsdb.employee AS e WHERE e.EmployeeID = d.employeeID) AS ClerkID," & vbNewLine
            SQL &= "       (SELECT  (                              " & vbNewLine
            SQL &= "	    (SELECT RTrim(cast(t.StringText AS char(16)))" & vbNewLine
            SQL &= "	     FROM          MCRSPOS.microsdb.STRING_TABLE AS t" & vbNewLine
            SQL &= "	     WHERE      t.StringNumberID = e.FirstNameID) + ' ' +" & vbNewLine
            SQL &= "	    (SELECT     RTrim(cast(t.StringText AS char(16)))" & vbNewLine
            SQL &= "	     FROM          MCRSPOS.microsdb.STRING_TABLE AS t" & vbNewLine
            SQL &= "	     WHERE      t.StringNumberID = e.LastNameID ) ) " & vbNewLine
            SQL &= "	     FROM         MCRSPOS.microsdb.EMPLOYEE AS e" & vbNewLine
            SQL &= "	WHERE e.EmployeeID = d.EmployeeID) AS ClerkName," & vbNewLine
            SQL &= "       (SELECT top 1 tax.taxtype" & vbNewLine
            SQL &= "	FROM MCRSPOS.microsdb.tax AS tax" & vbNewLine
            SQL &= "	JOIN MCRSPOS.microsdb.check_detail_tax AS tc ON tax.taxid = tc.taxid" & vbNewLine
            SQL &= "	WHERE tc.checkdetailid = c.checkdetailID) AS ApplyTax," & vbNewLine
            SQL &= "       (SELECT r.ObjectNumber" & vbNewLine
            SQL &= "	FROM MCRSPOS.microsdb.REVENUE_CENTER AS r " & vbNewLine
            SQL &= "	WHERE r.RevCtrID = c.RevCtrID) AS RVCNum," & vbNewLine
            SQL &= "	m.LastWorkstationID AS RegisterID," & vbNewLine
            SQL &= "	d.CheckDetailId As SequenceNo," & vbNewLine
            SQL &= "	c.DetailPostingTime as PollDate" & vbNewLine
            SQL &= "" & vbNewLine
            SQL &= "" & vbNewLine
            SQL &= " FROM MCRSPOS.microsdb.checks AS m " & vbNewLine
            SQL &= " JOIN MCRSPOS.microsdb.check_detail AS c ON m.CheckID = c.CheckID" & vbNewLine
            SQL &= " JOIN MCRSPOS.microsdb.menu_Item_detail AS d ON c.checkdetailid = d.checkdetailid" & vbNewLine
            SQL &= " JOIN MCRSPOS.microsdb.menu_item_definition AS n ON n.MenuItemDefID = d.MenuItemDefID" & vbNewLine
            SQL &= " JOIN MCRSPOS.microsdb.menu_item_master AS a ON n.MenuItemMasterID = a.MenuItemMasterID" & vbNewLine
            ' For example, total -3.50 with salesCount 1 lands here, while total 0 with salesCount
            ' 0 lands in the item branch above.
            SQL &= " WHERE (total < 0 OR salesCount < 0) AND m.CheckNumber = @CheckNumber" & vbNewLine
            SQL &= " AND substring(m.status,18,1) <> '1'" & vbNewLine
            SQL &= "" & vbNewLine
            SQL &= " UNION ALL" & vbNewLine
            SQL &= "" & vbNewLine
            ' Subtype 'D' covers discount lines. PLUCodeId and PLUCode come from the discount
            ' record, and no sign test is applied, so every discount line is returned whatever its
            ' sign.
            SQL &= "SELECT 'F' AS RecordType, 'D' AS RecordSubType, m.CheckNumber AS TransactionId, n.ObjectNumber AS PLUCodeId," & vbNewLine
            SQL &= "      (SELECT     cast (StringText AS char(16))" & vbNewLine
            SQL &= "       FROM         MCRSPOS.microsdb.STRING_TABLE" & vbNewLine
            SQL &= "       WHERE     (StringNumberID = n.NameID)) AS PLUCode," & vbNewLine
            SQL &= "    salesCount AS PollCount, total AS PollAmount," & vbNewLine
            SQL &= "       (SELECT ObjectNumber FROM MCRSPOS.microsdb.employee AS e WHERE e.EmployeeID = d.employeeID) AS ClerkID," & vbNewLine
            SQL &= "       (SELECT  (                              " & vbNewLine
            SQL &= "	    (SELECT RTrim(cast(t.StringText AS char(16)))" & vbNewLine
            SQL &= "	     FROM          MCRSPOS.microsdb.STRING_TABLE AS t" & vbNewLine
            SQL &= "	     WHERE      t.StringNumberID = e.FirstNameID) + ' ' +" & vbNewLine
            SQL &= "	    (SELECT     RTrim(cast(t.StringText AS char(16)))" & vbNewLine
            SQL &= "	     FROM          MCRSPOS.microsdb.STRING_TABLE AS t" & vbNewLine
            SQL &= "	     WHERE      t.StringNumberID = e.LastNameID ) ) " & vbNewLine
            SQL &= "	     FROM         MCRSPOS.microsdb.EMPLOYEE AS e" & vbNewLine
            SQL &= "	WHERE e.EmployeeID = d.EmployeeID) AS ClerkName," & vbNewLine
            SQL &= "       (SELECT top 1 tax.taxtype" & vbNewLine
            SQL &= "	FROM MCRSPOS.microsdb.tax AS tax" & vbNewLine
            SQL &= "	JOIN MCRSPOS.microsdb.check_detail_tax AS tc ON tax.taxid = tc.taxid" & vbNewLine
            SQL &= "	WHERE tc.checkdetailid = c.checkdetailID) AS ApplyTax," & vbNewLine
            SQL &= "       (SELECT r.ObjectNumber" & vbNewLine
            SQL &= "	FROM MCRSPOS.microsdb.REVENUE_CENTER AS r " & vbNewLine
            SQL &= "	WHERE r.RevCtrID = c.RevCtrID) AS RVCNum," & vbNewLine
            SQL &= "	m.LastWorkstationID AS RegisterID," & vbNewLine
            SQL &= "	d.CheckDetailId as SequenceNo," & vbNewLine
            SQL &= "	c.DetailPostingTime as PollDate" & vbNewLine
            SQL &= "" & vbNewLine
            SQL &= "" & vbNewLine
            SQL &= " FROM MCRSPOS.microsdb.checks AS m " & vbNewLine
            SQL &= " JOIN MCRSPOS.microsdb.check_detail AS c ON m.CheckID = c.CheckID" & vbNewLine
            SQL &= " JOIN MCRSPOS.microsdb.discount_detail AS d ON c.checkdetailid = d.checkdetailid" & vbNewLine
            SQL &= " JOIN MCRSPOS.microsdb.discount AS n ON n.dscntID = d.DscntID" & vbNewLine
            SQL &= " WHERE m.checkclose IS NOT NULL AND m.CheckNumber = @CheckNumber" & vbNewLine
            SQL &= " AND substring(m.status,18,1) <> '1'" & vbNewLine
            SQL &= "" & vbNewLine
            SQL &= " UNION ALL" & vbNewLine
            SQL &= "" & vbNewLine
            ' Subtype 'G' covers service charge lines, built the same way from
            ' service_charge_detail and service_charge.
            SQL &= "SELECT 'F' AS RecordType, 'G' AS RecordSubType, m.CheckNumber AS TransactionId, n.ObjectNumber AS PLUCodeId," & vbNewLine
            SQL &= "    (SELECT     cast (StringText AS char(16))" & vbNewLine
            SQL &= "     FROM         MCRSPOS.microsdb.STRING_TABLE" & vbNewLine
            SQL &= "       WHERE     (StringNumberID = n.NameID)) AS PLUCode," & vbNewLine
            SQL &= "    salesCount AS PollCount, total AS PollAmount," & vbNewLine
            SQL &= "       (SELECT ObjectNumber FROM MCRSPOS.microsdb.employee AS e WHERE e.EmployeeID = d.employeeID) AS ClerkID," & vbNewLine
            SQL &= "       (SELECT  (                              " & vbNewLine
            SQL &= "	    (SELECT RTrim(cast(t.StringText AS char(16)))" & vbNewLine
            SQL &= "	     FROM          MCRSPOS.microsdb.STRING_TABLE AS t" & vbNewLine
            SQL &= "	     WHERE      t.StringNumberID = e.FirstNameID) + ' ' +" & vbNewLine
            SQL &= "	    (SELECT     RTrim(cast(t.StringText AS char(16)))" & vbNewLine
            SQL &= "	     FROM          MCRSPOS.microsdb.STRING_TABLE AS t" & vbNewLine
            SQL &= "	     WHERE      t.StringNumberID = e.LastNameID ) ) " & vbNewLine
            SQL &= "	     FROM         MCRSPOS.microsdb.EMPLOYEE AS e" & vbNewLine
            SQL &= "	WHERE e.EmployeeID = d.EmployeeID) AS ClerkName," & vbNewLine
            SQL &= "       (SELECT top 1 tax.taxtype" & vbNewLine
            SQL &= "	FROM MCRSPOS.microsdb.tax AS tax" & vbNewLine
            SQL &= "	JOIN MCRSPOS.microsdb.check_detail_tax AS tc ON tax.taxid = tc.taxid" & vbNewLine
            SQL &= "	WHERE tc.checkdetailid = c.checkdetailID) AS ApplyTax," & vbNewLine
            SQL &= "       (SELECT r.ObjectNumber" & vbNewLine
            SQL &= "	FROM MCRSPOS.microsdb.REVENUE_CENTER AS r " & vbNewLine
            SQL &= "	WHERE r.RevCtrID = c.RevCtrID) AS RVCNum," & vbNewLine
            SQL &= "	m.LastWorkstationID AS RegisterID," & vbNewLine
            SQL &= "	d.CheckDetailId as SequenceNo," & vbNewLine
            SQL &= "	c.DetailPostingTime as PollDate" & vbNewLine
            SQL &= "" & vbNewLine
            SQL &= "" & vbNewLine
            SQL &= " FROM MCRSPOS.microsdb.checks AS m " & vbNewLine
            SQL &= " JOIN MCRSPOS.microsdb.check_detail AS c ON m.CheckID = c.CheckID" & vbNewLine
            SQL &= " JOIN MCRSPOS.microsdb.service_charge_detail AS d ON c.checkdetailid = d.checkdetailid" & vbNewLine
            SQL &= " JOIN MCRSPOS.microsdb.service_charge AS n ON n.SvcChgID = d.SvcChgID" & vbNewLine
            SQL &= " WHERE m.checkclose IS NOT NULL AND m.CheckNumber = @CheckNumber" & vbNewLine
            SQL &= " AND substring(m.status,18,1) <> '1'" & vbNewLine
            SQL &= "" & vbNewLine
            SQL &= " UNION ALL" & vbNewLine
            SQL &= " " & vbNewLine
            ' Subtype 'P' covers tender media lines, built the same way from tender_media_detail
            ' and tender_media.
            SQL &= "SELECT 'F' AS RecordType, 'P' AS RecordSubType, m.CheckNumber AS TransactionId, n.ObjectNumber AS PLUCodeId," & vbNewLine
            SQL &= "      (SELECT     cast (StringText AS char(16))" & vbNewLine
            SQL &= "       FROM         MCRSPOS.microsdb.STRING_TABLE" & vbNewLine
            SQL &= "       WHERE     (StringNumberID = n.NameID)) AS PLUCode," & vbNewLine
            SQL &= "    salesCount AS PollCount, total AS PollAmount," & vbNewLine
            SQL &= "       (SELECT ObjectNumber FROM MCRSPOS.microsdb.employee AS e WHERE e.EmployeeID = d.employeeID) AS ClerkID," & vbNewLine
            SQL &= "       (SELECT  (                              " & vbNewLine
            SQL &= "	    (SELECT RTrim(cast(t.StringText AS char(16)))" & vbNewLine
            SQL &= "	     FROM          MCRSPOS.microsdb.STRING_TABLE AS t" & vbNewLine
            SQL &= "	     WHERE      t.StringNumberID = e.FirstNameID) + ' ' +" & vbNewLine
            SQL &= "	    (SELECT     RTrim(cast(t.StringText AS char(16)))" & vbNewLine
            SQL &= "	     FROM          MCRSPOS.microsdb.STRING_TABLE AS t" & vbNewLine
            SQL &= "	     WHERE      t.StringNumberID = e.LastNameID ) ) " & vbNewLine
            SQL &= "	     FROM         MCRSPOS.microsdb.EMPLOYEE AS e" & vbNewLine
            SQL &= "	WHERE e.EmployeeID = d.EmployeeID) AS ClerkName," & vbNewLine
            SQL &= "       (SELECT top 1 tax.taxtype" & vbNewLine
            SQL &= "	FROM MCRSPOS.microsdb.tax AS tax" & vbNewLine
            SQL &= "	JOIN MCRSPOS.microsdb.check_detail_tax AS tc ON tax.taxid = tc.taxid" & vbNewLine
            SQL &= "	WHERE tc.checkdetailid = c.checkdetailID) AS ApplyTax," & vbNewLine
            SQL &= "       (SELECT r.ObjectNumber" & vbNewLine
            SQL &= "	FROM MCRSPOS.microsdb.REVENUE_CENTER AS r " & vbNewLine
            SQL &= "	WHERE r.RevCtrID = c.RevCtrID) AS RVCNum," & vbNewLine
            SQL &= "	m.LastWorkstationID AS RegisterID," & vbNewLine
            SQL &= "	d.CheckDetailId as SequenceNo," & vbNewLine
            SQL &= "	c.DetailPostingTime as PollDate" & vbNewLine
            SQL &= "" & vbNewLine
            SQL &= "" & vbNewLine
            SQL &= " FROM MCRSPOS.microsdb.checks AS m " & vbNewLine
            SQL &= " JOIN MCRSPOS.microsdb.check_detail AS c ON m.CheckID = c.CheckID" & vbNewLine
            SQL &= " JOIN MCRSPOS.microsdb.tender_media_detail AS d ON c.checkdetailid = d.checkdetailid" & vbNewLine
            SQL &= " JOIN MCRSPOS.microsdb.tender_media AS n ON n.TendMedID = d.TendMedID" & vbNewLine
            SQL &= " WHERE m.checkclose IS NOT NULL AND m.CheckNumber = @CheckNumber" & vbNewLine
            SQL &= " AND substring(m.status,18,1) <> '1'" & vbNewLine
            SQL &= "" & vbNewLine
            SQL &= " UNION ALL" & vbNewLine
            SQL &= "" & vbNewLine
            ' Subtype 'T' gives one row per check with the check's Tax column as the amount, a
            ' count of '1' and the close time as PollDate. The clerk and revenue centre come from
            ' the check itself rather than from a detail line.
            SQL &= "SELECT 'F' AS RecordType, 'T' AS RecordSubType, m.CheckNumber AS TransactionId, '' AS PLUCodeId," & vbNewLine
            SQL &= "    '' AS PLUCode, '1' AS PollCount, Tax AS PollAmount," & vbNewLine
            SQL &= "       (SELECT ObjectNumber FROM MCRSPOS.microsdb.employee AS e WHERE e.EmployeeID = m.employeeID) AS ClerkID," & vbNewLine
            SQL &= "       (SELECT  (                              " & vbNewLine
            SQL &= "	    (SELECT RTrim(cast(t.StringText AS char(16)))" & vbNewLine
            SQL &= "	     FROM          MCRSPOS.microsdb.STRING_TABLE AS t" & vbNewLine
            SQL &= "	     WHERE      t.StringNumberID = e.FirstNameID) + ' ' +" & vbNewLine
            SQL &= "	    (SELECT     RTrim(cast(t.StringText AS char(16)))" & vbNewLine
            SQL &= "	     FROM          MCRSPOS.microsdb.STRING_TABLE AS t" & vbNewLine
            SQL &= "	     WHERE      t.StringNumberID = e.LastNameID ) ) " & vbNewLine
            SQL &= "	     FROM         MCRSPOS.microsdb.EMPLOYEE AS e" & vbNewLine
            SQL &= "	WHERE e.EmployeeID = m.EmployeeID) AS ClerkName," & vbNewLine
            SQL &= "	'0' AS ApplyTax," & vbNewLine
            SQL &= "       (SELECT r.ObjectNumber" & vbNewLine
            SQL &= "	FROM MCRSPOS.microsdb.REVENUE_CENTER AS r " & vbNewLine
            SQL &= "	WHERE r.RevCtrID = m.RevCtrID) AS RVCNum," & vbNewLine
            SQL &= "	m.LastWorkstationID AS RegisterID," & vbNewLine
            SQL &= "	'0' as SequenceNo," & vbNewLine
            SQL &= "	m.CheckClose as PollDate" & vbNewLine
            SQL &= "" & vbNewLine
            SQL &= "" & vbNewLine
            SQL &= " FROM MCRSPOS.microsdb.checks AS m" & vbNewLine
            SQL &= " WHERE m.checkclose IS NOT NULL AND m.CheckNumber = @CheckNumber" & vbNewLine
            SQL &= " AND substring(m.status,18,1) <> '1'" & vbNewLine
            SQL &= "" & vbNewLine
            SQL &= " UNION ALL" & vbNewLine
            SQL &= "" & vbNewLine
            ' Subtype 'C' carries the check's Covers value in PollAmount, with PollCount fixed at
            ' '1'.
            SQL &= "SELECT 'F' AS RecordType, 'C' AS RecordSubType, m.CheckNumber AS TransactionId, '' AS PLUCodeId," & vbNewLine
            SQL &= "    '' AS PLUCode, '1' AS PollCount, Covers AS PollAmount," & vbNewLine
            SQL &= "       (SELECT ObjectNumber FROM MCRSPOS.microsdb.employee AS e WHERE e.EmployeeID = m.employeeID) AS ClerkID," & vbNewLine
            SQL &= "       (SELECT  (                              " & vbNewLine
            SQL &= "	    (SELECT RTrim(cast(t.StringText AS char(16)))" & vbNewLine
            SQL &= "	     FROM          MCRSPOS.microsdb.STRING_TABLE AS t" & vbNewLine
            SQL &= "	     WHERE      t.StringNumberID = e.FirstNameID) + ' ' +" & vbNewLine
            SQL &= "	    (SELECT     RTrim(cast(t.StringText AS char(16)))" & vbNewLine
            SQL &= "	     FROM          MCRSPOS.microsdb.STRING_TABLE AS t" & vbNewLine
            SQL &= "	     WHERE      t.StringNumberID = e.LastNameID ) ) " & vbNewLine
            SQL &= "	     FROM         MCRSPOS.microsdb.EMPLOYEE AS e" & vbNewLine
            SQL &= "	WHERE e.EmployeeID = m.EmployeeID) AS ClerkName," & vbNewLine
            SQL &= "	'0' AS ApplyTax," & vbNewLine
            SQL &= "       (SELECT r.ObjectNumber" & vbNewLine
            SQL &= "	FROM MCRSPOS.microsdb.REVENUE_CENTER AS r " & vbNewLine
            SQL &= "	WHERE r.RevCtrID = m.RevCtrID) AS RVCNum," & vbNewLine
            SQL &= "	m.LastWorkstationID AS RegisterID," & vbNewLine
            SQL &= "	'0' as SequenceNo," & vbNewLine
            SQL &= "	m.CheckClose as PollDate" & vbNewLine
            SQL &= "" & vbNewLine
            SQL &= "" & vbNewLine
            SQL &= " FROM MCRSPOS.microsdb.checks AS m" & vbNewLine
            SQL &= " WHERE m.checkclose IS NOT NULL AND m.CheckNumber = @CheckNumber" & vbNewLine
            SQL &= " AND substring(m.status,18,1) <> '1'" & vbNewLine
            ErrorDescription = String.Empty

            ' Only this final Execute sends the whole UNION text, so an error in any one branch
            ' fails the whole procedure.
            If RENVATECGeneric_Execute(SQL, ErrorDescription) = False Then
                Micros9700_CreateStoredProcedures = False
            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Runs the closed-check procedure for TradingDate and imports each returned check in turn. A
    ''' check whose detail read fails is skipped and does not change the result. The result becomes
    ''' False only when the closed-check list cannot be read or an exception escapes the loop.
    ''' </summary>
    Public Function Micros9700_ImportData(ByVal TradingDate As Date, ByVal EntityId As Integer, ByVal MicrosGatewayVersion As String, ByRef ChecksProcessed As Integer, ByRef TimeRecordsProcessed As Integer, ByVal MicrosUseCheckDetailTax As Boolean) As Boolean

        Dim ErrorDescription As String = String.Empty
        Dim SQL As String
        Dim rsClose As DataSet
        ' RENVATECGeneric_ListAll fills this dataset ByRef on each pass of the loop, one check at
        ' a time.
        Dim rsCheck As DataSet
        ' Counts checks whose detail read succeeded. It is reported only in the exception log, as
        ' a sign of how far the loop got.
        Dim count As Integer = 0

        Micros9700_ImportData = True

        Try

            ' The Date overload of SQLEncode writes the date as a quoted string with no trailing
            ' comma, which is all EXEC needs here.
            SQL = "EXEC spMicros9700_GetClosedChecks " & SQLEncode(TradingDate, False)
            If RENVATECGeneric_ListAll(SQL, "ClosedChecks", rsClose, ErrorDescription) = True Then
                Dim checks As Integer = rsClose.Tables("ClosedChecks").Rows.Count
                For Each rowClose As DataRow In rsClose.Tables("ClosedChecks").Rows
                    ' A check whose detail read fails gets no rows, so it stays out of tbSalesMain
                    ' and a later run selects it again. A check that ProcessCheck stops part way has
                    ' its rows deleted, so a later run selects it again too.
                    If Micros9700_GetCheckDetails(rowClose, rsCheck) = True Then
                        count += 1
                        ' AndAlso runs the delete only when ProcessCheck returned False. The
                        ' delete removes every row still flagged Synced=100, which includes all
                        ' rows already inserted for this check. A failed delete is logged as a
                        ' warning only.
                        If Not ProcessCheck(rsCheck, EntityId, MicrosGatewayVersion, MicrosUseCheckDetailTax) AndAlso Not RENVATECGeneric_Execute("Delete From tbSalesMain Where Synced=100", ErrorDescription) Then LogEvent("Delete partial check error: " & ErrorDescription, EventLogEntryType.Warning)
                        ' This runs after each successful detail read, even when ProcessCheck
                        ' failed, and turns every Synced=100 row into 0. It must follow the
                        ' delete, or the rows of a partly written check would be released too.
                        If Not RENVATECGeneric_Execute("Update tbSalesMain Set Synced=0 Where Synced=100", ErrorDescription) Then LogEvent("MarkReadyToSend error: " & ErrorDescription, EventLogEntryType.Warning)
                    End If
                Next
            Else
                LogEvent("Micros 9700 Import Data SQL Error (Get Closed Checks): " & ErrorDescription & vbCrLf & vbCrLf & "Query: " & SQL, EventLogEntryType.Error)
                Micros9700_ImportData = False
            End If

        Catch ex As Exception
            ' An exception ends the loop, so later checks in the list wait for the next run. They
            ' are not yet in tbSalesMain, so the closed-check procedure lists them again.
            LogEvent("Micros 9700 Import Data Error: " & ex.Message & vbCrLf & vbCrLf & "Process loop: " & count, EventLogEntryType.Error)
            Micros9700_ImportData = False
        End Try


    End Function

    ''' <summary>
    ''' Runs the detail procedure for the CheckNumber of one row from the closed-check list, and
    ''' fills dsCheck under the table name "Check". Failures are logged and returned as False, never
    ''' thrown.
    ''' </summary>
    Public Function Micros9700_GetCheckDetails(ByVal MicrosCheck As DataRow, ByRef dsCheck As DataSet) As Boolean
        Dim ErrorDescription As String = String.Empty
        Dim SQL As String
        Try

            ' CheckNumber goes through ToString and the String overload, so it is quoted with any
            ' apostrophes doubled.
            SQL = "EXEC spMicros9700_GetCheckDetails " & SQLEncode(MicrosCheck("CheckNumber").ToString(), False)
            If RENVATECGeneric_ListAll(SQL, "Check", dsCheck, ErrorDescription) = True Then
                Return True
            Else
                LogEvent("Micros9700_GetCheckDetails SQL Error: " & ErrorDescription & vbCrLf & vbCrLf & "Query: " & SQL, EventLogEntryType.Error)
                Return False
            End If


        Catch ex As Exception
            LogEvent("Micros9700_GetCheckDetails Error: " & ex.Message, EventLogEntryType.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns the latest close time from the procedure. On an SQL error or exception it logs and
    ''' returns Nothing, which for DateTime is the type's default value.
    ''' </summary>
    Public Function Micros9700_GetLatestClosedCheck() As DateTime
        Dim ErrorDescription As String = String.Empty
        Dim SQL As String
        Dim rsTemp As DataSet
        Try

            SQL = "EXEC spMicros9700_GetLatestClosedCheck"
            If RENVATECGeneric_ListAll(SQL, "Checks", rsTemp, ErrorDescription) = True Then
                ' The procedure always returns one row, so Rows(0)(0) is the MAX value. When no
                ' check is closed that value is DBNull, CDate throws, and the Catch below logs the
                ' error and returns Nothing.
                Return CDate(rsTemp.Tables("Checks").Rows(0)(0))
            Else
                LogEvent("Micros9700_GetLatestClosedCheck SQL Error: " & ErrorDescription & vbCrLf & vbCrLf & "Query: " & SQL, EventLogEntryType.Error)
                Return Nothing
            End If


        Catch ex As Exception
            LogEvent("Micros9700_GetLatestClosedCheck Error: " & ex.Message, EventLogEntryType.Error)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Writes one tbSalesMain row for each row the detail procedure returns. ImportRow logs any
    ''' failed insert, and the loop carries on with the next row; the result is then False.
    ''' </summary>
    Public Function ProcessCheck(ByVal dsCheck As DataSet, ByVal EntityId As Integer, ByVal MicrosGatewayVersion As String, ByVal MicrosUseCheckDetailTax As Boolean) As Boolean

        ' Declared outside the Try so the Catch can report which check was being processed.
        Dim TransactionId As String
        Dim Count As Integer = 0

        ProcessCheck = True

        Try
            Dim ClerkId As String
            Dim ClerkName As String
            ' Tables(0) is the table that GetCheckDetails filled as "Check".
            For Each Item As DataRow In dsCheck.Tables(0).Rows
                TransactionId = CStr(Item("TransactionID"))
                Count += 1

                ' Header rows set the clerk that later rows fall back to when their own ClerkId or
                ' ClerkName is NULL. A row uses the values from the most recent header row read
                ' before it.
                If Item("RecordType") = "H" Then

                    ClerkId = EvalNull(Item("ClerkId"), "0")
                    ClerkName = EvalNull(Item("ClerkName"), "")

                End If

                ' Each field falls back when NULL: RegisterID, PollCount, PollAmount and ApplyTax
                ' become 0, PLUCodeId becomes -1, PollDate becomes Date.MinValue, and clerk fields
                ' take the header values. A NULL PollAmount, for example, becomes "0" and then
                ' 0.0. PriceLevel is always "1" and TransactionVersion 0. A failed insert only
                ' clears the result, but a conversion that throws leaves the loop and skips the
                ' check's remaining rows.
                If Not ImportRow(CStr(Item("RecordType")), EvalNull(Item("RecordSubType")), CInt(Item("TransactionID")), EntityId, CInt(EvalNull(Item("RegisterID"), "0")), CDate(EvalNull(Item("PollDate"), CStr(Date.MinValue))), CDbl(EvalNull(Item("PollCount"), "0")), CDbl(EvalNull(Item("PollAmount"), "0")), CInt(EvalNull(Item("ClerkId"), ClerkId)), EvalNull(Item("ClerkName"), ClerkName), EvalNull(Item("PLUCode")), CInt(EvalNull(Item("PLUCodeId"), "-1")), CInt(EvalNull(Item("ApplyTax"), "0")), "1", CInt(EvalNull(Item("SequenceNo"), "0")), CInt("0")) Then ProcessCheck = False

            Next

        Catch ex As Exception
            LogEvent("ProcessMicrosCheck Error: " & ex.Message & vbCrLf & vbCrLf & "Transaction Id: " & TransactionId & vbCrLf & vbCrLf & "Processing Loop    : " & Count.ToString() & vbCrLf, EventLogEntryType.Error)
            ' Any rows already inserted for this check keep Synced=100, and ImportData deletes
            ' them because the result is False.
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Builds one INSERT with every value written inline by SQLEncode and runs it. The result is
    ''' False and the error is logged on failure.
    ''' </summary>
    Private Function ImportRow(ByVal RecordType As String, ByVal RecordSubType As String, ByVal TransactionId As Integer, ByVal EntityId As Integer, ByVal RegisterId As Integer, ByVal PollDate As Date, ByVal PollCount As Double, ByVal PollAmount As Double, ByVal ClerkId As Integer, ByVal ClerkName As String, ByVal PLUCode As String, ByVal PLUCodeId As Integer, ByVal ApplyTax As Integer, ByVal PriceLevel As String, ByVal SequenceNo As Integer, ByVal TransactionVersion As Integer) As Boolean

        Dim SQL As String
        Dim ErrorDescription As String = String.Empty

        Try
            ' The 16 column names must stay in the same order as the 16 SQLEncode calls below,
            ' because values are matched to columns by position.
            SQL = "INSERT INTO tbSalesMain (RecordType, RecordSubType, TransactionId, EntityId, RegisterId, "
            SQL &= "PollDate, PollCount, PollAmount, ClerkId, ClerkName, Synced, PLUCodeId, PLUCode, SequenceNo, PriceLevel, TransactionVersion) VALUES ("
            SQL &= SQLEncode(RecordType, True)
            SQL &= SQLEncode(RecordSubType, True)
            SQL &= SQLEncode(TransactionId, True)
            SQL &= SQLEncode(EntityId, True)
            SQL &= SQLEncode(RegisterId, True)
            SQL &= SQLEncode(PollDate, True)
            SQL &= SQLEncode(PollCount, True)
            SQL &= SQLEncode(PollAmount, True)
            SQL &= SQLEncode(ClerkId, True)
            SQL &= SQLEncode(ClerkName, True)
            ' 100 marks a row as staged for the check now being written, until ImportData deletes
            ' it or resets it to 0.
            SQL &= SQLEncode(100, True)
            SQL &= SQLEncode(PLUCodeId, True)
            SQL &= SQLEncode(PLUCode, True)
            SQL &= SQLEncode(SequenceNo, True)
            SQL &= SQLEncode(PriceLevel, True)
            ' The last value is encoded without a comma so the list closes cleanly with ")".
            SQL &= SQLEncode(TransactionVersion, False)
            SQL &= ")"

            If RENVATECGeneric_Execute(SQL, ErrorDescription) = False Then
                LogEvent("ImportRow SQL Error: " & ErrorDescription & vbCrLf & vbCrLf & "Query: " & SQL, EventLogEntryType.Error)
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            LogEvent("ImportRow Error: " & ex.Message, EventLogEntryType.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Wraps the text in apostrophes, doubles any apostrophe inside it, and adds a trailing space.
    ''' For example, it's becomes 'it''s' with a space after it.
    ''' </summary>
    Private Function SQLEncode(ByVal sql As String, Optional ByVal IncludeComma As Boolean = True) As String
        sql = "'" & Replace(sql, "'", "''") & "' "
        If IncludeComma = True Then
            ' Trim drops only that trailing space, since the text starts and ends with an
            ' apostrophe, so 'it''s' becomes 'it''s', with no gap before the comma.
            sql = Trim(sql) & ", "
        End If
        Return sql
    End Function
    ''' <summary>
    ''' Writes the integer bare, with no quotes. For example, 100 becomes "100, " with a comma or
    ''' "100" without one.
    ''' </summary>
    Private Function SQLEncode(ByVal sql As Integer, Optional ByVal IncludeComma As Boolean = True) As String
        If IncludeComma = True Then
            Return sql.ToString() & ", "
        Else
            Return sql.ToString()
        End If
    End Function
    ''' <summary>
    ''' The invariant culture always writes "." as the decimal separator, so 1.5 never becomes "1,5".
    ''' </summary>
    Private Function SQLEncode(ByVal sql As Double, Optional ByVal IncludeComma As Boolean = True) As String
        If IncludeComma = True Then
            Return sql.ToString(Globalization.CultureInfo.InvariantCulture) & ", "
        Else
            Return sql.ToString(Globalization.CultureInfo.InvariantCulture)
        End If
    End Function
    ''' <summary>
    ''' Same as the Double overload, so single-precision values also always use "." as the decimal
    ''' separator.
    ''' </summary>
    Private Function SQLEncode(ByVal sql As Single, Optional ByVal IncludeComma As Boolean = True) As String
        If IncludeComma = True Then
            Return sql.ToString(Globalization.CultureInfo.InvariantCulture) & ", "
        Else
            Return sql.ToString(Globalization.CultureInfo.InvariantCulture)
        End If
    End Function
    ''' <summary>
    ''' Formats the date with SybaseDateFormat and passes it to the String overload, so the date
    ''' arrives quoted. For example, a time of five past three in the afternoon is written as
    ''' 15:05:00.
    ''' </summary>
    Private Function SQLEncode(ByVal sql As Date, Optional ByVal IncludeComma As Boolean = True) As String
        Return SQLEncode(Format(sql, SybaseDateFormat), IncludeComma)
    End Function


End Module
