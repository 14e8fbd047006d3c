' Handles two jobs for the Micros module: querying and updating the sync state of tbSalesMain
' rows, and reshaping a check's detail rows before they are sent. The CheckMicrosUnique overloads
' look for a row with the same record keys whose Synced value is 0, 1 or 100. MarkReadytoSend and
' MarkAsError move rows out of the 100 state to 0, 10 or 20. CombineDetailItems wraps each detail
' row in a MicrosRecord, links modifiers to parents by (ModifierDetailSeq, trans_seq) keys and
' merges grandchild chains. It then hands the list to CombineMicrosRecordsUsingFamilyGroupSeq,
' which merges configured base and variety family groups through ProcessItemForCombining, and
' returns rows ordered by SequenceNum, with moved rows numbered past the originals.
Imports System.Text
Imports Brinofen.POS.Common
Imports RENVATEC.Utilities

Namespace Micros3700

    Partial Public Module Micros

        ''' <summary>
        ''' This function will check that there are no active unsent TransactionId(s) with matching details
        ''' being uses and yet to be uploaded.
        ''' </summary>
        ''' <param name="recordType">Record type e.g. Sales / Cashier / Register</param>
        ''' <param name="recordSubType">Tran type e.g. VOID / POLL / SIGNIN / SIGNOUT</param>
        ''' <param name="transactionId">Unique Id of Cashier or Register</param>
        ''' <param name="entityId">Cash Drawer Id</param>
        ''' <param name="registerId">Register Id</param>
        ''' <param name="transactionVersion">Unique Id of Cashier or Register</param>
        ''' <returns>TRUE = not unique</returns>
        ''' <remarks></remarks>
        Friend Function CheckMicrosUnique(recordType As String, recordSubType As String,
                                            transactionId As Integer, entityId As Integer,
                                            registerId As Integer, transactionVersion As Integer) As Boolean

            Dim sql As StringBuilder = New StringBuilder(1024)
            Dim ds As DataSet = Nothing
            Dim sqlError As String = String.Empty

            ' Looks for any row with the same record type, subtype, transaction, version, drawer
            ' and register whose Synced value is 0, 1 or 100; one row is enough, hence TOP 1.
            sql.AppendLine("SELECT TOP 1 SalesMainID FROM tbSalesMain ")
            ' Text values have single quotes doubled by EscapeSqlText so they stay inside the
            ' quoted literal; the integer keys are formatted directly.
            sql.AppendFormat("WHERE RecordType='{0}' {1}", EscapeSqlText(recordType), Environment.NewLine)
            sql.AppendFormat("AND RecordSubType='{0}' {1}", EscapeSqlText(recordSubType), Environment.NewLine)
            sql.AppendFormat("AND TransactionId={0} {1}", transactionId, Environment.NewLine)
            sql.AppendFormat("AND TransactionVersion={0} {1}", transactionVersion, Environment.NewLine)
            sql.AppendFormat("AND EntityId={0} {1}", entityId, Environment.NewLine)
            sql.AppendFormat("AND RegisterId={0} {1}", registerId, Environment.NewLine)
            sql.AppendLine("AND Synced IN (0,1,100) ")

            ' A failed query is logged and answered with True, the same answer as when no row
            ' matches, so callers go ahead as if the record were new.
            If Not RENVATECGeneric_ListAll(True, sql.ToString(), tbSalesMain, ds, sqlError, True) Then
                LogEvent(EventLogEntryType.Error, "CheckMicrosUnique SQL Error: {0}", sqlError)
                Return True
            Else
                ' True when the DataSet is missing, has no table or has no rows; False only when a
                ' matching row was returned.
                If ds Is Nothing OrElse ds.Tables.Count <= 0 OrElse ds.Tables(0).Rows.Count <= 0 Then
                    Return True
                Else
                    Return False
                End If
            End If
        End Function

        ''' <summary>
        ''' This function will check that there are no active unsent TransactionId(s) with matching details
        ''' being uses and yet to be uploaded.
        ''' </summary>
        ''' <param name="recordType">Record type e.g. Sales / Cashier / Register</param>
        ''' <param name="recordSubType">Tran type e.g. VOID / POLL / SIGNIN / SIGNOUT</param>
        ''' <param name="transactionId">Unique Id of Cashier or Register</param>
        ''' <param name="entityId">Cash Drawer Id</param>
        ''' <param name="registerId">Register Id</param>
        ''' <param name="pollAmount">Total Amount</param>
        ''' <returns>TRUE = not unique</returns>
        ''' <remarks></remarks>
        Friend Function CheckMicrosUnique(recordType As String, recordSubType As String, transactionId As Integer,
                                          entityId As Integer, registerId As Integer, ByRef transactionVersion As Integer,
                                          pollAmount As Decimal, dayClose As Date) As Boolean

            Dim sql As StringBuilder = New StringBuilder(1024)
            Dim ds As DataSet = Nothing
            Dim sqlError As String = String.Empty
            ' No version filter here: rows for the transaction are sorted by TransactionVersion
            ' descending, so TOP 1 yields the latest version, whose amount and date are compared
            ' below.
            sql.AppendLine("SELECT TOP 1 TransactionVersion, PollAmount, PollDate FROM tbSalesMain ")
            sql.AppendFormat("WHERE RecordType='{0}' {1}", EscapeSqlText(recordType), Environment.NewLine)
            sql.AppendFormat("AND RecordSubType='{0}' {1}", EscapeSqlText(recordSubType), Environment.NewLine)
            sql.AppendFormat("AND TransactionId={0} {1}", transactionId, Environment.NewLine)
            sql.AppendFormat("AND EntityId={0} {1}", entityId, Environment.NewLine)
            sql.AppendFormat("AND RegisterId={0} {1}", registerId, Environment.NewLine)
            sql.AppendLine("AND Synced IN (0,1,100) ")
            sql.AppendLine(" Order by TransactionVersion Desc")
            If Not RENVATECGeneric_ListAll(True, sql.ToString(), tbSalesMain, ds, sqlError, True) Then
                LogEvent(EventLogEntryType.Error, "CheckMicrosUnique SQL Error: {0}", sqlError)
                Return True
            Else
                ' With no earlier row, True is returned and transactionVersion keeps the caller's
                ' value.
                If ds Is Nothing OrElse ds.Tables.Count <= 0 OrElse ds.Tables(0).Rows.Count <= 0 Then
                    Return True
                Else
                    ' A change in amount bumps the version only when the stored amount was
                    ' nonzero; e.g. latest row version 2 with PollAmount 150.00 and pollAmount
                    ' 175.00 sets transactionVersion to 3 and returns True. A stored 0 falls
                    ' through to the date check.
                    Dim prevAmount As Decimal = MxDataUtility.DecimalValue(ds.Tables(0).Rows(0).Item("PollAmount"))
                    If prevAmount <> pollAmount AndAlso prevAmount <> 0 Then
                        'Increment transactionVersion if the day end totals was changed
                        transactionVersion = MxDataUtility.IntegerValue(ds.Tables(0).Rows(0).Item("TransactionVersion")) + 1
                        LogEvent(EventLogEntryType.Information, "Day end totals have been updated (previous:{0} new:{1}). Resending totals...", prevAmount, pollAmount)
                        Return True
                    Else
                        ' Compared by exact DateTime equality, so any difference counts as a new
                        ' close time and bumps the latest version by one, as above.
                        Dim prevDate As Date = MxDataUtility.DateTimeValue(ds.Tables(0).Rows(0).Item("PollDate"))
                        If prevDate <> dayClose Then
                            'Increment transactionVersion if the day end close time was changed
                            transactionVersion = MxDataUtility.IntegerValue(ds.Tables(0).Rows(0).Item("TransactionVersion")) + 1
                            LogEvent(EventLogEntryType.Information, "Day end close time has been updated (previous:{0} new:{1}). Resending close time...", prevDate, dayClose)
                            Return True
                        End If
                    End If

                    ' Same amount (or a stored zero) and same close time: a pending row already
                    ' covers this record and transactionVersion is left unchanged.
                    Return False
                End If
            End If

        End Function

        ''' <summary>
        ''' Like the first overload but also requires an exact PollDate match; transactionVersion
        ''' defaults to 0 when not given.
        ''' </summary>
        Friend Function CheckMicrosUnique(recordType As String, recordSubType As String, transactionId As Integer,
                                          entityId As Integer, registerId As Integer, pollDate As DateTime, Optional transactionVersion As Integer = 0) As Boolean

            Dim sql As StringBuilder = New StringBuilder(1024)
            Dim ds As DataSet = Nothing
            Dim sqlError As String = String.Empty

            sql.AppendLine("SELECT TOP 1 SalesMainID FROM tbSalesMain ")
            sql.AppendFormat("WHERE RecordType='{0}' {1}", EscapeSqlText(recordType), Environment.NewLine)
            sql.AppendFormat("AND RecordSubType='{0}' {1}", EscapeSqlText(recordSubType), Environment.NewLine)
            sql.AppendFormat("AND TransactionId={0} {1}", transactionId, Environment.NewLine)
            sql.AppendFormat("AND TransactionVersion={0} {1}", transactionVersion, Environment.NewLine)
            sql.AppendFormat("AND EntityId={0} {1}", entityId, Environment.NewLine)
            sql.AppendFormat("AND RegisterId={0} {1}", registerId, Environment.NewLine)
            ' The date is written as yyyy-MM-dd HH:mm:ss, so fractional seconds of pollDate take
            ' no part in the match; e.g. 14:05:09.700 is compared as 14:05:09.
            sql.AppendFormat("AND PollDate='{0}' {1}", pollDate.ToString("yyyy-MM-dd HH:mm:ss"), Environment.NewLine)
            sql.AppendLine("AND Synced IN (0,1,100) ")

            ' Query error and no matching row both give True; only an existing row gives False.
            If Not RENVATECGeneric_ListAll(True, sql.ToString(), tbSalesMain, ds, sqlError, True) Then
                LogEvent(EventLogEntryType.Error, "CheckMicrosUnique SQL Error: {0}", sqlError)
                Return True
            Else
                If ds Is Nothing OrElse ds.Tables.Count <= 0 OrElse ds.Tables(0).Rows.Count <= 0 Then
                    Return True
                Else
                    Return False
                End If
            End If
        End Function

        ''' <summary>
        ''' Doubles each single quote, e.g. it's becomes it''s, so the value can sit inside a quoted
        ''' SQL literal; Nothing is passed back as is.
        ''' </summary>
        Private Function EscapeSqlText(value As String) As String
            If value Is Nothing Then
                Return Nothing
            End If
            Return value.Replace("'", "''")
        End Function

        ''' <summary>
        ''' Sets ParentID on one tbSalesMain row, with the SybaseCommitWork text sent in the same
        ''' statement. On failure the error and the full query are logged and False is returned.
        ''' </summary>
        Private Function UpdateParentIdToDatabase(salesMainId As Long, parentId As Long) As Boolean
            Dim rtnMsg As String = Nothing
            Dim parentIdUpdateSql = $"UPDATE tbSalesMain SET ParentID = {parentId} WHERE SalesMainID = {salesMainId}{SybaseCommitWork}"
            If Not RENVATECGeneric_Execute(True, parentIdUpdateSql, rtnMsg) Then
                LogEvent($"UpdateParentIdToDatabase SQL Error: {rtnMsg}{vbCrLf}{vbCrLf}Query: {parentIdUpdateSql}", EventLogEntryType.Error, 0)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Moves every row of the transaction from Synced 100 to 0, whatever its version; rows in
        ''' any other state are untouched. Failures are only logged as warnings.
        ''' </summary>
        Friend Sub MarkReadytoSend(ByVal transactionId As Integer)
            Dim rtnMsg As String = String.Empty
            Dim sql As String = String.Format("Update {0} Set Synced=0 Where Synced=100 AND TransactionId = {1}{2}", tbSalesMain, transactionId, SybaseCommitWork)
            If Not RENVATECGeneric_Execute(True, sql, rtnMsg) Then
                LogEvent("MarkReadyToSend error: " & rtnMsg, EventLogEntryType.Warning, 0)
            End If
        End Sub

        ''' <summary>
        ''' Same as the other overload but limited to one TransactionVersion, leaving other versions
        ''' of the transaction at 100.
        ''' </summary>
        Friend Sub MarkReadytoSend(ByVal transactionId As Integer, ByVal version As Integer)
            Dim rtnMsg As String = String.Empty
            Dim sql As String = String.Format("Update {0} Set Synced=0 Where Synced=100 AND TransactionId = {1} AND TransactionVersion = {2}{3}", tbSalesMain, transactionId, version, SybaseCommitWork)
            If Not RENVATECGeneric_Execute(True, sql, rtnMsg) Then
                LogEvent("MarkReadyToSend (version) error: " & rtnMsg, EventLogEntryType.Warning, 0)
            End If
        End Sub

        ''' <summary>
        ''' With TransactionId 0 every row at Synced 100 becomes 10; otherwise only the given
        ''' transaction and version become 20. Version defaults to 0, so passing only a
        ''' TransactionId targets version 0.
        ''' </summary>
        Friend Sub MarkAsError(Optional ByVal TransactionId As Integer = 0, Optional ByVal Version As Integer = 0)
            Dim rtnMsg As String = String.Empty
            Dim criteria As String
            If TransactionId = 0 Then
                'Mark any record as error, the failed record is not already marked as error
                criteria = " Set Synced=10 Where Synced=100; commit work; "
            Else
                ' This branch ends with SybaseCommitWork, while the first branch writes its own
                ' commit text.
                criteria = " Set Synced=20 Where Synced=100 AND TransactionId= " & TransactionId.ToString & " AND TransactionVersion=" & Version.ToString & SybaseCommitWork
            End If
            If Not RENVATECGeneric_Execute(True, "Update tbSalesMain" & criteria, rtnMsg) Then
                LogEvent("MarkReadyToSend error: " & rtnMsg, EventLogEntryType.Warning, 0)
            End If
        End Sub

        ''' <summary>
        ''' Additional detail rows are added for cases where certain items need to be combined in Simphony workstation.
        ''' e.g. a base item paired with a variety group, combine into one Simphony menu item.
        ''' </summary>
        ''' <param name="checkDetails"></param>
        ''' <returns></returns>
        Private Function CombineDetailItems(checkDetails As IEnumerable(Of DataRow)) As List(Of DataRow)
            Dim result As List(Of DataRow)

            Dim microsRows As List(Of MicrosRecord) = New List(Of MicrosRecord)
            Dim originalDetailInfo As Dictionary(Of Long, MicrosDetailInfo) = New Dictionary(Of Long, MicrosDetailInfo)
            ' The counter starts at 1 and serves as both UniqueId and first SequenceNum, so input
            ' order is the default output order; after the loop it stays at count+1 and is reused
            ' for rows moved to the end.
            Dim i As Integer = 1
            For Each row In checkDetails
                microsRows.Add(New MicrosRecord With {.UniqueId = i, .SequenceNum = i, .IsCombinedItem = False, .MicrosRow = row})

                ' Detail info is captured from each row before the loop below edits any rows,
                ' keyed by the same UniqueId.
                originalDetailInfo.Add(CLng(i), New MicrosDetailInfo(row))
                i += 1
            Next

            ' itemMappingDic maps (ModifierDetailSeq, trans_seq) to the mapping of the row
            ' carrying it; only rows already visited are in it, so a modifier finds its parent
            ' only if the parent comes earlier in checkDetails.
            Dim combinedItemsToRemove As List(Of Long) = New List(Of Long)
            Dim itemMappingDic As Dictionary(Of CompositeKey, ItemMapping) = New Dictionary(Of CompositeKey, ItemMapping)
            For Each microsRowRecord In microsRows
                Dim microsRow As DataRow = microsRowRecord.MicrosRow
                Dim transSeq As Integer? = MxDataUtility.TryGetValueFromRow(Of Integer?)(microsRow, "trans_seq", Nothing)
                Dim modifierParentDetailSeq As Integer? = MxDataUtility.TryGetValueFromRow(Of Integer?)(microsRow, "ModifierParentDetailSeq", Nothing)
                Dim itemMapping As ItemMapping = New ItemMapping(microsRowRecord.UniqueId)
                Dim modifierDetailSeq As Integer = MxDataUtility.TryGetValueFromRow(microsRow, "ModifierDetailSeq", 0)
                itemMapping.ModifierDetailSeq = modifierDetailSeq
                ' A row is treated as a modifier only when ModifierParentDetailSeq and trans_seq
                ' are both positive; its parent is the row whose ModifierDetailSeq equals this
                ' row's ModifierParentDetailSeq within the same trans_seq.
                If modifierParentDetailSeq.HasValue AndAlso modifierParentDetailSeq > 0 AndAlso transSeq.HasValue AndAlso transSeq > 0 Then
                    Dim parentItemMapping As ItemMapping = Nothing
                    Dim parentItemDetail As CompositeKey = New CompositeKey(modifierParentDetailSeq.Value, transSeq.Value)
                    If itemMappingDic.TryGetValue(parentItemDetail, parentItemMapping) Then
                        ' Parent is not a child, so this row becomes its child. When the parent is
                        ' a merged grandchild, this row is pointed at the parent's mapped
                        ' ModifierDetailSeq, which the merge branch below sets to the
                        ' grandparent's seq.
                        If Not parentItemMapping.IsChildItem Then
                            itemMapping.ParentId = parentItemMapping.UniqueId
                            itemMapping.IsChildItem = True
                            If parentItemMapping.IsGrandChildItem AndAlso parentItemMapping.ModifierDetailSeq IsNot Nothing Then
                                microsRow("ModifierParentDetailSeq") = parentItemMapping.ModifierDetailSeq.Value
                                microsRowRecord.ParentUniqueId = parentItemMapping.UniqueId
                            End If
                        Else
                            ' Parent is itself a child, so this row is a grandchild, reached
                            ' through the parent's ParentId. Both First lookups below return the
                            ' same grandparent record.
                            itemMapping.IsGrandChildItem = True
                            If parentItemMapping.ParentId IsNot Nothing Then
                                Dim parentOfParentDetail = originalDetailInfo(parentItemMapping.ParentId.Value)
                                Dim parentOfParentRecord = microsRows.First(Function(m) m.UniqueId = parentItemMapping.ParentId)
                                Dim combineParentRecord = microsRows.First(Function(m) m.UniqueId = parentItemMapping.ParentId.Value)

                                'Parent of Parent is in BEV group, then remove Parent but attach Grand Child to Base Item
                                If IsItemInToppingGroup(microsRowRecord) Then
                                    ' The topping grandchild is re-pointed to the grandparent's
                                    ' ModifierDetailSeq and UniqueId; Continue For skips the
                                    ' registration at the end of the loop, so no later row can
                                    ' find this one as its parent.
                                    microsRow("ModifierParentDetailSeq") = parentOfParentRecord.MicrosRow("ModifierDetailSeq")

                                    microsRowRecord.ParentUniqueId = parentItemMapping.ParentId
                                    Continue For
                                ElseIf Not parentOfParentRecord.IsCombinedItem Then 'combine parent item with grand parent (if not already combined)
                                    ' First grandchild under this grandparent: the grandparent is
                                    ' flagged so later grandchildren take the next branch, this
                                    ' row is merged into the grandparent row and the row itself is
                                    ' queued for removal.
                                    parentOfParentRecord.IsCombinedItem = True
                                    Dim grandParentRow As DataRow = parentOfParentRecord.MicrosRow
                                    UpdateByCombiningTwoModifiers(grandParentRow, parentOfParentDetail, microsRow)
                                    combinedItemsToRemove.Add(microsRowRecord.UniqueId)
                                    ' The mapping takes the grandparent's ModifierDetailSeq, while
                                    ' its dictionary key below still uses this row's original seq,
                                    ' so rows naming the removed row as parent get the
                                    ' grandparent's seq.
                                    itemMapping.ModifierDetailSeq = MxDataUtility.TryGetValueFromRow(Of Integer?)(grandParentRow, "ModifierDetailSeq", Nothing)

                                    ' The middle parent is linked to the grandparent record.
                                    microsRows.First(Function(m) m.UniqueId = parentItemMapping.UniqueId).ParentUniqueId = parentOfParentRecord.UniqueId
                                Else
                                    ' Grandparent already merged: this grandchild keeps its own
                                    ' row, merged with the grandparent's original detail, and the
                                    ' grandparent is re-parented under it and given the next
                                    ' sequence number so it sorts after every original row; with 5
                                    ' input rows it gets 6.
                                    microsRowRecord.IsCombinedItem = True
                                    UpdateByCombiningTwoModifiers(microsRow, parentOfParentDetail, microsRow)

                                    combineParentRecord.MicrosRow("ModifierParentDetailSeq") = itemMapping.ModifierDetailSeq
                                    combineParentRecord.ParentUniqueId = itemMapping.UniqueId
                                    combineParentRecord.SequenceNum = i
                                    i += 1
                                End If
                            End If
                        End If
                    End If
                End If
                ' Registers this row as a possible parent under its own original
                ' ModifierDetailSeq; with duplicate keys the first row wins.
                If modifierDetailSeq > 0 AndAlso transSeq.HasValue AndAlso transSeq > 0 Then
                    Dim itemMappingId As CompositeKey = New CompositeKey(modifierDetailSeq, transSeq.Value)
                    If Not itemMappingDic.ContainsKey(itemMappingId) Then
                        itemMappingDic.Add(itemMappingId, itemMapping)
                    End If
                End If
            Next

            ' Grandchildren merged into a grandparent are dropped before the family-group pass.
            microsRows = microsRows.Where(Function(x) Not combinedItemsToRemove.Contains(x.UniqueId)).ToList()
            ' The cast holds because the called function returns a List in both branches: the list
            ' passed in, or a new filtered list.
            microsRows = CType(CombineMicrosRecordsUsingFamilyGroupSeq(microsRows, originalDetailInfo), List(Of MicrosRecord))

            SetPluCode(microsRows)

            ' Final order is by SequenceNum, so original rows keep input order and moved rows
            ' follow in the order they were renumbered.
            result = microsRows.OrderBy(Function(x) x.SequenceNum).Select(Function(x) x.MicrosRow).ToList()

            Return result
        End Function

        Private Function CombineMicrosRecordsUsingFamilyGroupSeq(microsRecords As IEnumerable(Of MicrosRecord),
                    originalDetailInfo As IDictionary(Of Long, MicrosDetailInfo)) As IEnumerable(Of MicrosRecord)
            Dim temp As IEnumerable(Of MicrosRecord)
            ' Family-group merging runs only when both the base and the variety group lists are
            ' configured; otherwise the records are returned unchanged.
            If String.IsNullOrEmpty(LiveLinkConfiguration.MicrosItemMappingBaseFamilyGroupSeqList) OrElse
                String.IsNullOrEmpty(LiveLinkConfiguration.MicrosItemMappingVarietyFamilyGroupSeqList) Then
                temp = microsRecords
            Else
                Dim combinedItemsToRemove As List(Of Integer) = New List(Of Integer)
                Dim itemMappingDic As Dictionary(Of CompositeKey, ItemMapping) = New Dictionary(Of CompositeKey, ItemMapping)
                Dim combineItemProcessing As CombineItemProcessing = New CombineItemProcessing()
                ' New sequence numbers start after the highest one present; on an empty list Max
                ' throws InvalidOperationException.
                combineItemProcessing.NextSequenceNum = microsRecords.Max(Function(x) x.SequenceNum) + 1
                ' Only top-level records not merged or re-parented earlier are visited, in
                ' UniqueId order. OrderBy buffers the filtered records when the loop starts, so
                ' flags set during the loop do not change which records are visited.
                For Each microsRowRecord In microsRecords.Where(Function(x) Not x.IsCombinedItem AndAlso Not x.ParentUniqueId.HasValue).OrderBy(Function(x) x.UniqueId)
                    Dim baseItemDetail As ItemMappingWithDetailInfo = GetParentItemMapping(itemMappingDic, microsRowRecord, originalDetailInfo)
                    ' Each call returns a new CombineItemProcessing, whose NextSequenceNum carries
                    ' the counter forward to the next record.
                    combineItemProcessing = ProcessItemForCombining(microsRowRecord, baseItemDetail, microsRecords, combineItemProcessing.NextSequenceNum)
                    combinedItemsToRemove.Add(combineItemProcessing.IdToRemove)
                    ' A base-group record is registered only after its own processing, so another
                    ' record finds it as base only if that record's UniqueId is higher; the first
                    ' record per key is kept.
                    Dim baseItemLink = GetBaseItemLink(microsRowRecord)
                    If baseItemLink IsNot Nothing Then
                        If Not itemMappingDic.ContainsKey(baseItemLink.Value.Key) Then
                            itemMappingDic.Add(baseItemLink.Value.Key, baseItemLink.Value.Value)
                        End If
                    End If
                Next

                ' Base records absorbed by a variety record are removed here, and a new List is
                ' built for the caller's cast.
                temp = microsRecords.Where(Function(x) Not combinedItemsToRemove.Contains(x.UniqueId)).ToList()
            End If

            Return temp
        End Function

        ''' <summary>
        ''' Finds the registered base whose (ModifierDetailSeq, trans_seq) equals this record's
        ''' (ModifierParentDetailSeq, trans_seq) and pairs it with that base's original detail info;
        ''' Nothing when either value is missing or not positive, or no base is registered under the
        ''' key.
        ''' </summary>
        Private Function GetParentItemMapping(itemMappingDic As IDictionary(Of CompositeKey, ItemMapping),
                                                     microsRowRecord As MicrosRecord,
                    originalDetailInfo As IDictionary(Of Long, MicrosDetailInfo)) As ItemMappingWithDetailInfo
            Dim itemMappingWithDetailInfo As ItemMappingWithDetailInfo = Nothing
            Dim modifierParentDetailSeq As Integer? = MxDataUtility.TryGetValueFromRow(Of Integer?)(microsRowRecord.MicrosRow, "ModifierParentDetailSeq", Nothing)
            Dim transSeq As Integer? = MxDataUtility.TryGetValueFromRow(Of Integer?)(microsRowRecord.MicrosRow, "trans_seq", Nothing)
            If modifierParentDetailSeq.GetValueOrDefault(0) > 0 AndAlso transSeq.GetValueOrDefault(0) > 0 Then
                Dim itemMapping As ItemMapping = Nothing
                Dim itemMappingId As CompositeKey = New CompositeKey(modifierParentDetailSeq.Value, transSeq.Value)
                If itemMappingDic.TryGetValue(itemMappingId, itemMapping) Then
                    itemMappingWithDetailInfo = New ItemMappingWithDetailInfo With {
                        .ItemMapping = itemMapping,
                        .DetailInfo = originalDetailInfo(itemMapping.UniqueId)
                    }
                End If
            End If

            Return itemMappingWithDetailInfo
        End Function

        Private Function ProcessItemForCombining(microsRowRecord As MicrosRecord, baseItemDetail As ItemMappingWithDetailInfo,
                                                 microsRecords As IEnumerable(Of MicrosRecord), currentSeqNo As Long) As CombineItemProcessing
            Dim processData As CombineItemProcessing = New CombineItemProcessing()
            processData.NextSequenceNum = CInt(currentSeqNo)
            ' No base item: the record is left alone and the counter comes back unchanged.
            If baseItemDetail Is Nothing Then
                Return processData
            End If

            ' A variety record absorbs its base: the base's original detail is merged into the
            ' variety row, the base's UniqueId is returned for removal, and the base mapping takes
            ' the variety row's ModifierDetailSeq, or 0 if missing.
            If IsItemInVarietyGroup(microsRowRecord) Then
                microsRowRecord.IsCombinedItem = True
                UpdateByCombiningTwoModifiers(microsRowRecord.MicrosRow, baseItemDetail.DetailInfo, microsRowRecord.MicrosRow)
                processData.IdToRemove = baseItemDetail.ItemMapping.UniqueId
                baseItemDetail.ItemMapping.ModifierDetailSeq = MxDataUtility.TryGetValueFromRow(microsRowRecord.MicrosRow, "ModifierDetailSeq", 0)

                'Add BEV record for children
                For Each childRecord In microsRecords.Where(Function(x) x.IsCombinedItem AndAlso x.ParentUniqueId = baseItemDetail.ItemMapping.UniqueId)
                    ' Merged children of the base are moved under the variety record, pointed at
                    ' the new ModifierDetailSeq and renumbered from the current counter.
                    childRecord.MicrosRow("ModifierParentDetailSeq") = baseItemDetail.ItemMapping.ModifierDetailSeq
                    childRecord.ParentUniqueId = microsRowRecord.UniqueId
                    childRecord.SequenceNum = processData.NextSequenceNum
                    processData.NextSequenceNum += 1
                Next
            Else
                ' Any other record with a base becomes its child: it is pointed at the base's
                ' current ModifierDetailSeq and given the next sequence number.
                microsRowRecord.MicrosRow("ModifierParentDetailSeq") = baseItemDetail.ItemMapping.ModifierDetailSeq
                microsRowRecord.ParentUniqueId = baseItemDetail.ItemMapping.UniqueId
                microsRowRecord.SequenceNum = processData.NextSequenceNum
                processData.NextSequenceNum += 1
            End If

            Return processData
        End Function

        ''' <summary>
        ''' Each group test reads its comma-separated FamilyGroupSeq list from
        ''' LiveLinkConfiguration.
        ''' </summary>
        Private Function IsItemInToppingGroup(microsRowRecord As MicrosRecord) As Boolean
            Return IsItemInGroupList(microsRowRecord, LiveLinkConfiguration.MicrosItemMappingToppingFamilyGroupSeqList)
        End Function

        Private Function IsItemInVarietyGroup(microsRowRecord As MicrosRecord) As Boolean
            Return IsItemInGroupList(microsRowRecord, LiveLinkConfiguration.MicrosItemMappingVarietyFamilyGroupSeqList)
        End Function

        Private Function IsItemInBaseGroup(microsRowRecord As MicrosRecord) As Boolean
            Return IsItemInGroupList(microsRowRecord, LiveLinkConfiguration.MicrosItemMappingBaseFamilyGroupSeqList)
        End Function

        ''' <summary>
        ''' An empty or missing list matches nothing. Otherwise the list is split on commas into ids
        ''' and the row's FamilyGroupSeq, 0 when absent, is looked up; list 12,15 with
        ''' FamilyGroupSeq 15 gives True.
        ''' </summary>
        Private Function IsItemInGroupList(microsRowRecord As MicrosRecord, groupList As String) As Boolean
            If String.IsNullOrEmpty(groupList) Then
                Return False
            End If

            Dim whiteList As List(Of Long) = General.GetIdList(groupList, ","c)
            Dim familyGroupSeq As Long = MxDataUtility.TryGetValueFromRow(Of Long)(microsRowRecord.MicrosRow, "FamilyGroupSeq", 0L)

            Return whiteList.Contains(familyGroupSeq)
        End Function

        ''' <summary>
        ''' A filter value of all, in any letter case, accepts every surcharge; otherwise the
        ''' surcharge's CategoryId must be in the comma-separated list.
        ''' </summary>
        Private Function IsSurchargeInCategoryWhiteList(surcharge As MicrosSurcharge) As Boolean
            If LiveLinkConfiguration.MicrosSurchargeCategoryIdFilter.ToLower() = "all" Then
                Return True
            End If

            Dim whiteList As List(Of Long) = General.GetIdList(LiveLinkConfiguration.MicrosSurchargeCategoryIdFilter, ","c)

            Return whiteList.Contains(surcharge.CategoryId)
        End Function

        ''' <summary>
        ''' Builds the dictionary entry for a base-group record, keyed by its own ModifierDetailSeq
        ''' and trans_seq.
        ''' </summary>
        Private Function GetBaseItemLink(microsRowRecord As MicrosRecord) As KeyValuePair(Of CompositeKey, ItemMapping)?
            Dim itemMapping As ItemMapping = New ItemMapping(microsRowRecord.UniqueId)
            itemMapping.ModifierDetailSeq = MxDataUtility.TryGetValueFromRow(microsRowRecord.MicrosRow, "ModifierDetailSeq", 0)
            Dim transSeq As Integer? = MxDataUtility.TryGetValueFromRow(Of Integer?)(microsRowRecord.MicrosRow, "trans_seq", Nothing)
            ' Nullable logic: a missing trans_seq makes its comparison Nothing, and True AndAlso
            ' Nothing is Nothing, so check is True only when both values are positive.
            Dim modifierParentDetailBool As Boolean? = itemMapping.ModifierDetailSeq > 0
            Dim check As Boolean? = modifierParentDetailBool AndAlso (transSeq > 0)
            If check IsNot Nothing AndAlso check = True AndAlso IsItemInBaseGroup(microsRowRecord) Then
                Dim itemMappingId As CompositeKey = New CompositeKey(itemMapping.ModifierDetailSeq.Value, transSeq.Value)
                Return New KeyValuePair(Of CompositeKey, ItemMapping)(itemMappingId, itemMapping)
            End If

            ' Nothing means the record is not a usable base item and is not registered.
            Return Nothing
        End Function

    End Module

End Namespace
