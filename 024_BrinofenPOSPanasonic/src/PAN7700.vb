Imports Microsoft.Win32

Imports Brinofen.POS.Common

Imports System.Data

''' <summary>
''' Builds the stored procedure that copies the point-of-sale journal (EJOrder and related
''' tables) into ObleTia.dbo.tbSalesMain, and runs it. PAN7700_CreateStoredProcedures must
''' succeed once before PAN7700_ImportData can find the procedure.
''' </summary>
Public Class PAN7700

    ''' <summary>
    ''' Cutoff for the one-time backfill in PAN7700_CreateStoredProcedures. Orders that started
    ''' before midnight this many days ago are marked as already synced and are never copied.
    ''' </summary>
    Private Const DaysInRear As Integer = 14

    ' Default configuration for accessing the Registry key
    Private Const DatabaseRegistryKey As String = "SOFTWARE\Panasonic\CBO\Connections"
    ''' <summary>
    ''' Value name read under HKLM\DatabaseRegistryKey. Its "Database=" pair gives the journal
    ''' database name, and that name takes priority over the configured one.
    ''' </summary>
    Private Const DatabaseRegistryKeyName As String = "ConnectionString"

    ' Default LiveLink tax fields for Panasonic
    Private Const Default_TaxField_EatIn As String = "ejod_bApplyTax2"
    ''' <summary>
    ''' Eat-in lines default to ApplyTax2, while take-out and all other destinations default to
    ''' ApplyTax3. Only ejod_bApplyTax1 to ejod_bApplyTax3 are accepted as overrides.
    ''' </summary>
    Private Const Default_TaxField_TakeOut As String = "ejod_bApplyTax3"
    ''' <summary>
    ''' In the item, void, waste, promo and gift-certificate sections of the procedure, ApplyTax
    ''' comes from a CASE on dest_nid. Value 1 takes the TAXFIELD_EATIN column, value 2 takes
    ''' TAXFIELD_TAKEOUT, and every other value falls to the ELSE branch holding TAXFIELD_DEFAULT.
    ''' That includes NULL, because a NULL compared with = matches neither WHEN. The header section
    ''' splits on dest_nid the same way for its Flag column. An order with dest_nid 5 therefore gets
    ''' Flag 9 on its header and the TAXFIELD_DEFAULT column on each item row.
    ''' </summary>
    Private Const Default_TaxField_Default As String = "ejod_bApplyTax3"

    ' Default poll date field for Panasonic
    Private Const Default_PollDateField As String = "ejo_dtStartTime"

    ''' <summary>
    ''' This name also appears as literal text in the existence check, in the CREATE/ALTER
    ''' header and in the EXEC in PAN7700_ImportData, so all four must change together.
    ''' </summary>
    Private Const StoredProcedureName As String = "qryPanasonic7700_SyncObletia"

    ' Stored procedure to update Obletia tables with Panasonic data
    Private Const StoredProcedureSQL As String = "BEGIN " & vbCrLf & _
"--------------------------------------------------------------------------------- " & vbCrLf & _
"-- UPDATE SYNCED FLAG IN OBLETIA TABLE TO MARK PARTIAL RECORDS AS ERRORS " & vbCrLf & _
"--------------------------------------------------------------------------------- " & vbCrLf & _
"BEGIN TRANSACTION " & vbCrLf & _
"UPDATE " & vbCrLf & _
vbTab & "ObleTia.dbo.tbSalesMain " & vbCrLf & _
"SET " & vbCrLf & _
vbTab & "Synced=10 " & vbCrLf & _
"WHERE " & vbCrLf & _
vbTab & "Synced=99 " & vbCrLf & _
"COMMIT TRANSACTION " & vbCrLf & _
"--------------------------------------------------------------------------------- " & vbCrLf & _
"-- UPDATE SYNCED FLAG IN SMP EJOrder TABLE SO ONLY THESE RECORDS ARE PROCESSED " & vbCrLf & _
"--------------------------------------------------------------------------------- " & vbCrLf & _
"BEGIN TRANSACTION " & vbCrLf & _
"UPDATE " & vbCrLf & _
vbTab & "SMP.dbo.EJOrder " & vbCrLf & _
"SET " & vbCrLf & _
vbTab & "IsSynced=99 " & vbCrLf & _
"WHERE " & vbCrLf & _
vbTab & "(ISNULL(IsSynced,0) <> 1) " & vbCrLf & _
"COMMIT TRANSACTION " & vbCrLf & _
" " & vbCrLf & _
"------------------------------------------- " & vbCrLf & _
"-- HEADER RECORDS " & vbCrLf & _
"------------------------------------------- " & vbCrLf & _
"INSERT INTO " & _
"ObleTia.dbo.tbSalesMain " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "RecordType, " & vbCrLf & _
vbTab & "TransactionID, " & vbCrLf & _
vbTab & "EntityID, " & vbCrLf & _
vbTab & "RegisterID, " & vbCrLf & _
vbTab & "PLUCodeID, " & vbCrLf & _
vbTab & "PLUCode, " & vbCrLf & _
vbTab & "PollDate, " & vbCrLf & _
vbTab & "PollCount, " & vbCrLf & _
vbTab & "PollAmount, " & vbCrLf & _
vbTab & "ClerkID, " & vbCrLf & _
vbTab & "ClerkName, " & vbCrLf & _
vbTab & "CustomerID, " & vbCrLf & _
vbTab & "Synced, " & vbCrLf & _
vbTab & "Flag, " & vbCrLf & _
vbTab & "DateAdded " & vbCrLf & _
") " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "SELECT " & vbCrLf & _
vbTab & vbTab & "'H', " & vbCrLf & _
vbTab & vbTab & "o.ejt_nID, " & vbCrLf & _
vbTab & vbTab & "si.StoreID, " & vbCrLf & _
vbTab & vbTab & "si.RegisterID, " & vbCrLf & _
vbTab & vbTab & "o.dest_nID, " & vbCrLf & _
vbTab & vbTab & "o.dest_sDescription, " & vbCrLf & _
vbTab & vbTab & "LEFT(CONVERT(VARCHAR,POLLDATEFIELD,113),20), " & vbCrLf & _
vbTab & vbTab & "0," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- PollCount " & vbCrLf & _
vbTab & vbTab & "o.ejo_mSubTotal," & vbTab & vbTab & vbTab & "-- PollAmount " & vbCrLf & _
vbTab & vbTab & "t.ejt_nCashierID,  " & vbTab & vbTab & vbTab & "-- ClerkID " & vbCrLf & _
vbTab & vbTab & "t.empl_sCashierName," & vbTab & vbTab & "-- ClerkName " & vbCrLf & _
vbTab & vbTab & "0," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- CustomerID " & vbCrLf & _
vbTab & vbTab & "99," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- Synced " & vbCrLf & _
vbTab & vbTab & "(CASE " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN dest_nid = 1 THEN 3 " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN dest_nid = 2 THEN 0 " & vbCrLf & _
vbTab & vbTab & vbTab & "ELSE 9 " & vbCrLf & _
vbTab & vbTab & "END)," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- EATIN=3, TAKEOUT=0, NONE=9 " & vbCrLf & _
vbTab & vbTab & "GETDATE() " & vbCrLf & _
vbTab & "FROM " & vbCrLf & _
vbTab & vbTab & "ObleTia.dbo.tbStoreInfo si, " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrder o " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJTransaction t " & vbCrLf & _
vbTab & "ON" & vbTab & "o.ejt_nid=t.ejt_nid " & vbCrLf & _
vbTab & "WHERE " & vbCrLf & _
vbTab & vbTab & "(o.ejo_bPaid = 1) " & vbCrLf & _
vbTab & "AND" & vbTab & "(ISNULL(o.IsSynced,0) = 99) " & vbCrLf & _
") " & vbCrLf & _
"--------------------------------------- " & vbCrLf & _
"-- ITEMS " & vbCrLf & _
"--------------------------------------- " & vbCrLf & _
"INSERT INTO " & _
"ObleTia.dbo.tbSalesMain " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "RecordType, " & vbCrLf & _
vbTab & "TransactionID, " & vbCrLf & _
vbTab & "EntityID, " & vbCrLf & _
vbTab & "RegisterID, " & vbCrLf & _
vbTab & "PLUCodeID, " & vbCrLf & _
vbTab & "PLUCode, " & vbCrLf & _
vbTab & "PollDate, " & vbCrLf & _
vbTab & "PollCount, " & vbCrLf & _
vbTab & "PollAmount, " & vbCrLf & _
vbTab & "ClerkID, " & vbCrLf & _
vbTab & "ClerkName, " & vbCrLf & _
vbTab & "CustomerID, " & vbCrLf & _
vbTab & "Synced, " & vbCrLf & _
vbTab & "SequenceNo, " & vbCrLf & _
vbTab & "ApplyTax, " & vbCrLf & _
vbTab & "DateAdded " & vbCrLf & _
") " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "SELECT " & vbCrLf & _
vbTab & vbTab & "'I', " & vbCrLf & _
vbTab & vbTab & "od.ejt_nID, " & vbCrLf & _
vbTab & vbTab & "si.StoreID, " & vbCrLf & _
vbTab & vbTab & "si.RegisterID, " & vbCrLf & _
vbTab & vbTab & "od.plu_nPLU, " & vbCrLf & _
vbTab & vbTab & "od.plu_sDescription, " & vbCrLf & _
vbTab & vbTab & "LEFT(CONVERT(VARCHAR,POLLDATEFIELD,113),20), " & vbCrLf & _
vbTab & vbTab & "od.ejod_nReceiptQuantity, " & vbCrLf & _
vbTab & vbTab & "od.ejod_mAmount, " & vbCrLf & _
vbTab & vbTab & "t.ejt_nCashierID," & vbTab & vbTab & vbTab & vbTab & "-- ClerkID " & vbCrLf & _
vbTab & vbTab & "t.empl_sCashierName," & vbTab & vbTab & vbTab & "-- ClerkName " & vbCrLf & _
vbTab & vbTab & "0," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- CustomerID " & vbCrLf & _
vbTab & vbTab & "99," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- Synced " & vbCrLf & _
vbTab & vbTab & "od.ordd_nsequence, " & vbCrLf & _
vbTab & vbTab & "(CASE " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN dest_nid = 1 THEN od.TAXFIELD_EATIN " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN dest_nid = 2 THEN od.TAXFIELD_TAKEOUT " & vbCrLf & _
vbTab & vbTab & vbTab & "ELSE od.TAXFIELD_DEFAULT " & vbCrLf & _
vbTab & vbTab & "END), " & vbCrLf & _
vbTab & vbTab & "GETDATE() " & vbCrLf & _
vbTab & "FROM " & vbCrLf & _
vbTab & vbTab & "ObleTia.dbo.tbStoreInfo si, " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrder o " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrderDetail od " & vbCrLf & _
vbTab & "ON" & vbTab & "od.ejt_nid=o.ejt_nid " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJTransaction t " & vbCrLf & _
vbTab & "ON" & vbTab & "o.ejt_nid=t.ejt_nid " & vbCrLf & _
vbTab & "WHERE " & vbCrLf & _
vbTab & vbTab & "(o.ejo_bTraining = 0) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bAllVoid = 0) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bPaid = 1) " & vbCrLf & _
vbTab & "AND" & vbTab & "(ISNULL(o.IsSynced,0) = 99) " & vbCrLf & _
vbTab & "AND" & vbTab & "(od.odt_nOrderDetailTypeID = 1) -- plu " & vbCrLf & _
vbTab & "AND" & vbTab & "(ISNULL(od.ejodc_nOrderDetailCategoryID,1) = 1) " & _
"-- regular type, 2 = void, 3 = error correction " & vbCrLf & _
vbTab & "AND" & vbTab & "(ISNULL(od.ejod_bPromo,0) <> 1) -- Not Promotion " & vbCrLf & _
") " & vbCrLf & _
"------------------------------------------- " & vbCrLf & _
"-- VOID ITEMS " & vbCrLf & _
"------------------------------------------- " & vbCrLf & _
"INSERT INTO ObleTia.dbo.tbSalesMain( " & vbCrLf & _
vbTab & "RecordType, " & vbCrLf & _
vbTab & "TransactionID, " & vbCrLf & _
vbTab & "RecordSubType, " & vbCrLf & _
vbTab & "SubTypeDescription, " & vbCrLf & _
vbTab & "EntityID, " & vbCrLf & _
vbTab & "RegisterID, " & vbCrLf & _
vbTab & "PLUCodeID, " & vbCrLf & _
vbTab & "PLUCode, " & vbCrLf & _
vbTab & "PollDate, " & vbCrLf & _
vbTab & "PollCount, " & vbCrLf & _
vbTab & "PollAmount, " & vbCrLf & _
vbTab & "ClerkID, " & vbCrLf & _
vbTab & "ClerkName, " & vbCrLf & _
vbTab & "CustomerID, " & vbCrLf & _
vbTab & "Synced, " & vbCrLf & _
vbTab & "SequenceNo, " & vbCrLf & _
vbTab & "ApplyTax, " & vbCrLf & _
vbTab & "DateAdded " & vbCrLf & _
") " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "SELECT " & vbCrLf & _
vbTab & vbTab & "'F', " & vbCrLf & _
vbTab & vbTab & "od.ejt_nID, " & vbCrLf & _
vbTab & vbTab & "'V', " & vbCrLf & _
vbTab & vbTab & "'ItemVoid', " & vbCrLf & _
vbTab & vbTab & "si.StoreID, " & vbCrLf & _
vbTab & vbTab & "si.RegisterID, " & vbCrLf & _
vbTab & vbTab & "od.plu_nPLU, " & vbCrLf & _
vbTab & vbTab & "odc.ejodc_sDescription, " & vbCrLf & _
vbTab & vbTab & "LEFT(CONVERT(VARCHAR,POLLDATEFIELD,113),20), " & vbCrLf & _
vbTab & vbTab & "od.ejod_nReceiptQuantity, " & vbCrLf & _
vbTab & vbTab & "od.ejod_mAmount, " & vbCrLf & _
vbTab & vbTab & "t.ejt_nCashierID," & vbTab & vbTab & vbTab & vbTab & "-- ClerkID " & vbCrLf & _
vbTab & vbTab & "t.empl_sCashierName," & vbTab & vbTab & vbTab & "-- ClerkName " & vbCrLf & _
vbTab & vbTab & "0," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- CustomerID " & vbCrLf & _
vbTab & vbTab & "99," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- Synced " & vbCrLf & _
vbTab & vbTab & "od.ordd_nsequence, " & vbCrLf & _
vbTab & vbTab & "(CASE " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN dest_nid = 1 THEN od.TAXFIELD_EATIN " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN dest_nid = 2 THEN od.TAXFIELD_TAKEOUT " & vbCrLf & _
vbTab & vbTab & vbTab & "ELSE od.TAXFIELD_DEFAULT " & vbCrLf & _
vbTab & vbTab & "END), " & vbCrLf & _
vbTab & vbTab & "GETDATE() " & vbCrLf & _
vbTab & "FROM " & vbCrLf & _
vbTab & vbTab & "ObleTia.dbo.tbStoreInfo si, " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrder o " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJTransaction t " & vbCrLf & _
vbTab & "ON" & vbTab & "o.ejt_nid=t.ejt_nid " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrderDetail od " & vbCrLf & _
vbTab & "ON" & vbTab & "o.ejt_nid=od.ejt_nid " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrderDetailCategory odc " & vbCrLf & _
vbTab & "ON" & vbTab & "ISNULL(od.ejodc_nOrderDetailCategoryID,1)=ISNULL(odc.ejodc_nOrderDetailCategoryID,1) " & vbCrLf & _
vbTab & "WHERE " & vbCrLf & _
vbTab & vbTab & "(o.ejo_bTraining = 0) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bAllVoid = 0) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bPaid = 1) " & vbCrLf & _
vbTab & "AND" & vbTab & "(ISNULL(o.IsSynced,0) = 99) " & vbCrLf & _
vbTab & "AND" & vbTab & "(od.odt_nOrderDetailTypeID = 1) -- plu " & vbCrLf & _
vbTab & "AND" & vbTab & "(ISNULL(od.ejodc_nOrderDetailCategoryID,1) IN (2,3)) -- 1 = regular type, 2 = void, 3 = error correction " & vbCrLf & _
vbTab & "AND" & vbTab & "(od.ejod_nReceiptQuantity <> 0) " & vbCrLf & _
") " & vbCrLf & _
"------------------------------------------- " & vbCrLf & _
"-- REFUNDS " & vbCrLf & _
"------------------------------------------- " & vbCrLf & _
"INSERT INTO ObleTia.dbo.tbSalesMain( " & vbCrLf & _
vbTab & "RecordType, " & vbCrLf & _
vbTab & "TransactionID, " & vbCrLf & _
vbTab & "RecordSubType, " & vbCrLf & _
vbTab & "SubTypeDescription, " & vbCrLf & _
vbTab & "EntityID, " & vbCrLf & _
vbTab & "RegisterID, " & vbCrLf & _
vbTab & "PollDate, " & vbCrLf & _
vbTab & "PollCount, " & vbCrLf & _
vbTab & "PollAmount, " & vbCrLf & _
vbTab & "ClerkID, " & vbCrLf & _
vbTab & "ClerkName, " & vbCrLf & _
vbTab & "CustomerID, " & vbCrLf & _
vbTab & "Synced, " & vbCrLf & _
vbTab & "DateAdded " & vbCrLf & _
") " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "SELECT " & vbCrLf & _
vbTab & vbTab & "'F', " & vbCrLf & _
vbTab & vbTab & "o.ejt_nID, " & vbCrLf & _
vbTab & vbTab & "'Refund', " & vbCrLf & _
vbTab & vbTab & "'Refund', " & vbCrLf & _
vbTab & vbTab & "si.StoreID, " & vbCrLf & _
vbTab & vbTab & "si.RegisterID, " & vbCrLf & _
vbTab & vbTab & "LEFT(CONVERT(VARCHAR,POLLDATEFIELD,113),20), " & vbCrLf & _
vbTab & vbTab & "1, " & vbCrLf & _
vbTab & vbTab & "o.ejo_mSubTotal, " & vbCrLf & _
vbTab & vbTab & "t.ejt_nCashierID," & vbTab & vbTab & vbTab & vbTab & "-- ClerkID " & vbCrLf & _
vbTab & vbTab & "t.empl_sCashierName," & vbTab & vbTab & vbTab & "-- ClerkName " & vbCrLf & _
vbTab & vbTab & "0," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- CustomerID " & vbCrLf & _
vbTab & vbTab & "99," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- Synced " & vbCrLf & _
vbTab & vbTab & "GETDATE() " & vbCrLf & _
vbTab & "FROM " & vbCrLf & _
vbTab & vbTab & "ObleTia.dbo.tbStoreInfo si, " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrder o " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJTransaction t " & vbCrLf & _
vbTab & "ON" & vbTab & "o.ejt_nid=t.ejt_nid " & vbCrLf & _
vbTab & "WHERE " & vbCrLf & _
vbTab & vbTab & "(o.ejo_bTraining = 0) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bAllVoid = 0) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bPaid = 1) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_mSubTotal < 0)" & vbTab & "-- If < 0, then mark as a refund " & vbCrLf & _
vbTab & "AND" & vbTab & "(ISNULL(o.IsSynced,0) = 99) " & vbCrLf & _
") " & vbCrLf & _
" " & vbCrLf & _
"------------------------------------------- " & vbCrLf & _
"-- OVERRINGS " & vbCrLf & _
"------------------------------------------- " & vbCrLf & _
"INSERT INTO ObleTia.dbo.tbSalesMain( " & vbCrLf & _
vbTab & "RecordType, " & vbCrLf & _
vbTab & "TransactionID, " & vbCrLf & _
vbTab & "RecordSubType, " & vbCrLf & _
vbTab & "SubTypeDescription, " & vbCrLf & _
vbTab & "EntityID, " & vbCrLf & _
vbTab & "RegisterID, " & vbCrLf & _
vbTab & "PollDate, " & vbCrLf & _
vbTab & "PollCount, " & vbCrLf & _
vbTab & "PollAmount, " & vbCrLf & _
vbTab & "ClerkID, " & vbCrLf & _
vbTab & "ClerkName, " & vbCrLf & _
vbTab & "CustomerID, " & vbCrLf & _
vbTab & "Synced, " & vbCrLf & _
vbTab & "DateAdded " & vbCrLf & _
") " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "SELECT " & vbCrLf & _
vbTab & vbTab & "'F', " & vbCrLf & _
vbTab & vbTab & "o.ejt_nID, " & vbCrLf & _
vbTab & vbTab & "'Overring', " & vbCrLf & _
vbTab & vbTab & "'Overring', " & vbCrLf & _
vbTab & vbTab & "si.StoreID, " & vbCrLf & _
vbTab & vbTab & "si.RegisterID, " & vbCrLf & _
vbTab & vbTab & "LEFT(CONVERT(VARCHAR,POLLDATEFIELD,113),20), " & vbCrLf & _
vbTab & vbTab & "1, " & vbCrLf & _
vbTab & vbTab & "o.ejo_mSubTotal, " & vbCrLf & _
vbTab & vbTab & "t.ejt_nCashierID," & vbTab & vbTab & vbTab & vbTab & "-- ClerkID " & vbCrLf & _
vbTab & vbTab & "t.empl_sCashierName," & vbTab & vbTab & vbTab & "-- ClerkName " & vbCrLf & _
vbTab & vbTab & "0," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- CustomerID " & vbCrLf & _
vbTab & vbTab & "99," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- Synced " & vbCrLf & _
vbTab & vbTab & "GETDATE() " & vbCrLf & _
vbTab & "FROM " & vbCrLf & _
vbTab & vbTab & "ObleTia.dbo.tbStoreInfo si, " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrder o " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJTransaction t " & vbCrLf & _
vbTab & "ON" & vbTab & "o.ejt_nid=t.ejt_nid " & vbCrLf & _
vbTab & "WHERE " & vbCrLf & _
vbTab & vbTab & "(o.ejo_bTraining = 0) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bAllVoid = 0) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bPaid = 1) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bOverring = 1) " & vbCrLf & _
vbTab & "AND" & vbTab & "(ISNULL(o.IsSynced,0) = 99) " & vbCrLf & _
") " & vbCrLf & _
" " & vbCrLf & _
"------------------------------------------- " & vbCrLf & _
"-- TAX RECORDS " & vbCrLf & _
"------------------------------------------- " & vbCrLf & _
"INSERT INTO " & _
"ObleTia.dbo.tbSalesMain " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "RecordType, " & vbCrLf & _
vbTab & "TransactionID, " & vbCrLf & _
vbTab & "RecordSubType, " & vbCrLf & _
vbTab & "SubTypeDescription, " & vbCrLf & _
vbTab & "EntityID, " & vbCrLf & _
vbTab & "RegisterID, " & vbCrLf & _
vbTab & "PLUCodeID, " & vbCrLf & _
vbTab & "PLUCode, " & vbCrLf & _
vbTab & "PollDate, " & vbCrLf & _
vbTab & "PollCount, " & vbCrLf & _
vbTab & "PollAmount, " & vbCrLf & _
vbTab & "ClerkID, " & vbCrLf & _
vbTab & "ClerkName, " & vbCrLf & _
vbTab & "CustomerID, " & vbCrLf & _
vbTab & "Synced, " & vbCrLf & _
vbTab & "DateAdded " & vbCrLf & _
") " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "SELECT " & vbCrLf & _
vbTab & vbTab & "'F', " & vbCrLf & _
vbTab & vbTab & "ot.ejt_nID, " & vbCrLf & _
vbTab & vbTab & "'T', " & vbCrLf & _
vbTab & vbTab & "'TaxAmount', " & vbCrLf & _
vbTab & vbTab & "si.StoreID, " & vbCrLf & _
vbTab & vbTab & "si.RegisterID, " & vbCrLf & _
vbTab & vbTab & "ot.finc_nFinalizeCodeID, " & vbCrLf & _
vbTab & vbTab & "ot.finc_sDescription, " & vbCrLf & _
vbTab & vbTab & "LEFT(CONVERT(VARCHAR,POLLDATEFIELD,113),20), " & vbCrLf & _
vbTab & vbTab & "0, " & vbCrLf & _
vbTab & vbTab & "ot.ejot_mAmount, " & vbCrLf & _
vbTab & vbTab & "t.ejt_nCashierID," & vbTab & vbTab & vbTab & vbTab & "-- ClerkID " & vbCrLf & _
vbTab & vbTab & "t.empl_sCashierName," & vbTab & vbTab & vbTab & "-- ClerkName " & vbCrLf & _
vbTab & vbTab & "0," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- CustomerID " & vbCrLf & _
vbTab & vbTab & "99," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- Synced " & vbCrLf & _
vbTab & vbTab & "GETDATE() " & vbCrLf & _
vbTab & "FROM " & vbCrLf & _
vbTab & vbTab & "ObleTia.dbo.tbStoreInfo si, " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrder o " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJTransaction t " & vbCrLf & _
vbTab & "ON" & vbTab & "o.ejt_nid=t.ejt_nid " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrderTender ot " & vbCrLf & _
vbTab & "ON" & vbTab & "o.ejt_nid=ot.ejt_nid " & vbCrLf & _
vbTab & "WHERE " & vbCrLf & _
vbTab & vbTab & "(o.ejo_bTraining = 0) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bAllVoid = 0) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bPaid = 1) " & vbCrLf & _
vbTab & "AND" & vbTab & "(ISNULL(o.IsSynced,0) = 99) " & vbCrLf & _
vbTab & "AND" & vbTab & "(ot.finc_sDescription = 'GST') --GST " & vbCrLf & _
") " & vbCrLf & _
"------------------------------------------- " & vbCrLf & _
"-- DISCOUNTS " & vbCrLf & _
"------------------------------------------- " & vbCrLf & _
"INSERT INTO " & _
"ObleTia.dbo.tbSalesMain " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "RecordType, " & vbCrLf & _
vbTab & "TransactionID, " & vbCrLf & _
vbTab & "RecordSubType, " & vbCrLf & _
vbTab & "SubTypeDescription, " & vbCrLf & _
vbTab & "EntityID, " & vbCrLf & _
vbTab & "RegisterID, " & vbCrLf & _
vbTab & "PLUCodeID, " & vbCrLf & _
vbTab & "PLUCode, " & vbCrLf & _
vbTab & "PollDate, " & vbCrLf & _
vbTab & "PollCount, " & vbCrLf & _
vbTab & "PollAmount, " & vbCrLf & _
vbTab & "ClerkID, " & vbCrLf & _
vbTab & "ClerkName, " & vbCrLf & _
vbTab & "CustomerID, " & vbCrLf & _
vbTab & "Synced, " & vbCrLf & _
vbTab & "DateAdded " & vbCrLf & _
") " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "SELECT " & vbCrLf & _
vbTab & vbTab & "'F', " & vbCrLf & _
vbTab & vbTab & "o.ejt_nID, " & vbCrLf & _
vbTab & vbTab & "'D', " & vbCrLf & _
vbTab & vbTab & "'Discount', " & vbCrLf & _
vbTab & vbTab & "si.StoreID, " & vbCrLf & _
vbTab & vbTab & "si.RegisterID, " & vbCrLf & _
vbTab & vbTab & "odb.desc_nID, " & vbCrLf & _
vbTab & vbTab & "odb.desc_sDescription, " & vbCrLf & _
vbTab & vbTab & "LEFT(CONVERT(VARCHAR,POLLDATEFIELD,113),20), " & vbCrLf & _
vbTab & vbTab & "odb.ejod_nReceiptQuantity, " & vbCrLf & _
vbTab & vbTab & "odb.ejod_mAmount, " & vbCrLf & _
vbTab & vbTab & "t.ejt_nCashierID," & vbTab & vbTab & vbTab & vbTab & "-- ClerkID " & vbCrLf & _
vbTab & vbTab & "t.empl_sCashierName," & vbTab & vbTab & vbTab & "-- ClerkName " & vbCrLf & _
vbTab & vbTab & "0," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- CustomerID " & vbCrLf & _
vbTab & vbTab & "99," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- Synced " & vbCrLf & _
vbTab & vbTab & "GETDATE() " & vbCrLf & _
vbTab & "FROM " & vbCrLf & _
vbTab & vbTab & "ObleTia.dbo.tbStoreInfo si, " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrder o " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJTransaction t " & vbCrLf & _
vbTab & "ON" & vbTab & "o.ejt_nid=t.ejt_nid " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrderDetail oda " & vbCrLf & _
vbTab & "ON" & vbTab & "o.ejt_nid = oda.ejt_nid " & vbCrLf & _
vbTab & "AND" & vbTab & "oda.odt_nOrderDetailTypeID = 8 " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrderDetail odb " & vbCrLf & _
vbTab & "ON" & vbTab & "o.ejt_nid = odb.ejt_nid " & vbCrLf & _
vbTab & "AND" & vbTab & "odb.ejt_nid = oda.ejt_nid " & vbCrLf & _
vbTab & "AND" & vbTab & "odb.ordd_nSequence = oda.ordd_nSequence + 1 " & vbCrLf & _
vbTab & "WHERE " & vbCrLf & _
vbTab & vbTab & "(o.ejo_bTraining = 0) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bAllVoid = 0) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bPaid = 1) " & vbCrLf & _
vbTab & "AND" & vbTab & "(ISNULL(o.IsSynced,0) = 99) " & vbCrLf & _
") " & vbCrLf & _
"-------------------------------------------------- " & vbCrLf & _
"-- ALL VOIDS " & vbCrLf & _
"-------------------------------------------------- " & vbCrLf & _
"INSERT INTO ObleTia.dbo.tbSalesMain( " & vbCrLf & _
vbTab & "RecordType, " & vbCrLf & _
vbTab & "TransactionID, " & vbCrLf & _
vbTab & "RecordSubType, " & vbCrLf & _
vbTab & "SubTypeDescription, " & vbCrLf & _
vbTab & "EntityID, " & vbCrLf & _
vbTab & "RegisterID, " & vbCrLf & _
vbTab & "PLUCodeID, " & vbCrLf & _
vbTab & "PLUCode, " & vbCrLf & _
vbTab & "PollDate, " & vbCrLf & _
vbTab & "PollCount, " & vbCrLf & _
vbTab & "PollAmount, " & vbCrLf & _
vbTab & "ClerkID, " & vbCrLf & _
vbTab & "ClerkName, " & vbCrLf & _
vbTab & "CustomerID, " & vbCrLf & _
vbTab & "Synced, " & vbCrLf & _
vbTab & "DateAdded " & vbCrLf & _
") " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "SELECT " & vbCrLf & _
vbTab & vbTab & "'C', " & vbCrLf & _
vbTab & vbTab & "o.ejt_nID, " & vbCrLf & _
vbTab & vbTab & "'A', -- All Voids " & vbCrLf & _
vbTab & vbTab & "'AllVoids', " & vbCrLf & _
vbTab & vbTab & "si.StoreID, " & vbCrLf & _
vbTab & vbTab & "si.RegisterID, " & vbCrLf & _
vbTab & vbTab & "0, " & vbCrLf & _
vbTab & vbTab & "'All Void', " & vbCrLf & _
vbTab & vbTab & "LEFT(CONVERT(VARCHAR,POLLDATEFIELD,113),20), " & vbCrLf & _
vbTab & vbTab & "0," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- PollCount " & vbCrLf & _
vbTab & vbTab & "o.ejo_mSubTotal," & vbTab & vbTab & "-- PollAmount " & vbCrLf & _
vbTab & vbTab & "t.ejt_nCashierID," & vbTab & vbTab & "-- ClerkID " & vbCrLf & _
vbTab & vbTab & "t.empl_sCashierName," & vbTab & "-- ClerkName " & vbCrLf & _
vbTab & vbTab & "0," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- CustomerID " & vbCrLf & _
vbTab & vbTab & "99," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- Synced " & vbCrLf & _
vbTab & vbTab & "GETDATE() " & vbCrLf & _
vbTab & "FROM " & vbCrLf & _
vbTab & vbTab & "ObleTia.dbo.tbStoreInfo si, " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrder o " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJTransaction t " & vbCrLf & _
vbTab & "ON" & vbTab & "o.ejt_nid=t.ejt_nid " & vbCrLf & _
vbTab & "WHERE " & vbCrLf & _
vbTab & vbTab & "(o.ejo_bPaid = 1) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bAllVoid = 1) " & vbCrLf & _
vbTab & "AND" & vbTab & "(ISNULL(o.IsSynced,0) = 99) " & vbCrLf & _
") " & vbCrLf & _
"------------------------------------------- " & vbCrLf & _
"-- TRAINING MODE " & vbCrLf & _
"------------------------------------------- " & vbCrLf & _
"INSERT INTO " & _
"ObleTia.dbo.tbSalesMain " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "RecordType, " & vbCrLf & _
vbTab & "TransactionID, " & vbCrLf & _
vbTab & "RecordSubType, " & vbCrLf & _
vbTab & "SubTypeDescription, " & vbCrLf & _
vbTab & "EntityID, " & vbCrLf & _
vbTab & "RegisterID, " & vbCrLf & _
vbTab & "PLUCodeID, " & vbCrLf & _
vbTab & "PLUCode, " & vbCrLf & _
vbTab & "PollDate, " & vbCrLf & _
vbTab & "PollCount, " & vbCrLf & _
vbTab & "PollAmount, " & vbCrLf & _
vbTab & "ClerkID, " & vbCrLf & _
vbTab & "ClerkName, " & vbCrLf & _
vbTab & "CustomerID, " & vbCrLf & _
vbTab & "Synced, " & vbCrLf & _
vbTab & "DateAdded " & vbCrLf & _
") " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "SELECT " & vbCrLf & _
vbTab & vbTab & "'C', " & vbCrLf & _
vbTab & vbTab & "o.ejt_nID, " & vbCrLf & _
vbTab & vbTab & "'M', -- Training " & vbCrLf & _
vbTab & vbTab & "'Training', " & vbCrLf & _
vbTab & vbTab & "si.StoreID, " & vbCrLf & _
vbTab & vbTab & "si.RegisterID, " & vbCrLf & _
vbTab & vbTab & "0, " & vbCrLf & _
vbTab & vbTab & "'Training', " & vbCrLf & _
vbTab & vbTab & "LEFT(CONVERT(VARCHAR,POLLDATEFIELD,113),20), " & vbCrLf & _
vbTab & vbTab & "0," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- PollCount " & vbCrLf & _
vbTab & vbTab & "o.ejo_mSubTotal," & vbTab & vbTab & "-- PollAmount " & vbCrLf & _
vbTab & vbTab & "t.ejt_nCashierID," & vbTab & vbTab & "-- ClerkID " & vbCrLf & _
vbTab & vbTab & "t.empl_sCashierName," & vbTab & "-- ClerkName " & vbCrLf & _
vbTab & vbTab & "0," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- CustomerID " & vbCrLf & _
vbTab & vbTab & "99," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- Synced " & vbCrLf & _
vbTab & vbTab & "GETDATE() " & vbCrLf & _
vbTab & "FROM " & vbCrLf & _
vbTab & vbTab & "ObleTia.dbo.tbStoreInfo si, " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrder o " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJTransaction t " & vbCrLf & _
vbTab & "ON" & vbTab & "o.ejt_nid=t.ejt_nid " & vbCrLf & _
vbTab & "WHERE " & vbCrLf & _
vbTab & vbTab & "(o.ejo_bPaid = 1) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bTraining = 1) " & vbCrLf & _
vbTab & "AND" & vbTab & "(ISNULL(o.IsSynced,0) = 99) " & vbCrLf & _
") " & vbCrLf & _
"---------------------------------------- " & vbCrLf & _
"-- WASTE " & vbCrLf & _
"---------------------------------------- " & vbCrLf & _
"INSERT INTO " & _
"ObleTia.dbo.tbSalesMain " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "RecordType, " & vbCrLf & _
vbTab & "TransactionID, " & vbCrLf & _
vbTab & "RecordSubType, " & vbCrLf & _
vbTab & "SubTypeDescription, " & vbCrLf & _
vbTab & "EntityID, " & vbCrLf & _
vbTab & "RegisterID, " & vbCrLf & _
vbTab & "PLUCodeID, " & vbCrLf & _
vbTab & "PLUCode, " & vbCrLf & _
vbTab & "PollDate, " & vbCrLf & _
vbTab & "PollCount, " & vbCrLf & _
vbTab & "PollAmount, " & vbCrLf & _
vbTab & "ClerkID, " & vbCrLf & _
vbTab & "ClerkName, " & vbCrLf & _
vbTab & "CustomerID, " & vbCrLf & _
vbTab & "Synced, " & vbCrLf & _
vbTab & "SequenceNo, " & vbCrLf & _
vbTab & "ApplyTax, " & vbCrLf & _
vbTab & "DateAdded " & vbCrLf & _
") " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "SELECT " & vbCrLf & _
vbTab & vbTab & "'F', " & vbCrLf & _
vbTab & vbTab & "o.ejt_nID, " & vbCrLf & _
vbTab & vbTab & "'W', " & vbCrLf & _
vbTab & vbTab & "'Waste', " & vbCrLf & _
vbTab & vbTab & "si.StoreID, " & vbCrLf & _
vbTab & vbTab & "si.RegisterID, " & vbCrLf & _
vbTab & vbTab & "od.plu_nPLU, " & vbCrLf & _
vbTab & vbTab & "od.plu_sDescription, " & vbCrLf & _
vbTab & vbTab & "LEFT(CONVERT(VARCHAR,POLLDATEFIELD,113),20), " & vbCrLf & _
vbTab & vbTab & "od.ejod_nReceiptQuantity, " & vbCrLf & _
vbTab & vbTab & "od.ejod_mAmount, " & vbCrLf & _
vbTab & vbTab & "t.ejt_nCashierID," & vbTab & vbTab & vbTab & vbTab & "-- ClerkID " & vbCrLf & _
vbTab & vbTab & "t.empl_sCashierName," & vbTab & vbTab & vbTab & "-- ClerkName " & vbCrLf & _
vbTab & vbTab & "0," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- CustomerID " & vbCrLf & _
vbTab & vbTab & "99," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- Synced " & vbCrLf & _
vbTab & vbTab & "od.ordd_nsequence, " & vbCrLf & _
vbTab & vbTab & "(CASE " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN dest_nid = 1 THEN TAXFIELD_EATIN " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN dest_nid = 2 THEN TAXFIELD_TAKEOUT " & vbCrLf & _
vbTab & vbTab & vbTab & " ELSE TAXFIELD_DEFAULT " & vbCrLf & _
vbTab & vbTab & "END), " & vbCrLf & _
vbTab & vbTab & "GETDATE() " & vbCrLf & _
vbTab & "FROM " & vbCrLf & _
vbTab & vbTab & "ObleTia.dbo.tbStoreInfo si, " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrder o " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrderDetail od " & vbCrLf & _
vbTab & "ON" & vbTab & "od.ejt_nid=o.ejt_nid " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJTransaction t " & vbCrLf & _
vbTab & "ON" & vbTab & "o.ejt_nid=t.ejt_nid " & vbCrLf & _
vbTab & "WHERE " & vbCrLf & _
vbTab & vbTab & "(o.ejo_bTraining = 0) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bAllVoid = 0) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bWaste = 1) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bPaid = 1) " & vbCrLf & _
vbTab & "AND" & vbTab & "(ISNULL(o.IsSynced,0) = 99) " & vbCrLf & _
vbTab & "AND" & vbTab & "(od.odt_nOrderDetailTypeID = 1)" & vbTab & vbTab & vbTab & vbTab & vbTab & "-- plu " & vbCrLf & _
vbTab & "AND" & vbTab & "(ISNULL(od.ejodc_nOrderDetailCategoryID,1) = 1)" & vbTab & "-- regular type, 2 = void, 3 = error correction " & vbCrLf & _
") " & vbCrLf & _
"------------------------------------ " & vbCrLf & _
"-- PROMO " & vbCrLf & _
"------------------------------------ " & vbCrLf & _
"INSERT INTO " & _
"ObleTia.dbo.tbSalesMain " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "RecordType, " & vbCrLf & _
vbTab & "TransactionID, " & vbCrLf & _
vbTab & "RecordSubType, " & vbCrLf & _
vbTab & "SubTypeDescription, " & vbCrLf & _
vbTab & "EntityID, " & vbCrLf & _
vbTab & "RegisterID, " & vbCrLf & _
vbTab & "PLUCodeID, " & vbCrLf & _
vbTab & "PLUCode, " & vbCrLf & _
vbTab & "PollDate, " & vbCrLf & _
vbTab & "PollCount, " & vbCrLf & _
vbTab & "PollAmount, " & vbCrLf & _
vbTab & "ClerkID, " & vbCrLf & _
vbTab & "ClerkName, " & vbCrLf & _
vbTab & "CustomerID, " & vbCrLf & _
vbTab & "Synced, " & vbCrLf & _
vbTab & "SequenceNo, " & vbCrLf & _
vbTab & "ApplyTax, " & vbCrLf & _
vbTab & "DateAdded " & vbCrLf & _
") " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "SELECT " & vbCrLf & _
vbTab & vbTab & "'F', " & vbCrLf & _
vbTab & vbTab & "o.ejt_nID, " & vbCrLf & _
vbTab & vbTab & "'F', " & vbCrLf & _
vbTab & vbTab & "'Free', " & vbCrLf & _
vbTab & vbTab & "si.StoreID, " & vbCrLf & _
vbTab & vbTab & "si.RegisterID, " & vbCrLf & _
vbTab & vbTab & "od.plu_nPLU, " & vbCrLf & _
vbTab & vbTab & "od.plu_sDescription, " & vbCrLf & _
vbTab & vbTab & "LEFT(CONVERT(VARCHAR,POLLDATEFIELD,113),20), " & vbCrLf & _
vbTab & vbTab & "od.ejod_nReceiptQuantity, " & vbCrLf & _
vbTab & vbTab & "od.ejod_mAmount, " & vbCrLf & _
vbTab & vbTab & "t.ejt_nCashierID," & vbTab & vbTab & vbTab & vbTab & "-- ClerkID " & vbCrLf & _
vbTab & vbTab & "t.empl_sCashierName," & vbTab & vbTab & vbTab & "-- ClerkName " & vbCrLf & _
vbTab & vbTab & "0," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- CustomerID " & vbCrLf & _
vbTab & vbTab & "99," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- Synced " & vbCrLf & _
vbTab & vbTab & "od.ordd_nsequence, " & vbCrLf & _
vbTab & vbTab & "(CASE " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN dest_nid = 1 THEN TAXFIELD_EATIN " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN dest_nid = 2 THEN TAXFIELD_TAKEOUT " & vbCrLf & _
vbTab & vbTab & vbTab & " ELSE TAXFIELD_DEFAULT " & vbCrLf & _
vbTab & vbTab & "END), " & vbCrLf & _
vbTab & vbTab & "GETDATE() " & vbCrLf & _
vbTab & "FROM " & vbCrLf & _
vbTab & vbTab & "ObleTia.dbo.tbStoreInfo si, " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrder o " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrderDetail od " & vbCrLf & _
vbTab & "ON" & vbTab & "od.ejt_nid=o.ejt_nid " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJTransaction t " & vbCrLf & _
vbTab & "ON" & vbTab & "o.ejt_nid=t.ejt_nid " & vbCrLf & _
vbTab & "WHERE " & vbCrLf & _
vbTab & vbTab & "(o.ejo_bTraining = 0) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bAllVoid = 0) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bPaid = 1) " & vbCrLf & _
vbTab & "AND" & vbTab & "(ISNULL(o.IsSynced,0) = 99) " & vbCrLf & _
vbTab & "AND" & vbTab & "(od.odt_nOrderDetailTypeID = 1)" & vbTab & vbTab & "-- plu " & vbCrLf & _
vbTab & "AND" & vbTab & "(od.ejod_bPromo = 1)" & vbTab & vbTab & vbTab & vbTab & "-- Promotion " & vbCrLf & _
vbTab & "AND" & vbTab & "(ISNULL(od.ejodc_nOrderDetailCategoryID,1) = 1)" & vbTab & "-- regular type, 2 = void, 3 = error correction " & vbCrLf & _
vbTab & "AND" & vbTab & "(od.ejod_nReceiptQuantity <> 0) " & vbCrLf & _
") " & vbCrLf & _
" " & vbCrLf & _
"----------------------------------------- " & vbCrLf & _
"-- SPEED OF SERVICE " & vbCrLf & _
"----------------------------------------- " & vbCrLf & _
"INSERT INTO " & _
"ObleTia.dbo.tbSalesMain " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "RecordType, " & vbCrLf & _
vbTab & "TransactionID, " & vbCrLf & _
vbTab & "RecordSubType, " & vbCrLf & _
vbTab & "SubTypeDescription, " & vbCrLf & _
vbTab & "EntityID, " & vbCrLf & _
vbTab & "RegisterID, " & vbCrLf & _
vbTab & "PLUCodeID, " & vbCrLf & _
vbTab & "PLUCode, " & vbCrLf & _
vbTab & "PollDate, " & vbCrLf & _
vbTab & "PollCount, " & vbCrLf & _
vbTab & "PollAmount, " & vbCrLf & _
vbTab & "ClerkID, " & vbCrLf & _
vbTab & "ClerkName, " & vbCrLf & _
vbTab & "CustomerID, " & vbCrLf & _
vbTab & "Synced, " & vbCrLf & _
vbTab & "SequenceNo, " & vbCrLf & _
vbTab & "DateAdded " & vbCrLf & _
") " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "SELECT " & vbCrLf & _
vbTab & vbTab & "'S', " & vbCrLf & _
vbTab & vbTab & "o.ejt_nID, " & vbCrLf & _
vbTab & vbTab & "(CASE os.sost_nID " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN 1 THEN 'N'" & vbTab & vbTab & "-- New Order " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN 2 THEN 'F'" & vbTab & vbTab & "-- First Item " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN 3 THEN 'S'" & vbTab & vbTab & "-- DT Stored " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN 4 THEN 'K'" & vbTab & vbTab & "-- KVS First Item " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN 5 THEN 'R'" & vbTab & vbTab & "-- DT Recall " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN 6 THEN 'T'" & vbTab & vbTab & "-- Subtotal " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN 7 THEN 'A'" & vbTab & vbTab & "-- Tender " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN 8 THEN 'D'" & vbTab & vbTab & "-- Drawer Close " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN 9 THEN 'C'" & vbTab & vbTab & "-- DT Served " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN 10 THEN 'B'" & vbTab & "-- DT Bump " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN 11 THEN 'P'" & vbTab & "-- DT Park/Hold " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN 12 THEN 'C'" & vbTab & "-- DT Hold Served " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN 13 THEN 'C'" & vbTab & "-- FC Serve " & vbCrLf & _
vbTab & vbTab & vbTab & "ELSE 'M' " & vbCrLf & _
vbTab & vbTab & "END), " & vbCrLf & _
vbTab & vbTab & "sost.sost_sDescription, " & vbCrLf & _
vbTab & vbTab & "si.StoreID, " & vbCrLf & _
vbTab & vbTab & "si.RegisterID, " & vbCrLf & _
vbTab & vbTab & "os.sost_nID," & vbTab & vbTab & vbTab & vbTab & vbTab & "-- PLUCodeId " & vbCrLf & _
vbTab & vbTab & "LEFT(CONVERT(VARCHAR,os.ejso_dtTime,113),20)," & vbTab & "-- PLUCode " & vbCrLf & _
vbTab & vbTab & "LEFT(CONVERT(VARCHAR,POLLDATEFIELD,113),20)," & vbTab & "-- PollDate " & vbCrLf & _
vbTab & vbTab & "0," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- PollCount " & vbCrLf & _
vbTab & vbTab & "0," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- PollAmount " & vbCrLf & _
vbTab & vbTab & "t.ejt_nCashierID," & vbTab & vbTab & vbTab & vbTab & "-- ClerkID " & vbCrLf & _
vbTab & vbTab & "t.empl_sCashierName," & vbTab & vbTab & vbTab & "-- ClerkName " & vbCrLf & _
vbTab & vbTab & "0," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- CustomerID " & vbCrLf & _
vbTab & vbTab & "99," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- Synced " & vbCrLf & _
vbTab & vbTab & "0, " & vbCrLf & _
vbTab & vbTab & "GETDATE() " & vbCrLf & _
vbTab & "FROM " & vbCrLf & _
vbTab & vbTab & "ObleTia.dbo.tbStoreInfo si, " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrder o " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJTransaction t " & vbCrLf & _
vbTab & "ON" & vbTab & "o.ejt_nid=t.ejt_nid " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrderSpeed os " & vbCrLf & _
vbTab & "ON" & vbTab & "o.ejt_nid=os.ejt_nid " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.SpeedOfServiceType sost " & vbCrLf & _
vbTab & "ON" & vbTab & "os.sost_nID=sost.sost_nID " & vbCrLf & _
vbTab & "WHERE " & vbCrLf & _
vbTab & vbTab & "(o.ejo_bPaid = 1) " & vbCrLf & _
vbTab & "AND" & vbTab & "(ISNULL(o.IsSynced,0) = 99) " & vbCrLf & _
") " & vbCrLf & _
" " & vbCrLf & _
"----------------------------------------- " & vbCrLf & _
"-- GIFT CERTIFICATES " & vbCrLf & _
"----------------------------------------- " & vbCrLf & _
"INSERT INTO " & _
"ObleTia.dbo.tbSalesMain " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "RecordType, " & vbCrLf & _
vbTab & "TransactionID, " & vbCrLf & _
vbTab & "RecordSubType, " & vbCrLf & _
vbTab & "SubTypeDescription, " & vbCrLf & _
vbTab & "EntityID, " & vbCrLf & _
vbTab & "RegisterID, " & vbCrLf & _
vbTab & "PLUCodeID, " & vbCrLf & _
vbTab & "PLUCode, " & vbCrLf & _
vbTab & "PollDate, " & vbCrLf & _
vbTab & "PollCount, " & vbCrLf & _
vbTab & "PollAmount, " & vbCrLf & _
vbTab & "ClerkID, " & vbCrLf & _
vbTab & "ClerkName, " & vbCrLf & _
vbTab & "CustomerID, " & vbCrLf & _
vbTab & "Synced, " & vbCrLf & _
vbTab & "SequenceNo, " & vbCrLf & _
vbTab & "ApplyTax, " & vbCrLf & _
vbTab & "DateAdded " & vbCrLf & _
") " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "SELECT " & vbCrLf & _
vbTab & vbTab & "'F', " & vbCrLf & _
vbTab & vbTab & "o.ejt_nID, " & vbCrLf & _
vbTab & vbTab & "'P', " & vbCrLf & _
vbTab & vbTab & "'Payment', " & vbCrLf & _
vbTab & vbTab & "si.StoreID, " & vbCrLf & _
vbTab & vbTab & "si.RegisterID, " & vbCrLf & _
vbTab & vbTab & "0, " & vbCrLf & _
vbTab & vbTab & "odt.odt_sDescription, " & vbCrLf & _
vbTab & vbTab & "LEFT(CONVERT(VARCHAR,POLLDATEFIELD,113),20), " & vbCrLf & _
vbTab & vbTab & "SUM(od.ejod_nReceiptQuantity), " & vbCrLf & _
vbTab & vbTab & "SUM(od.ejod_mAmount), " & vbCrLf & _
vbTab & vbTab & "t.ejt_nCashierID," & vbTab & vbTab & vbTab & vbTab & "-- ClerkID " & vbCrLf & _
vbTab & vbTab & "t.empl_sCashierName," & vbTab & vbTab & vbTab & "-- ClerkName " & vbCrLf & _
vbTab & vbTab & "0," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- CustomerID " & vbCrLf & _
vbTab & vbTab & "99," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- Synced " & vbCrLf & _
vbTab & vbTab & "0, " & vbCrLf & _
vbTab & vbTab & "(CASE " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN dest_nid = 1 THEN TAXFIELD_EATIN " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN dest_nid = 2 THEN TAXFIELD_TAKEOUT " & vbCrLf & _
vbTab & vbTab & vbTab & " ELSE TAXFIELD_DEFAULT " & vbCrLf & _
vbTab & vbTab & "END), " & vbCrLf & _
vbTab & vbTab & "GETDATE() " & vbCrLf & _
vbTab & "FROM " & vbCrLf & _
vbTab & vbTab & "ObleTia.dbo.tbStoreInfo si, " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrder o " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJTransaction t " & vbCrLf & _
vbTab & "ON" & vbTab & "o.ejt_nid=t.ejt_nid " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrderDetail od " & vbCrLf & _
vbTab & "ON" & vbTab & "o.ejt_nid=od.ejt_nid " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrderDetailType odt " & vbCrLf & _
vbTab & "ON" & vbTab & "ISNULL(od.odt_nOrderDetailTypeID,1)=ISNULL(odt.odt_nOrderDetailTypeID,1) " & vbCrLf & _
vbTab & "AND" & vbTab & "odt.odt_nOrderDetailTypeID = 2 " & vbCrLf & _
vbTab & "WHERE " & vbCrLf & _
vbTab & vbTab & "(o.ejo_bTraining = 0) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bAllVoid = 0) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bPaid = 1) " & vbCrLf & _
vbTab & "AND" & vbTab & "(ISNULL(o.IsSynced,0) = 99) " & vbCrLf & _
vbTab & "AND" & vbTab & "(ISNULL(od.ejodc_nOrderDetailCategoryID,1) = 1)" & vbTab & "-- regular type, 2 = void, 3 = error correction " & vbCrLf & _
vbTab & "GROUP BY " & vbCrLf & _
vbTab & vbTab & "o.ejt_nID, " & vbCrLf & _
vbTab & vbTab & "si.StoreID, " & vbCrLf & _
vbTab & vbTab & "si.RegisterID, " & vbCrLf & _
vbTab & vbTab & "odt.odt_sDescription, " & vbCrLf & _
vbTab & vbTab & "LEFT(CONVERT(VARCHAR,POLLDATEFIELD,113),20), " & vbCrLf & _
vbTab & vbTab & "(CASE " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN dest_nid = 1 THEN TAXFIELD_EATIN " & vbCrLf & _
vbTab & vbTab & vbTab & "WHEN dest_nid = 2 THEN TAXFIELD_TAKEOUT " & vbCrLf & _
vbTab & vbTab & vbTab & " ELSE TAXFIELD_DEFAULT " & vbCrLf & _
vbTab & vbTab & "END), " & vbCrLf & _
vbTab & vbTab & "t.ejt_nCashierID, " & vbCrLf & _
vbTab & vbTab & "t.empl_sCashierName " & vbCrLf & _
vbTab & "HAVING " & vbCrLf & _
vbTab & vbTab & "SUM(od.ejod_mAmount) <> 0 " & vbCrLf & _
") " & vbCrLf & _
" " & vbCrLf & _
"----------------------------------------- " & vbCrLf & _
"-- PAYMENTS (EFT,CASH,CHANGE) " & vbCrLf & _
"----------------------------------------- " & vbCrLf & _
"INSERT INTO " & _
"ObleTia.dbo.tbSalesMain " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "RecordType, " & vbCrLf & _
vbTab & "TransactionID, " & vbCrLf & _
vbTab & "RecordSubType, " & vbCrLf & _
vbTab & "SubTypeDescription, " & vbCrLf & _
vbTab & "EntityID, " & vbCrLf & _
vbTab & "RegisterID, " & vbCrLf & _
vbTab & "PLUCodeID, " & vbCrLf & _
vbTab & "PLUCode, " & vbCrLf & _
vbTab & "PollDate, " & vbCrLf & _
vbTab & "PollCount, " & vbCrLf & _
vbTab & "PollAmount, " & vbCrLf & _
vbTab & "ClerkID, " & vbCrLf & _
vbTab & "ClerkName, " & vbCrLf & _
vbTab & "CustomerID, " & vbCrLf & _
vbTab & "Synced, " & vbCrLf & _
vbTab & "DateAdded " & vbCrLf & _
") " & vbCrLf & _
"( " & vbCrLf & _
vbTab & "SELECT " & vbCrLf & _
vbTab & vbTab & "'F', " & vbCrLf & _
vbTab & vbTab & "o.ejt_nID, " & vbCrLf & _
vbTab & vbTab & "'P', " & vbCrLf & _
vbTab & vbTab & "'Payment', " & vbCrLf & _
vbTab & vbTab & "si.StoreID, " & vbCrLf & _
vbTab & vbTab & "si.RegisterID, " & vbCrLf & _
vbTab & vbTab & "ot.finc_nFinalizeCodeID, " & vbCrLf & _
vbTab & vbTab & "ot.finc_sDescription, " & vbCrLf & _
vbTab & vbTab & "LEFT(CONVERT(VARCHAR,POLLDATEFIELD,113),20), " & vbCrLf & _
vbTab & vbTab & "0, " & vbCrLf & _
vbTab & vbTab & "((CASE ot.finc_nFinalizeCodeID WHEN 2522 THEN -1 ELSE 1 END) * ot.ejot_mAmount), " & vbCrLf & _
vbTab & vbTab & "t.ejt_nCashierID," & vbTab & vbTab & vbTab & vbTab & "-- ClerkID " & vbCrLf & _
vbTab & vbTab & "t.empl_sCashierName," & vbTab & vbTab & vbTab & "-- ClerkName " & vbCrLf & _
vbTab & vbTab & "0," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- CustomerID " & vbCrLf & _
vbTab & vbTab & "99," & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "-- Synced " & vbCrLf & _
vbTab & vbTab & "GETDATE() " & vbCrLf & _
vbTab & "FROM " & vbCrLf & _
vbTab & vbTab & "ObleTia.dbo.tbStoreInfo si, " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrder o " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJTransaction t " & vbCrLf & _
vbTab & "ON" & vbTab & "o.ejt_nid=t.ejt_nid " & vbCrLf & _
vbTab & "JOIN " & vbCrLf & _
vbTab & vbTab & "SMP.dbo.EJOrderTender ot " & vbCrLf & _
vbTab & "ON" & vbTab & "o.ejt_nid=ot.ejt_nid " & vbCrLf & _
vbTab & "WHERE " & vbCrLf & _
vbTab & vbTab & "(o.ejo_bTraining = 0) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bAllVoid = 0) " & vbCrLf & _
vbTab & "AND" & vbTab & "(o.ejo_bPaid = 1) " & vbCrLf & _
vbTab & "AND" & vbTab & "(ISNULL(o.IsSynced,0) = 99) " & vbCrLf & _
vbTab & "AND" & vbTab & "(ot.finc_sDescription in ('EFT','CASH','CHNG','CHANGE')) --EFT,CASH,CHANGE " & vbCrLf & _
") " & vbCrLf & _
" " & vbCrLf & _
"----------------------------------------- " & vbCrLf & _
"-- UPDATE SYNC FLAG " & vbCrLf & _
"----------------------------------------- " & vbCrLf & _
"UPDATE " & vbCrLf & _
vbTab & "SMP.dbo.EJOrder " & vbCrLf & _
"SET " & vbCrLf & _
vbTab & "IsSynced = 1 " & vbCrLf & _
"FROM " & vbCrLf & _
vbTab & "SMP.dbo.EJOrder INNER JOIN ObleTia.dbo.tbSalesMain " & vbCrLf & _
"ON " & vbCrLf & _
vbTab & "ejt_nID = TransactionID " & vbCrLf & _
"WHERE " & vbCrLf & _
vbTab & "(ejo_bPaid = 1) " & vbCrLf & _
"AND" & vbTab & "(ISNULL(IsSynced,0) = 99) " & vbCrLf & _
"AND" & vbTab & "RecordType = 'H' " & vbCrLf & _
" " & vbCrLf & _
"------------------------------------------- " & vbCrLf & _
"-- UPDATE SYNCED FLAG IN OBLETIA TABLE " & vbCrLf & _
"------------------------------------------- " & vbCrLf & _
"BEGIN TRANSACTION " & vbCrLf & _
"UPDATE " & vbCrLf & _
vbTab & "ObleTia.dbo.tbSalesMain " & vbCrLf & _
"SET " & vbCrLf & _
vbTab & "Synced=0 " & vbCrLf & _
"WHERE " & vbCrLf & _
vbTab & "Synced=99 " & vbCrLf & _
"COMMIT TRANSACTION " & vbCrLf & _
"END " & vbCrLf

    ''' <summary>
    ''' Returns the "Database" value from the journal connection string in the registry. It
    ''' returns an empty string when the value is missing, has no such pair, or cannot be
    ''' parsed.
    ''' </summary>
    Private Shared Function GetDatabaseNameFromRegistry() As String

        ' Get the connection string from the Panasonic Registry key (HKLM in native pos)
        Dim connectionString As String = modLiveLink.RegRead(Registry.LocalMachine, DatabaseRegistryKey, DatabaseRegistryKeyName, "")

        ' Find the "Database=" value in that connection string
        Dim dbName As String = String.Empty

        ' Parse errors are logged and leave dbName empty, so the caller falls back to the
        ' configured name.
        Try
            ' RegRead is given "" as its default, so a missing registry value ends up here and
            ' skips the parsing.
            If connectionString <> String.Empty Then

                ' Key/value pairs are separated by ";", so split the string based on that
                Dim connectionValues As String() = connectionString.Split(";"c)

                ' Loop through each key/value pair
                For Each cStringValue As String In connectionValues

                    ' Split each key/value pair by "="
                    Dim connectionValue As String() = cStringValue.Split("="c)
                    ' Pieces with no "=" are skipped, such as the empty piece after a trailing
                    ' ";". Keys are not trimmed, so "Database = x" does not match.
                    If connectionValue.Length >= 2 Then

                        ' Check to see if the first element (key) is "DATABASE"
                        If connectionValue(0).ToUpper = "DATABASE" Then

                            ' Only the text between the first and second "=" is kept. With
                            ' "Database=a=b" the result is "a".
                            dbName = connectionValue(1)
                            ' The first Database pair wins, and any later pair is ignored.
                            Exit For

                        End If

                    End If

                Next


            End If

        Catch ex As Exception

            ' Only the parsing sits inside this Try. RegRead is called before it, so if RegRead
            ' throws, the exception reaches the handler in PAN7700_CreateStoredProcedures, which
            ' logs it and returns False before any SQL is sent. A connection string that comes
            ' back as Nothing is not parsed either, because in Visual Basic Nothing compares equal
            ' to String.Empty in the test above. The tag in this message names
            ' PAN7700_CreateStoredProcedures, the only caller of this private function in the
            ' class.
            modLiveLink.LogEvent("Exception: [PAN7700_CreateStoredProcedures] - Failed to get Panasonic database name from registry - " & ex.Message, EventLogEntryType.Error)

        End Try

        ' An empty result tells PAN7700_CreateStoredProcedures to use the configured database
        ' name.
        Return dbName

    End Function

    ''' <summary>
    ''' Replaces every occurrence of fieldToReplace in sql with fieldName. An empty fieldName,
    ''' or one outside validFieldNames, is replaced by defaultFieldName first. Returns False
    ''' only when sql or fieldToReplace is empty, and then leaves sql untouched.
    ''' </summary>
    Private Shared Function ReplaceFieldName(ByRef sql As String, ByVal fieldToReplace As String, ByVal fieldName As String, ByVal defaultFieldName As String, ByVal ParamArray validFieldNames() As String) As Boolean
        ' sql is ByRef, so on either early return below the caller's string keeps all its
        ' placeholders. The four calls in PAN7700_CreateStoredProcedures pass a non-empty spQuery
        ' and literal placeholder names, and they ignore the Boolean result. The event log is
        ' therefore the only place these two checks report anything.
        If String.IsNullOrEmpty(sql) Then
            modLiveLink.LogEvent(EventLogEntryType.Error, "Error: Panasonic stored procedure SQL string is empty")
            Return False
        End If

        ' String.Replace throws ArgumentNullException when the text to find is Nothing and
        ' ArgumentException when it is empty. This check turns such a call into a logged False
        ' instead of an exception that would reach the caller's Catch.
        If String.IsNullOrEmpty(fieldToReplace) Then
            modLiveLink.LogEvent(EventLogEntryType.Error, "Error: Field name to replace is not set")
            Return False
        End If

        ' The default is substituted without being checked against validFieldNames.
        If String.IsNullOrEmpty(fieldName) Then
            ' A configured value of Nothing lands here as well as a blank one. With a blank
            ' PanasonicTaxFieldEatIn, for example, this warning is logged with TAXFIELD_EATIN and
            ' ejod_bApplyTax2 as its arguments, and ejod_bApplyTax2 is what ends up in the eat-in
            ' CASE branch.
            modLiveLink.LogEvent(EventLogEntryType.Warning, "Error: Replacement field name is not set for field [{0}], will use default [{1}]", fieldToReplace, defaultFieldName)
            ' The substituted default still goes through the list check below. In each call made
            ' in this class the default is one of the listed names, so it matches there and is not
            ' replaced a second time.
            fieldName = defaultFieldName
        End If

        ' With no valid names passed, any non-empty fieldName is accepted as it stands.
        If validFieldNames.Length > 0 Then
            ' Starts False and becomes True at the first entry that matches. If it is still False
            ' after the loop, the configured name is swapped for the default.
            Dim fieldFound As Boolean = False
            ' Both sides are upper-cased before the comparison. A configured EJOD_BAPPLYTAX1
            ' therefore matches ejod_bApplyTax1 and goes into the SQL in upper case. Surrounding
            ' spaces are not trimmed, so a configured name with a trailing space matches no entry
            ' and the default is used.
            For Each validFieldName As String In validFieldNames
                ' The match ignores case, but the name is inserted with the casing the caller
                ' supplied.
                If fieldName.ToUpper = validFieldName.ToUpper Then
                    fieldFound = True
                    ' Only the Boolean is needed, so the loop stops at the first hit instead of
                    ' checking the remaining names.
                    Exit For
                End If
            Next

            ' Eat-in example: a configured ejod_bApplyTax4 matches none of ejod_bApplyTax1,
            ' ejod_bApplyTax2 and ejod_bApplyTax3, so this branch logs a warning and uses
            ' ejod_bApplyTax2. In the poll-date call, any name other than ejo_dtStartTime or
            ' ejt_dtEndTime becomes ejo_dtStartTime the same way.
            If Not fieldFound Then
                modLiveLink.LogEvent(EventLogEntryType.Warning, "ReplaceFieldName() - Error: Field name [{0}] is not a valid entry to replace [{1}]. Using default [{2}]", fieldName, fieldToReplace, defaultFieldName)
                fieldName = defaultFieldName
            End If

        End If

        ' String.Replace is ordinal and case-sensitive and replaces every occurrence. That
        ' covers both "od.TAXFIELD_EATIN" and the bare "TAXFIELD_EATIN", so a placeholder must
        ' never appear inside other text in the SQL.
        sql = sql.Replace(fieldToReplace, fieldName)

        ' Returns True even when the default had to be used. The warning in the log is the
        ' only trace of that.
        Return True

    End Function

    ''' <summary>
    ''' Adds EJOrder.IsSynced if it is missing and backfills it once. Then it creates or alters
    ''' qryPanasonic7700_SyncObletia with the database name, tax fields and poll-date field
    ''' filled in. Returns False on any failure it detects.
    ''' </summary>
    Public Shared Function PAN7700_CreateStoredProcedures() As Boolean

        ' Only the Catch below sets this to False. The other failures leave through a direct
        ' Return False: an invalid database name, a failed backfill, or a failed CREATE or ALTER.
        ' Reaching the end with True therefore means the procedure text was executed without a
        ' reported error.
        Dim retValue As Boolean = True

        ' The steps run in a fixed order. First the journal database name is resolved, then
        ' EJOrder is given IsSynced, then CREATE or ALTER is chosen, and finally the procedure
        ' text is built, its placeholders are filled and it is executed once. The database name
        ' must be known first because it is written into the ALTER TABLE and UPDATE statements and
        ' replaces the SMP prefix throughout the procedure text.
        Try
            ' Update default field names with config field names, if set
            Dim fieldNameEatIn As String = LiveLinkConfiguration.PanasonicTaxFieldEatIn
            ' These configured names may be empty or invalid. ReplaceFieldName then falls back
            ' to the Default_ constants.
            Dim fieldNameTakeOut As String = LiveLinkConfiguration.PanasonicTaxFieldTakeOut
            ' Each tax name replaces a TAXFIELD_ placeholder in the ApplyTax CASE expressions. In
            ' the item and void sections the placeholder follows od., but in the waste, promo and
            ' gift-certificate sections it stands bare. The chosen column therefore has to resolve
            ' unambiguously without an alias among EJOrder, EJOrderDetail, EJTransaction and
            ' tbStoreInfo.
            Dim fieldNameDefault As String = LiveLinkConfiguration.PanasonicTaxFieldDefault
            ' This name replaces POLLDATEFIELD inside LEFT(CONVERT(VARCHAR,POLLDATEFIELD,113),20)
            ' in every section, including the GROUP BY of the gift-certificate section. Style 113
            ' writes dd mon yyyy hh:mi:ss:mmm, which is 24 characters, and LEFT keeps the first
            ' 20, up to the seconds, so PollDate holds no milliseconds. The speed-of-service
            ' section formats os.ejso_dtTime the same way into PLUCode. The backfill cutoff always
            ' compares ejo_dtStartTime, whatever this setting is.
            Dim pollDateFieldName As String = LiveLinkConfiguration.PanasonicPollDateField

            ' Update the name of the Panasonic SMP database with config database name, if set
            Dim smpDatabaseName As String = LiveLinkConfiguration.PanasonicDatabaseName

            ' Read the Panasonic Registry key to find the database name (SMP is the default but can vary)
            ' NOTE: The config database name is only used when the registry value is missing or invalid
            Dim registryDbName As String = GetDatabaseNameFromRegistry()
            ' A registry name is rejected when it is empty or has a space at any position
            ' after the first character. In that case the configured name must pass the same
            ' test.
            If registryDbName = String.Empty Or registryDbName.IndexOf(" ") > 0 Then

                ' The chosen name goes unbracketed into the ALTER TABLE and UPDATE text and
                ' replaces each uppercase SMP in the procedure, which is why names containing
                ' spaces are rejected. For example, a registry value of My Journal fails the first
                ' test because its space is at index 2, so the configured name is tried instead.
                ' Replace is case-sensitive, and no other text in StoredProcedureSQL may contain
                ' the letters SMP, because it would be rewritten too.
                If smpDatabaseName = String.Empty Or smpDatabaseName.IndexOf(" ") > 0 Then

                    ' If the INI file database name is also invalid, abort
                    modLiveLink.LogEvent("Error: Panasonic SMP database name is invalid=[" & smpDatabaseName & "]", EventLogEntryType.Error)
                    ' Nothing has been changed in the database at this point.
                    Return False

                End If


            Else

                ' NOTE: A valid registry value for database name overwrites the config value
                smpDatabaseName = registryDbName

            End If


            ' Store the SQL error message
            Dim errMsg As String = String.Empty

            ' Add the IsSynced field to the EJOrder table, then create a constraint so the default value for this column is 0
            If modLiveLink.RENVATECGeneric_Execute( _
                "ALTER TABLE " & smpDatabaseName & ".[dbo].[EJOrder] ADD " & _
                "[IsSynced] [INT] NULL", errMsg) AndAlso _
               modLiveLink.RENVATECGeneric_Execute( _
                "ALTER TABLE " & smpDatabaseName & ".[dbo].[EJOrder] ADD " & _
                "CONSTRAINT [DF_EJOrder_isSynced] DEFAULT (0) FOR [IsSynced]", errMsg) Then

                ' Set the "synced" flag to 1 for all records prior to 14 days rearward
                If Not modLiveLink.RENVATECGeneric_Execute( _
                    "UPDATE " & smpDatabaseName & ".[dbo].[EJOrder] " & _
                    "SET IsSynced=1 " & _
                    "WHERE ejo_dtStartTime < '" & DateTime.Now.AddDays(-DaysInRear).ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture) & "'", errMsg) Then
                    ' This point is reached only when both ADDs succeeded, which means only on
                    ' the call that created the column. Later calls fail on the existing
                    ' column and skip the backfill. The cutoff string has no time part, so the
                    ' comparison is against midnight DaysInRear days ago, and newer orders
                    ' stay NULL/0 for the first run to copy.
                    Return False
                End If

            End If

            ' Declare the variable that will store the stored procedure query
            Dim spQuery As String = String.Empty

            ' Determine whether to run CREATE or ALTER statement on stored procedure
            Dim createSQL As String = "SELECT * FROM [dbo].[sysobjects] WHERE id = object_id(N'[dbo].[qryPanasonic7700_SyncObletia]') AND OBJECTPROPERTY(id, N'IsProcedure') = 1"
            ' Filled by RENVATECGeneric_ListAll and read only when that call reports success.
            Dim iData As DataSet = Nothing
            ' The check is not qualified with a database name, so it looks in the connection's
            ' default database. The CREATE/ALTER below runs there as well.
            If modLiveLink.RENVATECGeneric_ListAll(createSQL, "Objects", iData, errMsg) Then

                ' The sysobjects query returns one row when a procedure with that name exists in
                ' the connection's default database, and no rows otherwise. The DataSet table is
                ' called Objects because that name was passed to RENVATECGeneric_ListAll. Taking
                ' the ALTER branch on a repeat call rewrites the procedure body with the
                ' configuration values of this run, such as a changed tax or poll-date field.
                If iData.Tables("Objects").Rows.Count <= 0 Then

                    ' No procedure of that name exists yet.
                    spQuery = "CREATE PROCEDURE [dbo].[qryPanasonic7700_SyncObletia] AS " & vbCrLf

                Else

                    ' ALTER replaces the body of the existing procedure, so its name and
                    ' object stay the same.
                    spQuery = "ALTER PROCEDURE [dbo].[qryPanasonic7700_SyncObletia] AS " & vbCrLf

                End If

            Else
                ' Just use "CREATE" if the query fails (SQL would fail on trying to create duplicate anyway)
                spQuery = "CREATE PROCEDURE [dbo].[qryPanasonic7700_SyncObletia] AS " & vbCrLf

            End If

            ' Create the stored procedure
            spQuery &= StoredProcedureSQL.Replace("SMP", smpDatabaseName)

            ' Update the names of the Tax Fields in the spQuery with rules for updating EJOrder.IsSynced flag
            ReplaceFieldName(spQuery, _
                             "TAXFIELD_EATIN", _
                             fieldNameEatIn, _
                             Default_TaxField_EatIn, _
                             "ejod_bApplyTax1", _
                             Default_TaxField_EatIn, _
                             "ejod_bApplyTax3")

            ' For take-out the fallback is ApplyTax3. The valid choices are the same ApplyTax1
            ' to ApplyTax3 as for eat-in.
            ReplaceFieldName(spQuery, _
                             "TAXFIELD_TAKEOUT", _
                             fieldNameTakeOut, _
                             "ejod_bApplyTax3", _
                             "ejod_bApplyTax1", _
                             Default_TaxField_EatIn, _
                             "ejod_bApplyTax3")

            ' Used for any destination other than 1 and 2, with the same fallback and choices
            ' as take-out.
            ReplaceFieldName(spQuery, _
                             "TAXFIELD_DEFAULT", _
                             fieldNameDefault, _
                             "ejod_bApplyTax3", _
                             "ejod_bApplyTax1", _
                             Default_TaxField_EatIn, _
                             "ejod_bApplyTax3")

            ' Only ejo_dtStartTime and ejt_dtEndTime are accepted. Both are inserted without a
            ' table alias, so the column name must exist in only one of the joined tables.
            ReplaceFieldName(spQuery, _
                             "POLLDATEFIELD", _
                             pollDateFieldName, _
                             Default_PollDateField, _
                             Default_PollDateField, _
                             "ejt_dtEndTime")

            ' Execute the SQL
            If Not modLiveLink.RENVATECGeneric_Execute(spQuery, errMsg) Then
                ' errMsg holds the SQL error text here. A failure in either CREATE or ALTER
                ' ends the call with False.
                Return False

            End If

        Catch ex As Exception
            ' Any exception, including one from the registry or config reads, reports failure.
            ' Earlier ALTER TABLE changes stay in place.
            retValue = False

            ' Only ex.Message is logged. If the exception comes before the CREATE and no procedure
            ' existed yet, PAN7700_ImportData's EXEC keeps failing until a later call of this
            ' method succeeds.
            modLiveLink.LogEvent("Exception: [PAN7700_CreateStoredProcedures] - " & ex.Message, EventLogEntryType.Error)

        End Try

        ' The caller learns only success or failure. Which database name, tax columns and
        ' poll-date column went into the procedure can be seen only through the warnings logged
        ' above.
        Return retValue

    End Function

    ''' <summary>
    ''' Runs the sync procedure once. It needs PAN7700_CreateStoredProcedures to have succeeded
    ''' against the same default database, because the EXEC does not name a database.
    ''' </summary>
    Public Shared Function PAN7700_ImportData() As Boolean

        ' The EXEC runs the procedure body in order. tbSalesMain rows still at Synced 99 from an
        ' earlier run become 10. Every EJOrder row whose IsSynced is not 1, NULL included, is set
        ' to 99. Each section then inserts rows with Synced 99 for paid orders at 99. Orders that
        ' gained an H row get IsSynced 1, and finally the new tbSalesMain rows move from 99 to 0.
        ' Only the first and last updates are wrapped in explicit transactions.
        Dim retValue As Boolean = True

        ' Header rows need only ejo_bPaid = 1, so training and all-void orders get an H row too,
        ' while most other sections exclude them. An unpaid order gets no H row, so it keeps
        ' IsSynced 99 and is looked at again on the next run. tbStoreInfo is listed with a comma
        ' and no join condition, so each inserted row repeats once per tbStoreInfo row: with two
        ' rows there, each order gets two H rows.
        Try

            ' Declare the variables
            Dim sqlExec As String = "EXEC qryPanasonic7700_SyncObletia"
            ' Filled by RENVATECGeneric_Execute with the SQL error text when the call fails.
            Dim errMsg As String = String.Empty

            ' Execute the stored procedure
            If Not modLiveLink.RENVATECGeneric_Execute(sqlExec, errMsg) Then
                ' Because of the flag design, a failed run can simply be repeated. Rows it
                ' left at 99 become 10, and its orders are copied again.
                retValue = False
                ' After a failed run, EJOrder rows can be left at IsSynced 99. The next run's
                ' first EJOrder update does not change them, because it only skips rows already at
                ' 1, and those orders are processed again.
                modLiveLink.LogEvent("Error: [PAN7700_ImportData] - qryPanasonic7700_SyncObletia failed - SQL Error=[" & errMsg & "]", EventLogEntryType.Error)

            End If

        Catch ex As Exception
            ' Exceptions are logged and reported as False rather than passed on to the caller.
            retValue = False

            ' Any exception is logged with its message only, and the method reports False to the
            ' caller.
            modLiveLink.LogEvent("Exception: [PAN7700_ImportData] - " & ex.Message, EventLogEntryType.Error)
        End Try

        ' True means only that the EXEC finished without an error, and a run that copied no rows
        ' also returns True. The number of rows per order depends on its sections. A discount row
        ' is built from a type 8 detail together with the detail at the next sequence number.
        ' Gift-certificate amounts are summed per order and dropped when they total zero. Tender
        ' rows with finalize code 2522 are stored negated, so 5.00 becomes -5.00.
        Return retValue

    End Function

End Class
