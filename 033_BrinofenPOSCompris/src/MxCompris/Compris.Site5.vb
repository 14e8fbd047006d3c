' Reads sales totals from the Compris Site5 database: one query covers a single cashier's shift
' and one covers a whole business day. Each result is a DataSet with one row per
' TotalType/SaleType pair, restricted to 'tendered' and 'manager-void' sales. The row carries
' gross, net (total minus tax) and tax sums plus a row count. ComprisSite5Total wraps one such
' row, whose column names match the query aliases. Both query methods share one connection field:
' they open it, run the query, log any failure or empty result, and always close it in Finally.
Imports System.Data.SqlClient
Imports System.Text

Imports RENVATEC.Utilities
Imports Brinofen.POS.Common

Namespace MxCompris
    Public Class ComprisSite5
        Private _mxConnectionString As String
        Private _site5ConnectionString As String
        ''' <summary>
        ''' Single connection shared by every method of the class. The Open methods create it only
        ''' when it is Nothing, so whichever Open runs first decides which database it points at
        ''' until CloseConnection clears it. Calling Open on a connection that is already open
        ''' throws.
        ''' </summary>
        Private _sqlConnection As SqlConnection
        Private _sqlTransaction As SqlTransaction

        Public Sub New()
            _site5ConnectionString = Common.LiveLinkConfiguration.ComprisSite5ConnectionString
            _mxConnectionString = Common.LiveLinkConfiguration.ConnectionString
        End Sub

        ''' <summary>
        ''' Targets the Site5 database only when no connection object exists yet. Otherwise it
        ''' reopens whatever connection is already held.
        ''' </summary>
        Private Sub OpenSite5Connection()
            If _sqlConnection Is Nothing Then
                _sqlConnection = New SqlConnection(_site5ConnectionString)
            End If
            _sqlConnection.Open()
        End Sub

        Private Sub OpenMxConnection()
            If _sqlConnection Is Nothing Then
                _sqlConnection = New SqlConnection(_mxConnectionString)
            End If
            _sqlConnection.Open()
        End Sub

        ''' <summary>
        ''' Clearing the field after Close is what lets the next Open method build a connection to
        ''' its own database instead of reusing the old one.
        ''' </summary>
        Private Sub CloseConnection()
            If Not _sqlConnection Is Nothing Then
                _sqlConnection.Close()
                _sqlConnection = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Opens the main (Mx) connection only when none exists. If a connection object is already
        ''' held, it must already be open, because BeginTransaction is called on it directly.
        ''' </summary>
        Private Sub BeginTransaction()
            If _sqlConnection Is Nothing Then
                OpenMxConnection()
            End If
            _sqlTransaction = _sqlConnection.BeginTransaction()
        End Sub

        ''' <summary>
        ''' Does nothing when no transaction was started. After Commit or Rollback the field is left
        ''' holding the finished transaction.
        ''' </summary>
        Private Sub EndTransaction(commit As Boolean)
            If Not _sqlTransaction Is Nothing Then
                If commit Then
                    _sqlTransaction.Commit()
                Else
                    _sqlTransaction.Rollback()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns the totals for one operator's shift, where shiftDateTime is the shift's closing
        ''' moment. It returns whatever DataSet the query produced, or Nothing when an exception
        ''' occurs before the query runs. Failures are logged, not thrown.
        ''' </summary>
        Public Function GetCashierTotals(shiftDateTime As DateTime, operatorID As Integer) As DataSet
            Dim totals As DataSet = Nothing
            Try
                OpenSite5Connection()

                Dim sqlString As New StringBuilder
                ' The shift's start is taken as the latest 'cashier-open' transaction for this
                ' operator strictly before the close time. If there is none, @OpenDateTime stays
                ' NULL, the BETWEEN below matches nothing, and the grouped query returns no rows.
                sqlString.AppendLine("DECLARE @OpenDateTime AS DATETIME")
                sqlString.AppendLine("SET @OpenDateTime = (")
                sqlString.AppendLine("    SELECT MAX([Timestamp])")
                sqlString.AppendLine("    FROM Transactions")
                sqlString.AppendLine("    WHERE OperatorID = @OperatorID AND")
                sqlString.AppendLine("        [Timestamp] < @CloseDateTime AND")
                sqlString.AppendLine("        TransactionType = 'cashier-open'")
                sqlString.AppendLine("    )")
                ' The close time is echoed back as BusinessDate, so each row carries the shift it
                ' belongs to.
                sqlString.AppendLine("SELECT @CloseDateTime AS BusinessDate,")
                sqlString.AppendLine("    S.TotalType, ")
                sqlString.AppendLine("    S.SaleType,")
                sqlString.AppendLine("    SUM(S.total) AS GrossSalesTotal,")
                sqlString.AppendLine("    SUM(S.total-tax) AS NetSalesTotal,")
                sqlString.AppendLine("    SUM(S.tax) AS TaxTotal,")
                sqlString.AppendLine("    COUNT(*) AS Quantity")
                sqlString.AppendLine("FROM Sales S INNER JOIN")
                sqlString.AppendLine("    Transactions T ON")
                sqlString.AppendLine("        T.Sequence = S.Sequence AND")
                sqlString.AppendLine("        T.OperatorID = @OperatorID AND")
                ' BETWEEN is inclusive at both ends. For example, an open at 08:00 and a close at
                ' 16:00 include sales whose transaction is stamped exactly 08:00 or 16:00.
                sqlString.AppendLine("        T.[Timestamp] BETWEEN @OpenDateTime AND @CloseDateTime")
                sqlString.AppendLine("WHERE S.SaleType IN ('tendered', 'manager-void')")
                sqlString.AppendLine("GROUP BY S.TotalType, S.SaleType")

                Dim sqlCommand As New SqlCommand(sqlString.ToString(), _sqlConnection)
                sqlCommand.Parameters.AddWithValue("@CloseDateTime", shiftDateTime)
                sqlCommand.Parameters.AddWithValue("OperatorID", operatorID)

                Dim errorText As String = String.Empty
                ' A failed query is logged, but execution still falls through to the Nothing
                ' check, so one call can log both messages.
                If (Not Compris.SqlCommand_List(sqlCommand, "ShiftTotals", errorText, totals)) Then
                    LogEvent(Diagnostics.EventLogEntryType.Error, "Compris Site5: Error attempting to get Site5 totals for cashier end ({2}:{0}). SQL Error: {1}", shiftDateTime, errorText, operatorID)
                End If

                If (totals Is Nothing) Then
                    LogEvent(Diagnostics.EventLogEntryType.Error, "Compris Site5: No data returned for query of cashier end ({1}:{0})", shiftDateTime, operatorID)
                End If

            Catch ex As Exception
                LogEvent(Diagnostics.EventLogEntryType.Error, "Compris Site5: Exception occurred getting DCR totals for cashier end ({2}:{0}). Exception: {1}", shiftDateTime, ex.ToString(), operatorID)
            Finally
                ' Runs on success and on exception alike, so the shared connection field is always
                ' Nothing again when the method returns.
                CloseConnection()
            End Try

            Return totals

        End Function

        ''' <summary>
        ''' Returns Site5 totals for one business day, grouped the same way as the cashier query.
        ''' Errors are logged and the method returns Nothing or whatever DataSet the query produced.
        ''' </summary>
        Public Function GetTotals(businessDay As DateTime) As DataSet
            Dim totals As DataSet = Nothing

            Try
                OpenSite5Connection()

                Dim sqlString As New StringBuilder(512)
                ' The parameter is selected back as BusinessDate so the rows have the same columns
                ' as the cashier query and can feed ComprisSite5Total.
                sqlString.AppendLine("SELECT @businessDate as BusinessDate ")
                sqlString.AppendLine(",   TotalType ")
                sqlString.AppendLine(",   SaleType  ")
                sqlString.AppendLine(",   sum(total) as GrossSalesTotal ")
                sqlString.AppendLine(",   sum(total-tax) as NetSalesTotal ")
                sqlString.AppendLine(",   sum(tax) as TaxTotal ")
                sqlString.AppendLine(",   count(*) as Quantity ")
                sqlString.AppendLine("FROM Sales ")
                ' This is an exact equality match on the Sales.BusinessDate column, so the passed
                ' DateTime's time part must match how that column is stored.
                sqlString.AppendLine("WHERE BusinessDate = @businessDate ")
                sqlString.AppendLine("AND SaleType in ")
                sqlString.AppendLine("('tendered','manager-void') ")
                sqlString.AppendLine("GROUP BY TotalType, SaleType ")

                Dim sqlCommand As New SqlCommand(sqlString.ToString(), _sqlConnection)

                sqlCommand.Parameters.AddWithValue("@businessDate", businessDay)

                Dim errorText As String = String.Empty
                If (Not Compris.SqlCommand_List(sqlCommand, "Totals", errorText, totals)) Then
                    LogEvent(Diagnostics.EventLogEntryType.Error, "Compris Site5: Error attempting to get Site5 totals for business day ({0}). SQL Error: {1}", businessDay, errorText)
                End If

                If (totals Is Nothing) Then
                    LogEvent(Diagnostics.EventLogEntryType.Error, "Compris Site5: No data returned for query of business day ({0})", businessDay)
                End If

            Catch ex As Exception
                LogEvent(Diagnostics.EventLogEntryType.Error, "Compris Site5: Exception occurred getting DCR totals for business day ({0}). Exception: {1}", businessDay, ex.ToString())
            Finally
                CloseConnection()
            End Try

            Return totals
        End Function

    End Class

    ''' <summary>
    ''' Holds one row from either Site5 query above. Every value is read-only except Quantity.
    ''' </summary>
    Public Class ComprisSite5Total
        Private _businessDate As DateTime
        Private _totalType As String
        Private _saleType As String
        Private _grossSalesTotal As Decimal
        Private _netSalesTotal As Decimal
        Private _taxTotal As Decimal
        Private _quantity As Integer

        Public ReadOnly Property BusinessDate() As DateTime
            Get
                Return _businessDate
            End Get
        End Property

        Public ReadOnly Property TotalType() As String
            Get
                Return _totalType
            End Get
        End Property

        Public ReadOnly Property SaleType() As String
            Get
                Return _saleType
            End Get
        End Property

        Public ReadOnly Property GrossSalesTotal() As Decimal
            Get
                Return _grossSalesTotal
            End Get
        End Property

        Public ReadOnly Property NetSalesTotal() As Decimal
            Get
                Return _netSalesTotal
            End Get
        End Property

        Public ReadOnly Property TaxTotal() As Decimal
            Get
                Return _taxTotal
            End Get
        End Property

        Public Property Quantity() As Integer
            Get
                Return _quantity
            End Get
            Set(value As Integer)
                _quantity = value
            End Set
        End Property

        ''' <summary>
        ''' The column names read here are the aliases produced by both queries. A row from any
        ''' other source must supply all seven of them.
        ''' </summary>
        Public Sub New(row As DataRow)
            _businessDate = MxDataUtility.DateTimeValue(row("BusinessDate"))
            _totalType = MxDataUtility.StringValue(row("TotalType"))
            _saleType = MxDataUtility.StringValue(row("SaleType"))
            _grossSalesTotal = MxDataUtility.DecimalValue(row("GrossSalesTotal"))
            _netSalesTotal = MxDataUtility.DecimalValue(row("NetSalesTotal"))
            _taxTotal = MxDataUtility.DecimalValue(row("TaxTotal"))
            _quantity = MxDataUtility.IntegerValue(row("Quantity"))
        End Sub

    End Class
End Namespace
