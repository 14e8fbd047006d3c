' Turns semicolon-separated "name=value" configuration strings into lazily built lookup
' dictionaries for service types, combine service types, order channels and surcharge categories,
' and translates Micros codes through them with fixed fallbacks. The Prepare methods must run
' before GetServiceType and MapOrderChannel, which index their dictionaries without a Nothing
' check, and before GetSpeedOfServiceInfoForCheck, which reads the service mappings. The SQLEncode
' overloads and NullEncode render values as SQL literals with an optional trailing comma, always
' using invariant-culture number text. The query functions build SQL text for one check, run it
' through modLiveLink.RENVATECGeneric_ListAll and log failures, returning Nothing or False instead
' of throwing.
Imports Brinofen.BusinessObjects.LiveLink
Imports System.Text
Imports Brinofen.POS.Common
Imports System.Globalization
Imports RENVATEC.Utilities

Namespace Micros3700
Partial Public Module Micros

    ''' <summary>
    ''' Carries a next sequence number together with an id to remove; IdToRemove starts at -1 rather
    ''' than 0.
    ''' </summary>
    Private Class CombineItemProcessing

        Public NextSequenceNum As Integer

        Public IdToRemove As Integer = -1

    End Class

    ''' <summary>
    ''' Keeps an ItemMapping and its MicrosDetailInfo together so both can be passed or stored as
    ''' one value.
    ''' </summary>
    Private Class ItemMappingWithDetailInfo

        Public ItemMapping As ItemMapping

        Public DetailInfo As MicrosDetailInfo

    End Class

    ''' <summary>
    ''' Merges a base item with one of its second-level rows: each money field becomes the base
    ''' amount divided by the section count plus the second row's own amount. For example, a base
    ''' PollAmount of 10 with NumberOfSections 2 and a second-row PollAmount of 1.5 gives 10 / 2 +
    ''' 1.5 = 6.5. The row then gets a composite PluCode, PluCodeId 0 and no parent sequence, so it
    ''' stands alone.
    ''' </summary>
    Private Sub UpdateByCombiningTwoModifiers(ByRef rowToUpdate As DataRow, originalBaseInfo As MicrosDetailInfo, secondLvlRow As DataRow)
        ' 1 is passed as the fallback, so a row without a section count leaves the base amounts
        ' undivided.
        Dim itemsDivider As Integer = MxDataUtility.TryGetValueFromRow(secondLvlRow, "NumberOfSections", 1)
        rowToUpdate("PollAmount") = originalBaseInfo.PollAmount / itemsDivider + CDec(MxDataUtility.TryGetValueFromRow(secondLvlRow, "PollAmount", 0D))
        rowToUpdate("ItemDiscount") = originalBaseInfo.ItemDiscount / itemsDivider + CDec(MxDataUtility.TryGetValueFromRow(secondLvlRow, "ItemDiscount", 0D))
        rowToUpdate("ItemDiscountTax") = originalBaseInfo.ItemDiscountTax / itemsDivider + CDec(MxDataUtility.TryGetValueFromRow(secondLvlRow, "ItemDiscountTax", 0D))
        rowToUpdate("Tax") = originalBaseInfo.Tax / itemsDivider + CDec(MxDataUtility.TryGetValueFromRow(secondLvlRow, "Tax", 0D))
        ' The composite code joins the base PLU id, the second row's PLU id and its price level
        ' with hyphens, turning every "L" in the price level into "P" (a level "L2" becomes "P2").
        rowToUpdate("PluCode") = originalBaseInfo.PluCodeId + "-" + MxDataUtility.TryGetValueFromRow(secondLvlRow, "PluCodeId", String.Empty) + "-" + MxDataUtility.TryGetValueFromRow(secondLvlRow, "PriceLevel", String.Empty).Replace("L", "P")
        rowToUpdate("PluCodeId") = 0
        ' Tax applies to the merged row when either the base item or the second-level row applies
        ' it, stored as 1 or 0.
        rowToUpdate("ApplyTax") = If(originalBaseInfo.ApplyTax Or Convert.ToBoolean(MxDataUtility.TryGetValueFromRow(secondLvlRow, "ApplyTax", 0)), 1, 0)
        rowToUpdate("ModifierParentDetailSeq") = DBNull.Value
    End Sub

    ''' <summary>
    ''' Sets the Pos Item's Plu Code.
    ''' </summary>
    Private Sub SetPluCode(ByRef dsCheck As List(Of MicrosRecord))
        ' Only rows that are not flagged as combined and whose dtl_type is "M" get PLUCode copied
        ' from PluCodeId. Every other row keeps whatever PLUCode it already holds.
        For Each record In dsCheck
            Dim row As DataRow = record.MicrosRow

            If Not record.IsCombinedItem AndAlso MxDataUtility.TryGetValueFromRow(Of String)(row, "dtl_type", String.Empty) = "M" Then
                'If the dtl_type is M for the detail
                row.Item("PLUCode") = MxDataUtility.TryGetValueFromRow(Of Int64?)(row, "PluCodeId", Nothing)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Encloses the text argument in single quotes and encodes single quotes in the text.
    ''' </summary>
    ''' <param name="sql">The text to be encoded.</param>
    Private Function SQLEncode(sql As String, Optional IncludeComma As Boolean = True) As String
        ' Doubling each single quote keeps the value inside one SQL string literal: O'Neil becomes
        ' 'O''Neil'. With the comma, Trim drops the trailing space before ", " is added, giving
        ' "'O''Neil', ". Without it the result ends in a single space.
        sql = "'" & Replace(sql, "'", "''") & "' "
        If IncludeComma Then
            sql = Trim(sql) & ", "
        End If
        Return sql
    End Function

    Private Function SQLEncode(sql As Long, Optional IncludeComma As Boolean = True) As String
        ' Whole numbers go out unquoted; with the comma the text is "42, ", without it just "42",
        ' with no trailing space.
        Return If(IncludeComma, sql.ToString & ", ", sql.ToString)
    End Function

    Private Function SQLEncode(sql As Integer, Optional IncludeComma As Boolean = True) As String
        Return If(IncludeComma, sql.ToString & ", ", sql.ToString)
    End Function

    Private Function SQLEncode(sql As Double, Optional IncludeComma As Boolean = True) As String
        ' Invariant culture keeps "." as the decimal separator, so 3.5 is written "3.5, " even
        ' under a culture that would write "3,5" and so split the value across two SQL list items.
        Return If(IncludeComma, ToCultureSafeString(sql) & ", ", ToCultureSafeString(sql))
    End Function

    Private Function ToCultureSafeString(value As Double) As String
        Return value.ToString(CultureInfo.InvariantCulture)
    End Function

    Private Function SQLEncode(sql As Single, Optional IncludeComma As Boolean = True) As String
        Return If(IncludeComma, sql.ToString(CultureInfo.InvariantCulture) & ", ", sql.ToString(CultureInfo.InvariantCulture))
    End Function

    Private Function SQLEncode(sql As DateTime, Optional IncludeComma As Boolean = True) As String
        ' The date is formatted as text and sent through the string overload, so it comes out
        ' quoted like any other string literal.
        Return SQLEncode(Format(sql, "yyyy-MM-dd HH:mm:ss"), IncludeComma)
    End Function

    Private Function SQLEncode(sql As System.Nullable(Of Int64), Optional includeComma As Boolean = True) As String
        ' A value renders as "42, " or "42 " (note the trailing space in both forms), while an
        ' empty nullable becomes an unquoted NULL.
        If sql.HasValue AndAlso sql IsNot Nothing Then
            Return String.Format("{0}{1} ", sql.Value, If(includeComma, ",", ""))
        Else
            Return NullEncode(includeComma)
        End If
    End Function

    Private Function SQLEncode(sql As System.Nullable(Of Decimal), Optional includeComma As Boolean = True) As String
        If sql.HasValue AndAlso sql IsNot Nothing Then
            ' Decimal values use the invariant culture for the same separator reason as the Double
            ' overload; an empty nullable becomes NULL.
            Return String.Format("{0}{1} ", ToCultureSafeString(sql.Value), If(includeComma, ",", ""))
        Else
            Return NullEncode(includeComma)
        End If
    End Function

    Private Function ToCultureSafeString(value As Decimal) As String
        Return value.ToString(CultureInfo.InvariantCulture)
    End Function

    Private Function SQLEncode(sql As System.Nullable(Of DateTime), Optional includeComma As Boolean = True) As String
        If sql.HasValue AndAlso sql IsNot Nothing Then
            ' A present value is formatted and routed through the string overload, so it is
            ' quoted; an empty one yields NULL.
            Return SQLEncode(Format(sql, "yyyy-MM-dd HH:mm:ss"), includeComma)
        Else
            Return NullEncode(includeComma)
        End If
    End Function

    Private Function NullEncode(includeComma As Boolean) As String
        ' Yields "NULL, " or "NULL ", matching the spacing of the nullable numeric overloads.
        Return String.Format("NULL{0} ", If(includeComma, ",", ""))
    End Function

    ''' <summary>
    ''' Builds the dictionary only on the first call. An entry "X=Y" maps service type Y to service
    ''' type X, and both names are parsed case-insensitively. The dictionary is assigned before
    ''' parsing, so after a rethrow it keeps the entries already read and later calls do not rebuild
    ''' it.
    ''' </summary>
    Private Sub PrepareCombineServiceTypeMappings()
        If _combineServiceMappings Is Nothing Then
            _combineServiceMappings = New Dictionary(Of SalesServiceType, SalesServiceType)

            Dim listOfServiceType As String = LiveLinkConfiguration.MicrosCombineServiceTypeMapping
            Dim serviceType As String() = listOfServiceType.Split(";"c)

            For Each serviceMapping In serviceType

                Dim mapping As String() = serviceMapping.Split("="c)
                ' Entries without exactly one "=", including the empty piece left by a trailing
                ' ";", are skipped.
                If mapping.Length = 2 Then
                    Try
                        ' Assigning through the indexer means a repeated key keeps the last
                        ' mapping read.
                        _combineServiceMappings(GetSalesServiceTypeEnum(mapping(1))) = GetSalesServiceTypeEnum(mapping(0))
                    Catch ex As ArgumentException
                        ' An unknown enum name is logged as a warning and then rethrown to the
                        ' caller.
                        modLiveLink.LogEvent(EventLogEntryType.Warning, "Combine Service mappings in configuration file are invalid." & "{0} is not a valid key, (value is {1}), Error: {2}", mapping(0), mapping(1), ex)
                        Throw
                    End Try
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Maps a Micros numeric order type (the right side of each "name=code" entry) to a
    ''' SalesServiceType named on the left. Only ArgumentException from a bad name is logged before
    ''' the rethrow; a non-numeric code raises InvalidCastException, which this handler does not
    ''' catch.
    ''' </summary>
    Private Sub PrepareServiceTypeMappings()
        If _serviceMappings Is Nothing Then
            _serviceMappings = New Dictionary(Of Integer, SalesServiceType)

            Dim listOfServiceType As String = LiveLinkConfiguration.MicrosServiceTypeMapping
            Dim serviceType As String() = listOfServiceType.Split(";"c)

            For Each serviceMapping In serviceType

                Dim mapping As String() = serviceMapping.Split("="c)
                If mapping.Length = 2 Then
                    Try
                        _serviceMappings(CType(mapping(1), Integer)) = GetSalesServiceTypeEnum(mapping(0))
                    Catch ex As ArgumentException
                        modLiveLink.LogEvent(EventLogEntryType.Warning, "Service mappings in configuration file are invalid." & "{0} is not a valid key, (value is {1}), Error: {2}", mapping(0), mapping(1), ex)
                        Throw
                    End Try
                End If
            Next
        End If
    End Sub

    Private Function GetSalesServiceTypeEnum(text As String) As SalesServiceType
        ' Enum.Parse ignores case here and throws ArgumentException for a name that matches no
        ' member.
        Return CType([Enum].Parse(GetType(SalesServiceType), text, True), SalesServiceType)
    End Function

    ''' <summary>
    ''' Keys are the right side of each "name=code" entry, upper-cased, because MapOrderChannel
    ''' looks them up by the channel number's string form. An entry whose name is not a
    ''' SalesOrderChannel member is dropped silently, so that channel later maps to 0.
    ''' </summary>
    Private Sub PrepareOrderChannelMappings(orderChannelTypeMappings As String)
        If _orderChannelMappings Is Nothing Then
            _orderChannelMappings = New Dictionary(Of String, SalesOrderChannel)

            Dim orderChannels() As String = orderChannelTypeMappings.Split(";"c)

            For Each orderChannel In orderChannels

                Dim mapping As String() = orderChannel.Split("="c)
                If mapping.Length = 2 Then
                    Try
                        _orderChannelMappings(mapping(1).ToUpper) = CType(CShort([Enum].Parse(GetType(SalesOrderChannel), mapping(0), True)), SalesOrderChannel)
                    Catch ex As ArgumentException
                        ' DO NOTHING, LET BE 0/"NULL"
                    End Try
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Maps a numeric surcharge category id (right side) to a category label (left side). Entries
    ''' with a bad id are logged and skipped, and the loop goes on with the rest.
    ''' </summary>
    Private Sub PrepareSurchargeCategoryMappings(surchargeCategoryMappingsList As String)
        If _surchargeCategoryMappings Is Nothing Then
            _surchargeCategoryMappings = New Dictionary(Of Integer, String)

            Dim surchargeCategoryMappings As String() = surchargeCategoryMappingsList.Split(";"c)

            For Each orderChannel In surchargeCategoryMappings

                Dim mapping As String() = orderChannel.Split("="c)
                If mapping.Length = 2 Then
                    Try
                        _surchargeCategoryMappings(CType(mapping(1), Integer)) = mapping(0)
                    Catch ex As ArgumentException
                        ' DO NOTHING, LET BE 0/"NULL"
                        modLiveLink.LogEvent("PrepareSurchargeCategoryMappings: Error loading Surcharge Category Mappings", EventLogEntryType.Error, 0)
                    Catch ex As InvalidCastException
                        ' DO NOTHING, LET BE 0/"NULL"
                        modLiveLink.LogEvent("PrepareSurchargeCategoryMappings: Error loading Surcharge Category Mappings", EventLogEntryType.Error, 0)
                    End Try

                End If
            Next
        End If
    End Sub

    Private Function GetServiceType(serviceType As Integer) As SalesServiceType
        ' Codes with no configured mapping come back as SalesServiceType.Unknown.
        If _serviceMappings.ContainsKey(serviceType) Then
            Return _serviceMappings(serviceType)
        Else
            Return SalesServiceType.Unknown
        End If
    End Function

    Private Function GetCombineServiceType(serviceTypeToBeConverted As SalesServiceType) As SalesServiceType?
        ' Nothing, rather than a default enum value, tells the caller that no combine mapping
        ' exists or that the mappings were never prepared.
        If _combineServiceMappings IsNot Nothing AndAlso _combineServiceMappings.ContainsKey(serviceTypeToBeConverted) Then
            Return New SalesServiceType?(_combineServiceMappings(serviceTypeToBeConverted))
        Else
            Return Nothing
        End If
    End Function

    Private Function MapOrderChannel(orderChannel As Integer) As Integer

        Dim mappedChannel As SalesOrderChannel
        ' Looks the code up by its decimal string, matching the keys stored from configuration,
        ' and returns 0 when it is absent.
        If Not _orderChannelMappings.TryGetValue(orderChannel.ToString(), mappedChannel) Then
            Return 0
        Else
            Return mappedChannel
        End If
    End Function

    Private Function MapSurchargeCategory(surcharge As MicrosSurcharge) As String
        ' "Surcharge" is the label kept when no mapping exists, the mappings are not loaded, or
        ' the lookup fails.
        Dim surchargeCategory As String = "Surcharge"

        Try
            If _surchargeCategoryMappings IsNot Nothing AndAlso _surchargeCategoryMappings.ContainsKey(surcharge.CategoryId) Then
                surchargeCategory = _surchargeCategoryMappings(surcharge.CategoryId)
            End If
        Catch ex As Exception
            modLiveLink.LogEvent(EventLogEntryType.Error, ex.Message)
        End Try

        Return surchargeCategory
    End Function

    Private Sub PrepareLoyaltyCardCodes()
        ' Splits on commas only, so spaces around each code stay in the stored values.
        _loyaltyCardCodes = LiveLinkConfiguration.MicrosLoyaltyCardCode.Split(","c)
    End Sub

    ''' <summary>
    ''' With both features enabled the service type is shifted into the bits above the low byte and
    ''' OR-ed with the order channel: service type 3 and channel 5 give 3 &lt;&lt; 8 = 768, and 768
    ''' Or 5 = 773. If either argument is Nothing, the lifted operators make the result Nothing.
    ''' With only one feature enabled, that value is returned as it stands. With neither enabled, or
    ''' after an exception, the function ends without a Return and yields Nothing.
    ''' </summary>
    Private Function GetFlagForHeader(serviceType As Integer?, orderChannel As Integer?) As Int64?
        Try
            If (LiveLinkConfiguration.MicrosServiceTypeEnabled And LiveLinkConfiguration.MicrosOrderChannelEnabled) Then
                Dim serviceTypeTemp = serviceType << 8
                Dim FlagForHeader = serviceTypeTemp Or orderChannel
                Return CType(FlagForHeader, Int64?)
            ElseIf (LiveLinkConfiguration.MicrosServiceTypeEnabled And Not LiveLinkConfiguration.MicrosOrderChannelEnabled) Then
                Return CType(serviceType, Int64?)
            ElseIf (Not LiveLinkConfiguration.MicrosServiceTypeEnabled And LiveLinkConfiguration.MicrosOrderChannelEnabled) Then
                Return CType(orderChannel, Int64?)
            End If
        Catch ex As Exception
            modLiveLink.LogEvent("MarkReadyToSend error: ", EventLogEntryType.Warning, 0)
        End Try
    End Function


    Private Function GetSpeedOfServiceInfoForCheck(chkSeq As Integer) As MicrosSpeedOfServiceInfo

        Dim sbQuery As New StringBuilder()

        ' For each of the speed of service events, for a Micros3700 system, retrieve the first timestamp
        ' for the event and its associated user only.
        ' If dayparts are ever handled/handed over by LiveLink, just remove the MIN() and the GROUP BY bits in order to
        ' get every change in the event; do not forget that in that case, what will come through as the CONFIRMED event
        ' will actually be whatever happens to be the "first daypart" for the check, in other words, it will be the earliest
        ' confirmed, bump, transfer and/or dispatch event time.

        ' WHAT DOES HAVE TO BE INITIALLY TRIGGERED IS THE CONFIRMED EVENT
        Dim microsNoneServiceType As Integer = (_serviceMappings.Where(Function(x) x.Value = SalesServiceType.None)).FirstOrDefault.Key

        ' MODIFY THIS LINE AND THE LINE WHERE WE CALCULATE MICROS EventTime BELOW IF OTHER 3700 ORDER TYPES
        ' NEED TO BE ABLE TO PERFORM AN ORDER RECALL AND BE PROCESSED AS NEW ORDERS
        Dim microsRetrieveOrdersType As Integer = (_serviceMappings.Where(Function(x) x.Value = SalesServiceType.Retrieve)).FirstOrDefault.Key

        ' One row per check joins the check, its clerk and its dispatch details. Only the first
        ' row returned is used.
        sbQuery.Append("SELECT C.chk_seq as CheckSeq, ")
        ' The clerk's name columns come from configuration, so the field names are spliced
        ' directly into the query text.
        sbQuery.AppendFormat("E.{0} + ' ' + e.{1} As [ClerkName], ", LiveLinkConfiguration.MicrosFirstNameField, LiveLinkConfiguration.MicrosLastNameField)
        ' Order types mapped to None or Retrieve use the check's open time as the confirmed time,
        ' while all others use the kitchen sent time. A missing mapping contributes key 0 through
        ' FirstOrDefault.
        sbQuery.AppendFormat("CASE WHEN  C.order_type_seq in ({0},{1}) THEN  C.chk_open_date_time ELSE DD.sent_tm END as [ConfirmedTime], ", microsNoneServiceType, microsRetrieveOrdersType)
        sbQuery.Append("DD.kds_prep_done_tm as [BumpTime], CD.transfer_time as [TransferTime], DD.dispatch_tm as [DispatchTime], CD.delivery_time as [DeliveryTime], ")
        sbQuery.Append("DD.user_promise_tm as [PromiseTime], CD.delivery_num As [DispatchId], E.obj_num As [ClerkId], CD.num_orders_dispatched As [NumberOfOrdersDispatched] ")
        sbQuery.Append("FROM ")
        sbQuery.AppendFormat(" {0}chk_dtl as C ", TablePrefix)
        sbQuery.AppendFormat(" JOIN {0}emp_def as E on C.emp_seq = E.emp_seq ", TablePrefix)
        sbQuery.AppendFormat(" JOIN {0}chk_dispatch_dtl as DD on C.chk_seq = DD.chk_seq ", TablePrefix)
        ' The left join keeps checks that have no custom delivery row; their delivery columns come
        ' back as NULL.
        sbQuery.Append(" LEFT JOIN custom.delivery_check_data as CD ON DD.chk_seq = CD.chk_seq ")
        sbQuery.Append("WHERE ")
        ' Cancelled checks are excluded, so they produce no speed-of-service info.
        sbQuery.Append("  c.ob_ccs05_chk_cancelled = 'F' ")
        sbQuery.AppendFormat(" AND C.chk_seq = {0} ", chkSeq)

        Try
            Dim dsDeliveryData As DataSet = Nothing
            Dim eText As String = Nothing
            ' The call reports success as a Boolean and fills the dataset and error text through
            ' its reference arguments.
            If modLiveLink.RENVATECGeneric_ListAll(True, sbQuery.ToString(), "delivery_check_data", dsDeliveryData, eText, True) Then
                If dsDeliveryData.Tables(0).Rows.Count > 0 Then
                    ' No matching row also ends in Nothing, the same result as a failed query.
                    Return New MicrosSpeedOfServiceInfo(dsDeliveryData.Tables(0).Rows(0))
                End If
            Else
                modLiveLink.LogEvent("GetMicrosDeliveryInfoForCheck SQL Error: " & eText & vbCrLf & vbCrLf & "Query: " & sbQuery.ToString, EventLogEntryType.Error, 0)
                Return Nothing
            End If
        Catch e As Exception
            modLiveLink.LogEvent("GetMicrosDeliveryInfoForCheck Error: " & e.Message, EventLogEntryType.Error, 0)
            Return Nothing
        End Try

        Return Nothing

    End Function


    ''' <summary>
    ''' Returns the total amount and inclusive tax of surcharge lines (discount/service type "S")
    ''' for one check, grouped by surcharge name and category. Only the latest transaction holding a
    ''' surcharge line with a nonzero count is summed, and only the first group row is returned.
    ''' </summary>
    Private Function GetSurchargesForCheck(chkSeq As Integer) As MicrosSurcharge

        Dim sbQuery As New StringBuilder()

        sbQuery.Append("SELECT DM.name As SurchargeName, DM.cat As SurchargeCategory, SUM(D.rpt_ttl) As SurchargeAmount, SUM(D.inclusive_tax_ttl) As SurchargeTax ")
        sbQuery.Append("FROM micros.chk_dtl as C ")
        sbQuery.Append("JOIN micros.trans_dtl As T on C.chk_seq = T.chk_seq ")
        sbQuery.Append("JOIN micros.dtl as D on T.trans_seq = D.trans_seq ")
        sbQuery.Append("LEFT JOIN micros.dsvc_dtl as DD on d.trans_seq = DD.trans_seq and d.dtl_seq = DD.dtl_seq ")
        sbQuery.Append("LEFT JOIN micros.dsvc_def as DM on DD.dsvc_seq = DM.dsvc_seq ")

        ' JOIN THE MOST RECENT TRANSACTION GROUPING (trans_dtl) WITH NOVALUE DETAIL ITEM LINE (dtl)
        sbQuery.Append("JOIN ( ")
        ' The subquery picks the highest trans_seq on this check that has a surcharge detail with
        ' a nonzero report count; the join below limits the sums to that transaction.
        sbQuery.Append("select MAX(D.trans_seq) AS trans_seq FROM micros.chk_dtl AS C ")
        sbQuery.Append("JOIN micros.trans_dtl AS T " & vbTab & "ON C.chk_seq = T.chk_seq ")
        sbQuery.Append("JOIN micros.dtl AS D ON T.trans_seq = D.trans_seq ")
        sbQuery.Append("LEFT OUTER JOIN micros.dsvc_dtl AS DD ON d.trans_seq = DD.trans_seq  AND d.dtl_seq = DD.dtl_seq ")
        sbQuery.Append("LEFT OUTER JOIN micros.dsvc_def AS DM ON DD.dsvc_seq = DM.dsvc_seq ")
        sbQuery.AppendFormat("where C.chk_seq = {0} and DM.type = 'S'  and d.rpt_cnt <> 0 ", chkSeq)
        sbQuery.Append(") AS TS on TS.trans_seq = D.trans_seq ")

        ' Repeating the "S" filter on the left-joined definition table drops every detail line
        ' that is not a surcharge.
        sbQuery.AppendFormat("where C.chk_seq = {0} and DM.type = 'S' ", chkSeq)
        sbQuery.Append("group by DM.name, DM.cat ")

        Try
            Dim dsData As DataSet = Nothing
            Dim sqlError As String = Nothing

            Dim result = modLiveLink.RENVATECGeneric_ListAll(True, sbQuery.ToString(), "surcharge_check_data", dsData, sqlError, True)
            If result Then
                If dsData.Tables(0).Rows.Count > 0 Then
                    ' Nothing is returned when the query succeeds with no rows as well as on
                    ' failure.
                    Return New MicrosSurcharge(dsData.Tables(0).Rows(0))
                End If
            Else
                modLiveLink.LogEvent("GetSurchargesForCheck SQL Error: " & sqlError & vbCrLf & vbCrLf & "Query: " & sbQuery.ToString, EventLogEntryType.Error, 0)
                Return Nothing
            End If
        Catch ex As Exception
            modLiveLink.LogEvent("GetSurchargesForCheck Error: " & ex.Message, EventLogEntryType.Error, 0)
            Return Nothing
        End Try

        Return Nothing

    End Function

    ' SpeedOfServiceEvents, LoyaltyStatus and ControlEvent stood here a second time with fewer
    ' members; the module builds the fuller copies in Micros.SalesRowsAndLoyalty.vb and
    ' Micros.DrawerSkimAndChecks.vb.

    Private Function Micros3700_GetAuditInfoForTransactionItem(chkSeq As Integer, transSeq As Integer, detailId As Integer, ByRef dsAuditInfo As DataSet) As Boolean

        ' Reads the reason text recorded for menu-item details ("M") with a negative check total,
        ' matched by check, transaction and detail id. True means only that the query ran; the
        ' caller must still check whether dsAuditInfo has rows.
        Dim sbQuery As New StringBuilder()
        sbQuery.AppendFormat("select R.name As [ReasonText] from {0}chk_dtl As CD ", TablePrefix)
        sbQuery.AppendFormat("join {0}trans_dtl AS TD on CD.chk_seq = TD.chk_seq ", TablePrefix)
        sbQuery.AppendFormat("join {0}dtl D on TD.trans_seq = D.trans_seq ", TablePrefix)
        sbQuery.AppendFormat("join {0}reason_def as R on D.reason_seq = R.reason_seq ", TablePrefix)
        ' Table names take TablePrefix, while the ids are inserted as plain integers.
        sbQuery.AppendFormat("where CD.chk_seq = {0}  and D.dtl_type = 'M' and D.chk_ttl < 0 ", chkSeq)
        sbQuery.AppendFormat("and D.dtl_id = {0} and TD.trans_seq = {1}", detailId, transSeq)

        Try
            Dim sqlErr As String = Nothing
            If modLiveLink.RENVATECGeneric_ListAll(True, sbQuery.ToString(), "reason_def", dsAuditInfo, sqlErr, True) Then
                Return True
            Else
                modLiveLink.LogEvent("GetMicrosDeliveryInfoForCheck SQL Error: " & sqlErr & vbCrLf & vbCrLf & "Query: " & sbQuery.ToString, EventLogEntryType.Error, 0)
                Return False
            End If
        Catch e2 As Exception
            modLiveLink.LogEvent("GetMicrosDeliveryInfoForCheck Error: " & e2.Message, EventLogEntryType.Error, 0)
            Return False
        End Try

    End Function

End Module
End Namespace
