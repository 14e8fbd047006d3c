' Turns the meal-deal, discount, coupon and adjective elements of a Compris sale XML into sale
' objects, and adds helpers for service-type mappings, business-date formatting and the
' tbSalesMain database. ProcessSaleMealDeal walks a meal deal's child elements and hands nested
' elements to ProcessSaleDiscount, ProcessSaleCoupon, ProcessSaleItemNoun and ProcessDeptClass. It
' then passes the result through the overridable SpecificProcessMealDeal hook before adding it to
' Sale.MealDeals. DBOpen opens DBConnection and starts the DBTransaction that the lookup commands
' run in, and DBClose ends it and closes the connection. The GetTransactionId family writes its
' result into the shared TransactionId and TransactionVersion fields, reading rows through
' DbCommand_List.
Imports System.Xml
Imports System.Collections.Generic
Imports Brinofen.POS.Common
Imports Brinofen.BusinessObjects.LiveLink

Namespace MxCompris
    Partial Public Class Compris

#Region " Process Functions "

        ''' <summary>
        ''' Process the Sale MealDeal item
        ''' </summary>
        Private Function ProcessSaleMealDeal(ByVal XmlElem As XmlNode) As Boolean
            ' Only a failed coupon or an exception turns this False. The results of the noun,
            ' discount and dept-class helpers are not checked here.
            Dim DataOK = True
            Try
                Dim XmlChildElem As XmlNode

                Dim mealDeal As New SaleMealDeal

                ' The type attribute is read before the children because the coupon branch below
                ' depends on it. It defaults to an empty string when absent.
                GetXmlAttribute(XmlElem, "type", mealDeal.Type, "")

                ' Children are matched by element name, and unknown names are ignored. Order
                ' matters for coupons: a coupon element is given the Quantity read so far, so a
                ' coupon that comes before "quantity" does not see the XML quantity.
                For Each XmlChildElem In XmlElem.ChildNodes
                    Select Case XmlChildElem.Name
                        Case "quantity"
                            GetXmlChildValue(XmlChildElem, mealDeal.Quantity, 0)

                        Case "description"
                            GetXmlChildValue(XmlChildElem, mealDeal.Description, "")

                        Case "unit-price"
                            GetXmlChildValue(XmlChildElem, mealDeal.UnitPrice, 0.0)

                        Case "unit-discount-amount"
                            GetXmlChildValue(XmlChildElem, mealDeal.UnitDiscountAmount, 0.0)

                        Case "promotion-code"
                            GetXmlChildValue(XmlChildElem, mealDeal.PromotionCode, 0)

                        Case "ext-link-id"
                            GetXmlChildValue(XmlChildElem, mealDeal.ExtLinkID, 0)

                        Case "system-id"
                            GetXmlChildValue(XmlChildElem, mealDeal.SystemId, 0)

                        Case "noun"
                            ProcessSaleItemNoun(XmlChildElem, mealDeal.Items)

                        Case "discount"
                            ' ProcessSaleDiscount replaces the discount with a new object, so when
                            ' several discount elements appear only the last one is kept.
                            ProcessSaleDiscount(XmlChildElem, mealDeal.Discount)

                        Case "coupon"

                            ' Coupons on a void meal deal are skipped, so voiding a deal never
                            ' adds coupons to the sale.
                            If Not String.IsNullOrEmpty(mealDeal.Type) AndAlso mealDeal.Type = "void" Then
                                'Do nothing
                            Else
                                ' Coupons go into the sale-level Sale.Coupons list, not into the
                                ' meal deal, and the deal's quantity is passed so it can be
                                ' applied to them. On failure Exit Try skips the Add below, so the
                                ' whole meal deal is dropped and False is returned.
                                If Not ProcessSaleCoupon(XmlChildElem, Sale.Coupons, mealDeal.Quantity) Then
                                    DataOK = False
                                    Exit Try
                                End If
                            End If

                        Case "dept-class"
                            ProcessDeptClass(XmlChildElem, mealDeal.DepartmentID, mealDeal.DepartmentName, mealDeal.ClassID, mealDeal.ClassName)

                        Case "void-type"
                            GetXmlChildValue(XmlChildElem, mealDeal.voidType, "")
                    End Select
                Next XmlChildElem

                ' The hook runs before the deal is added, so an override can still change it. The
                ' base version copies Id into PluCodeID.
                SpecificProcessMealDeal(mealDeal)
                Me.Sale.MealDeals.Add(mealDeal)

            Catch ex As Exception
                ' An exception means the meal deal is not added, but coupons already added to
                ' Sale.Coupons stay there.
                DataOK = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [ProcessSaleMealDeal] - " & ex.Message)
            End Try

            Return DataOK
        End Function

        ''' <summary>
        ''' Overridable hook that sees each parsed meal deal just before it is stored. The default
        ''' only copies Id into PluCodeID.
        ''' </summary>
        Protected Overridable Sub SpecificProcessMealDeal(ByVal mealDeal As SaleMealDeal)
            mealDeal.PluCodeID = mealDeal.Id
        End Sub

        ''' <summary>
        ''' Process the Sale Discount item
        ''' </summary>
        Private Function ProcessSaleDiscount(ByVal DiscountElem As XmlNode, ByRef Discount As SaleDiscount) As Boolean
            Dim DataOK = True
            Try
                ' A new SaleDiscount is always created and handed back through ByRef. The caller
                ' receives it even when a later child throws, filled only as far as parsing got.
                Discount = New SaleDiscount

                Dim DiscountChildElem As XmlNode
                For Each DiscountChildElem In DiscountElem.ChildNodes
                    Select Case DiscountChildElem.Name
                        Case "amount"
                            GetXmlChildValue(DiscountChildElem, Discount.Amount, 0.0)

                        Case "description"
                            GetXmlChildValue(DiscountChildElem, Discount.Description, "")

                        Case "plu-number"
                            GetXmlChildValue(DiscountChildElem, Discount.plu, "")

                        Case "percent"
                            GetXmlChildValue(DiscountChildElem, Discount.Percent, 0.0)

                        Case "discount-type"
                            GetXmlChildValue(DiscountChildElem, Discount.Type, 0)

                        Case "dept-class"
                            ' Department and class values are written straight into the discount's
                            ' fields by ProcessDeptClass.
                            ProcessDeptClass(DiscountChildElem, Discount.DepartmentId, Discount.DepartmentName, Discount.ClassId, Discount.ClassName)

                        Case "security-operator"
                            ' The operator who authorised the discount is parsed into its own
                            ' object.
                            ProcessSaleOperator(DiscountChildElem, Discount.SecurityOperator)
                    End Select
                Next DiscountChildElem

            Catch ex As Exception
                DataOK = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [ProcessSaleDiscount] - " & ex.Message)
            End Try

            Return DataOK
        End Function

        ''' <summary>
        ''' Process th Sale Coupon item
        ''' </summary>
        Private Function ProcessSaleCoupon(ByVal CouponElem As XmlNode, ByRef Coupons As List(Of SaleCoupon), Optional ByVal masterQuantity As Integer = 1) As Boolean
            Dim DataOK = True
            Try
                Dim CouponChildElem As XmlNode
                ' Each coupon element yields one SaleCoupon. It is added only after all its
                ' children are read, so an exception leaves the list unchanged.
                Dim coupon As New SaleCoupon

                For Each CouponChildElem In CouponElem.ChildNodes
                    Select Case CouponChildElem.Name
                        Case "amount"
                            GetXmlChildValue(CouponChildElem, coupon.Amount, 0.0)

                        Case "quantity"
                            GetXmlChildValue(CouponChildElem, coupon.Quantity, 0)

                        Case "description"
                            GetXmlChildValue(CouponChildElem, coupon.Description, "")

                        Case "plu-number"
                            GetXmlChildValue(CouponChildElem, coupon.plu, "")

                        Case "coupon-type"
                            GetXmlChildValue(CouponChildElem, coupon.Type, 0)

                        Case "dept-class"
                            ProcessDeptClass(CouponChildElem, coupon.DepartmentId, coupon.DepartmentName, coupon.ClassId, coupon.ClassName)

                        Case "security-operator"
                            ProcessSaleOperator(CouponChildElem, coupon.SecurityOperator)
                    End Select
                Next CouponChildElem

                ' When the configuration flag is set, the coupon quantity is scaled by the
                ' parent's quantity. For example, a coupon quantity of 1 on a meal deal of
                ' quantity 3 becomes 3. With the default masterQuantity of 1 the value is left as
                ' is.
                If LiveLinkConfiguration.ComprisApplyParentItemQuantityToCoupon Then
                    coupon.Quantity *= masterQuantity
                End If
                Coupons.Add(coupon)
            Catch ex As Exception
                DataOK = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [ProcessSaleCoupon] - " & ex.Message)
            End Try

            Return DataOK
        End Function

        ''' <summary>
        ''' Process the Sale Adjective item
        ''' </summary>
        Private Function ProcessAdjective(ByVal AdjectiveElem As XmlNode, ByRef Adjectives As ArrayList) As Boolean
            Dim DataOK = True
            Try
                Dim AdjectiveChildElem As XmlNode
                ' One Adjective is built per element. me-link-index fills Id, and system-id is
                ' read as a Long, as the 0L default shows.
                Dim Adjective As New Adjective

                For Each AdjectiveChildElem In AdjectiveElem.ChildNodes
                    Select Case AdjectiveChildElem.Name
                        Case "description"
                            GetXmlChildValue(AdjectiveChildElem, Adjective.Description, "")

                        Case "me-link-index"
                            GetXmlChildValue(AdjectiveChildElem, Adjective.Id, 0)

                        Case "system-id"
                            GetXmlChildValue(AdjectiveChildElem, Adjective.SystemId, 0L)
                    End Select
                Next AdjectiveChildElem

                ' The adjective is added to the caller's ArrayList only when every child parsed
                ' without an exception.
                Adjectives.Add(Adjective)

            Catch ex As Exception
                DataOK = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [ProcessAdjective] - " & ex.Message)
            End Try

            Return dataOk
        End Function
#End Region

        ''' <summary>
        ''' Parses a string of Name=key pairs separated by semicolons into _serviceMappings. The key
        ''' is the right side in upper case, and the value is the SalesServiceType member named on
        ''' the left, matched case-insensitively. For example, "Name=abc" stores key ABC. The map is
        ''' built only once: later calls return at once, even with a different string.
        ''' </summary>
        Private Sub PrepareServiceTypeMappings(ByVal serviceTypeMappings As String)
            If _serviceMappings IsNot Nothing Then Return
            _serviceMappings = New Dictionary(Of String, SalesServiceType)()
            Dim mappings = serviceTypeMappings.Split(";"c)
            For Each mapping In mappings
                Dim keyValues = mapping.Split("="c)
                ' Pairs without exactly one "=" are skipped, including empty pieces from a
                ' trailing semicolon. A repeated key keeps the last value.
                If keyValues.Length <> 2 Then Continue For
                Try
                    ' Enum.Parse throws ArgumentException for an unknown name, which sends the
                    ' pair to the older ServiceType enum in the Catch.
                    _serviceMappings(keyValues(1).ToUpper()) = DirectCast([Enum].Parse(GetType(SalesServiceType), keyValues(0), True), SalesServiceType)
                Catch ex As ArgumentException
                    'If this exception occured then maybe it uses the old style service type enum
                    Dim serviceTypeFlag = GetServiceTypeFlagUsingOldEnum(keyValues(0))
                    ' -1 means the name matched neither enum. A warning has already been logged,
                    ' and the pair is dropped.
                    If serviceTypeFlag = -1 Then Continue For
                    ' The old enum's numeric value is turned into its string and resolved as a
                    ' SalesServiceType.
                    Dim addedEnum = RENVATEC.Utilities.EnumUtils(Of SalesServiceType).GetEnumFromString(serviceTypeFlag.ToString, True)
                    _serviceMappings(keyValues(1).ToUpper()) = addedEnum
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Returns the integer value of the ServiceType member named by the text, ignoring case.
        ''' Unknown text is logged as a warning and gives -1.
        ''' </summary>
        Private Function GetServiceTypeFlagUsingOldEnum(ByVal serviceMapping As String) As Integer
            Try
                Return CInt([Enum].Parse(GetType(ServiceType), serviceMapping, True))
            Catch ex As Exception
                AlertAndLogEvent(EventLogEntryType.Warning, "Compris service mappings in configuration file are invalid.{0} is not a valid key, Error: {1}", serviceMapping, ex)
            End Try
            Return -1
        End Function

#Region " Helper Functions "

        ''' <summary>
        ''' Converts an 8-character yyyyMMdd business date to day-MonthAbbrev-year. It takes
        ''' characters 6-7 as the day, 4-5 as the month passed to MonthName, and 0-3 as the year.
        ''' For example, month digits 03 give the abbreviated name of the third month.
        ''' </summary>
        Private Function ConvertBusDateToDateString(ByVal BusinessDate As String) As String
            Dim DateString = BusinessDate
            ' Null, empty or other-length input is returned unchanged.
            If (Not String.IsNullOrEmpty(BusinessDate)) AndAlso BusinessDate.Length = 8 Then
                Try
                    DateString = String.Format("{0}-{1}-{2}", BusinessDate.Substring(6, 2), MonthName(CInt(BusinessDate.Substring(4, 2)), True), BusinessDate.Substring(0, 4))
                Catch ex As Exception
                    ' A non-numeric month or one outside 1-12 throws. The error is logged and the
                    ' original string is returned.
                    AlertAndLogEvent(EventLogEntryType.Error, "Exception occured converting [{0}] to a formatted date string. Exception: {1}", BusinessDate, ex.Message)
                End Try
            End If
            Return DateString
        End Function


        ''' <summary>
        ''' Opens DBConnection and starts a ReadCommitted transaction in DBTransaction. The lookup
        ''' commands below are created with that transaction, so they belong between DBOpen and a
        ''' matching DBClose. Returns False after logging on failure.
        ''' </summary>
        Public Function DBOpen() As Boolean
            Dim RetVal = True
            Try

                DBConnection.Open()
                DBTransaction = DBConnection.BeginTransaction(System.Data.IsolationLevel.ReadCommitted)

            Catch ex As Exception
                RetVal = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [DBOpen] - " & ex.Message)
            End Try
            Return RetVal
        End Function
        ''' <summary>
        ''' Commits by default and rolls back when Commit is False. The Finally always closes the
        ''' connection, even when the commit or rollback throws.
        ''' </summary>
        Public Function DBClose(Optional ByVal Commit As Boolean = True) As Boolean
            Dim RetVal = True
            Try
                If Commit Then
                    DBTransaction.Commit()
                Else
                    DBTransaction.Rollback()
                End If
            Catch ex As Exception
                RetVal = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [DBClose] - " & ex.Message)
            Finally
                DBConnection.Close()
            End Try
            Return RetVal
        End Function

        ''' <summary>
        ''' The parameter is made by the command itself, so it has the provider's type. It is
        ''' attached to the command and also returned to the caller.
        ''' </summary>
        Private Function CreateParameter(ByVal command As IDbCommand, ByVal name As String, ByVal value As Object) As IDataParameter
            Dim parameter = command.CreateParameter()

            parameter.ParameterName = name
            parameter.Value = value

            command.Parameters.Add(parameter)

            Return parameter
        End Function

        ''' <summary>
        ''' Shortcut to DbCommand_List with a SQL Server factory.
        ''' </summary>
        Friend Shared Function SqlCommand_List(ByVal cmd As IDbCommand, ByVal TableName As String, ByVal SqlErr As String, ByRef Data As DataSet) As Boolean
            Return DbCommand_List(New Brinofen.Common.Data.SqlDbFactory(), cmd, TableName, SqlErr, Data)
        End Function

        ''' <summary>
        ''' Runs cmd through a data adapter and fills the named table of a new DataSet. The return
        ''' value reports success. SqlErr is passed ByVal, so the error text set below does not
        ''' reach the caller.
        ''' </summary>
        Friend Shared Function DbCommand_List(ByVal dbFactory As Brinofen.Common.Data.IDbFactory, ByVal cmd As IDbCommand, ByVal TableName As String, ByVal SqlErr As String, ByRef Data As DataSet) As Boolean

            Dim SqlDc As System.Data.Common.DbDataAdapter = Nothing
            Dim SqlDs As DataSet = Nothing
            DbCommand_List = True

            Try

                dbFactory.SetCommandTimeout(cmd, 1200)
                SqlDc = dbFactory.CreateDataAdapter(cmd)

                SqlDs = New DataSet("DataSetName")
                ' AddWithKey loads primary-key information along with the columns.
                SqlDc.MissingSchemaAction = MissingSchemaAction.AddWithKey
                SqlDc.Fill(SqlDs, TableName)

            Catch SqlEx As System.Data.SqlClient.SqlException
                ' The return value is set through the function name, so no Return statement is
                ' needed.
                DbCommand_List = False
                SqlErr = SqlEx.ToString
                AlertAndLogEvent(EventLogEntryType.Error, "SqlException: [SqlCommand_List] - " & SqlEx.Message)
            Catch ex As Exception
                DbCommand_List = False
                SqlErr = ex.ToString
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [SqlCommand_List] - " & ex.Message)
            Finally
                ' Data is replaced whenever the DataSet was created, even if Fill failed, so a
                ' False result can come with an empty DataSet. If no DataSet was created, Data
                ' keeps the caller's value.
                If SqlDs IsNot Nothing Then
                    Data = SqlDs
                    SqlDs = Nothing
                End If
                If SqlDc IsNot Nothing Then
                    SqlDc.Dispose()
                End If
            End Try

        End Function


        ''' <summary>
        ''' Reads StoreId from tbStoreInfo into EntityId. It opens and closes DBConnection itself,
        ''' with no transaction. An empty table gives 0, because ExecuteScalar returns Nothing and
        ''' CLng(Nothing) is 0. On an exception EntityId is left unchanged.
        ''' </summary>
        Public Sub GetEntityId()
            Dim cmd = DBFactory.CreateCommand("SELECT StoreId FROM [tbStoreInfo]", DBConnection, Nothing)

            Try
                DBConnection.Open()

                EntityId = CLng(cmd.ExecuteScalar())
            Catch ex As Exception
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [GetEntityId] - " & ex.Message)
            Finally
                DBConnection.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Get the most recent version of the specified order
        ''' </summary>
        Private Function GetTransactionId(ByVal OrderUniqueId As String, Optional ByVal ClearExistingTransaction As Boolean = True) As Boolean
            Dim SqlError As String
            Dim Data As DataSet
            Dim RetVal As Boolean

            ' Finds head records ('H') whose PLUCode is the order id, leaving out rows marked
            ' Synced_Temporary. They are sorted newest version first, so row 0 is the latest. For
            ' example, versions 2 and 1 give version 2.
            Dim cmd = DBFactory.CreateCommand("SELECT TransactionId, TransactionVersion, Synced FROM tbSalesMain WHERE RecordType='H' AND PLUCode=@OrderUniqueId AND Synced<>@TemporarySynced ORDER BY TransactionVersion DESC", DBConnection, DBTransaction)
            CreateParameter(cmd, "@OrderUniqueId", OrderUniqueId)
            CreateParameter(cmd, "@TemporarySynced", Synced_Temporary)
            RetVal = True
            ' Both fields are reset first, so any False result leaves them at 0.
            TransactionId = 0
            TransactionVersion = 0

            'Get the most recent version of the Head record
            Try
                If Not DbCommand_List(DBFactory, cmd, "tbSalesMain", SqlError, Data) Then
                    RetVal = False
                    Exit Try
                End If

                If Data.Tables("tbSalesMain").Rows.Count <= 0 Then
                    RetVal = False
                    Exit Try
                End If

                TransactionId = CLng(Data.Tables("tbSalesMain").Rows(0)("TransactionId"))
                TransactionVersion = CInt(Data.Tables("tbSalesMain").Rows(0)("TransactionVersion"))

                ' A negative version is treated as a new order and set to 0. A version of 0 or
                ' more means the order was seen before: this is logged as a re-open and the
                ' current transaction is cleared unless ClearExistingTransaction is False.
                If TransactionVersion < 0 Then
                    TransactionVersion = 0
                Else
                    AlertAndLogEvent(EventLogEntryType.Warning, "Info: [GetTransactionId] - Re-Opened order (TransactionId=" & TransactionId & ", OrderUniqueId=" & OrderUniqueId & ")")
                    If ClearExistingTransaction Then
                        ClearTransaction()
                    End If
                End If
            Catch ex As Exception
                TransactionId = 0
                TransactionVersion = 0
                RetVal = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [GetTransactionId] - " & ex.Message)
            End Try

            Return RetVal
        End Function

        ''' <summary>
        ''' Get the most recent version of the specified POSTransactionID order
        ''' </summary>
        ''' <param name="POSTransactionID">the POSTransactionID of the current order record</param>
        ''' <returns>true if a previous transaction is found</returns>
        Private Function GetTransactionIDByPOSID(ByVal POSTransactionID As Integer) As Boolean
            Dim SqlError As String
            Dim Data As DataSet
            Dim RetVal As Boolean = True

            ' Same lookup keyed by POSTransactionID, but temporary rows are not excluded and
            ' ClearTransaction is never called.
            Dim cmd = DBFactory.CreateCommand("SELECT TransactionId, TransactionVersion, Synced FROM tbSalesMain WHERE RecordType='H' AND POSTransactionID=@POSTransactionID ORDER BY TransactionVersion DESC", DBConnection, DBTransaction)
            CreateParameter(cmd, "@POSTransactionId", POSTransactionID)

            'Get the most recent version of the Head record
            Try
                ' The fields are not reset before these early returns, so a False result here
                ' leaves the previous TransactionId and TransactionVersion in place.
                If Not DbCommand_List(DBFactory, cmd, "tbSalesMain", SqlError, Data) Then
                    Return False
                End If

                If Data.Tables("tbSalesMain").Rows.Count <= 0 Then
                    Return False
                End If

                TransactionId = CLng(Data.Tables("tbSalesMain").Rows(0)("TransactionID"))
                TransactionVersion = CInt(Data.Tables("tbSalesMain").Rows(0)("TransactionVersion"))

                If TransactionVersion < 0 Then
                    TransactionVersion = 0
                Else
                    AlertAndLogEvent(EventLogEntryType.Warning, "Info: [GetTransactionId] - Re-Opened order (TransactionId=" & TransactionId & ", POSTransactionID=" & POSTransactionID & ")")
                End If
            Catch ex As Exception
                TransactionId = 0
                TransactionVersion = 0
                RetVal = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [GetTransactionId] - " & ex.Message)
            End Try

            Return RetVal
        End Function

        Private Function GetTransactionId(ByVal POSTransactionId As Int64, ByVal Time As DateTime, ByVal TerminalId As Int32) As Boolean
            Dim SqlError As String
            Dim Data As DataSet
            Dim RetVal As Boolean

            ' Matches a head record on POS id, poll time and register, leaving out temporary rows.
            ' Unlike the other lookups, a negative version is kept as read and no re-open is
            ' logged.
            Dim cmd = DBFactory.CreateCommand("SELECT TransactionId, TransactionVersion, Synced FROM tbSalesMain WHERE RecordType='H' AND POSTransactionId=@POSTransactionId AND PollDate=@PollDate AND RegisterID=@RegisterID AND Synced<>@TemporarySynced ORDER BY TransactionVersion DESC", DBConnection, DBTransaction)
            CreateParameter(cmd, "@POSTransactionId", POSTransactionId)
            ' The poll time is passed as text in dd-MMM-yyyy HH:mm:ss form, so the match relies on
            ' the database comparing that text with PollDate. Seconds are the finest unit kept.
            CreateParameter(cmd, "@PollDate", Time.ToString("dd-MMM-yyyy HH:mm:ss"))
            CreateParameter(cmd, "@RegisterID", TerminalId)
            CreateParameter(cmd, "@TemporarySynced", Synced_Temporary)
            RetVal = True
            TransactionId = 0
            TransactionVersion = 0

            'Get the most recent version of the Head record
            Try
                If Not DbCommand_List(DBFactory, cmd, "tbSalesMain", SqlError, Data) Then
                    RetVal = False
                    Exit Try
                End If

                If Data.Tables("tbSalesMain").Rows.Count <= 0 Then
                    RetVal = False
                    Exit Try
                End If

                TransactionId = CLng(Data.Tables("tbSalesMain").Rows(0)("TransactionId"))
                TransactionVersion = CInt(Data.Tables("tbSalesMain").Rows(0)("TransactionVersion"))
            Catch ex As Exception
                TransactionId = 0
                TransactionVersion = 0
                RetVal = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [GetTransactionId] - " & ex.Message)
            End Try

            Return RetVal
        End Function
#End Region


    End Class
End Namespace
