' Refreshes the local Products and Staff tables from lists fetched through the LiveLink web
' service. Each class implements IiPOSUpdate in two steps: GetUpdate downloads and deserialises
' the list into a private field, and ApplyUpdate later deletes every row of the matching table and
' inserts the list row by row with hand-built SQL. GetUpdate must succeed before ApplyUpdate runs;
' otherwise ApplyUpdate finds no list and returns False without touching the table. A failed row
' insert is logged and skipped, so ApplyUpdate can return False after other rows were already
' written.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Text
Imports System.Windows.Forms
Imports RENVATEC.Utilities
Imports Brinofen.BusinessObjects.BaseSystem
Imports Brinofen.BusinessObjects.BaseSystem.Polling.iPOS
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.eRetailer

Public Class iPOSProduct
    Implements IiPOSUpdate

    ''' <summary>
    ''' Reported through RunRebuild; products answer True, while staff answer False.
    ''' </summary>
    Private Const _runRebuild As Boolean = True

    Private _productList As ProductList

    Public ReadOnly Property RunRebuild As Boolean Implements IiPOSUpdate.RunRebuild
        Get
            Return _runRebuild
        End Get
    End Property

    ''' <summary>
    ''' Returns False when no list is loaded, when the delete raises, or when any insert fails. The
    ''' empty-list check comes first, so the table is never cleared without replacement rows. If the
    ''' delete fails, its exception skips Insert altogether.
    ''' </summary>
    Public Function ApplyUpdate() As Boolean Implements IiPOSUpdate.ApplyUpdate

        Dim success As Boolean
        success = True

        Try
            If _productList Is Nothing OrElse _productList.Count <= 0 Then
                MxLogger.LogWarning(MxLogger.LogCategory.General, "Warning: No products in update. Not proceeding with update")
                Return False
            End If

            ' The delete runs first, so the inserts start from an empty table and keys from the
            ' old data cannot collide with the new rows.
            DeleteProducts()
            If Not Insert(_productList) Then success = False

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "iPOSProduct exception occurred updating products. Exception: {0}", ex.ToString)
            success = False
        End Try


        Return success

    End Function

    Private Sub DeleteProducts()

        Dim sqlError As String
        sqlError = String.Empty

        Dim sql As StringBuilder
        sql = New StringBuilder

        sql.Append("DELETE FROM Products")

        If Not iPOS.Execute(sql.ToString, sqlError) Then
            Throw New MxException(String.Format("Error deleting all the products. SQL error: {0}", sqlError))
        End If


    End Sub


    ''' <summary>
    ''' Builds one INSERT per product and keeps going after a failure, returning False if any row
    ''' failed. Each value block ends with a comma and line break so the next block continues the
    ''' list. The last block has no trailing comma, so the optional MxCode block brings its own
    ''' leading comma. For Boolean values, CInt gives -1 for True and 0 for False.
    ''' </summary>
    Private Function Insert(ByVal productList As ProductList) As Boolean

        Dim success As Boolean

        success = True

        For Each Product As Product In productList
            Try
                Dim sql As StringBuilder
                sql = New StringBuilder(1024)
                Dim sqlError As String
                sqlError = String.Empty

                sql.AppendLine("INSERT INTO Products (")
                sql.AppendLine("ProductKey, ProductName, ProductCode, Abbreviation, ")
                sql.AppendLine("DepartmentKey, ProductGroupKey, Active, Child, Target, ")
                sql.AppendLine("Qty, Price, Cost, TaxRate, Variable, Percentage, ")
                sql.AppendLine("DisplayOrder, Barcode, script, tooltip, BaseUnits, ")
                sql.AppendLine("Amount, CountFactor, CountUnits, Yield, BuildTo, AutoOrder ")
                ' The same configuration switch appends the matching value further down, which
                ' keeps the column and value counts equal.
                If LiveLinkConfiguration.iPOSProductsMxCodeEnabled Then
                    sql.AppendLine(", MxCode ")
                End If
                sql.AppendLine(") VALUES ( ")

                ' Text values pass through AccessEncode before being placed in the statement;
                ' numeric keys are written as they are.
                sql.AppendFormat("{0}, {1}, {2}, {3}, {4}", _
  Product.ProductKey, _
  iPOSUpdateHelper.AccessEncode(Product.ProductName), _
  iPOSUpdateHelper.AccessEncode(Product.ProductCode), _
  iPOSUpdateHelper.AccessEncode(Product.Abbreviation), _
  ControlChars.CrLf _
  )


                sql.AppendFormat("{0}, {1}, {2}, {3}, {4}, {5}", _
  Product.DepartmentKey, _
  Product.ProductGroupKey, _
  CInt(Product.Active), _
  CInt(Product.Child), _
  iPOSUpdateHelper.AccessEncode(Product.Target), _
  ControlChars.CrLf _
  )

                ' Decimals are formatted with the invariant culture, so the statement always
                ' has '.' as the decimal separator.
                sql.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0}, {1}, {2}, {3}, {4}, {5}, {6}", _
  Product.Qty, _
  Product.Price, _
  Product.Cost, _
  Product.TaxRate, _
  CInt(Product.Variable), _
  CInt(Product.Percentage), _
  ControlChars.CrLf _
  )

                sql.AppendFormat("{0}, {1}, {2}, {3}, {4}, {5}", _
  Product.DisplayOrder, _
  iPOSUpdateHelper.AccessEncode(Product.Barcode), _
  iPOSUpdateHelper.AccessEncode(Product.Script), _
  iPOSUpdateHelper.AccessEncode(Product.Tooltip), _
  iPOSUpdateHelper.AccessEncode(Product.BaseUnits), _
  ControlChars.CrLf _
  )

                sql.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0}, {1}, {2}, {3}, {4}, {5} {6}", _
  Product.Amount, _
  Product.CountFactor, _
  iPOSUpdateHelper.AccessEncode(Product.CountUnits), _
  Product.Yield, Product.BuildTo, _
  CInt(Product.AutoOrder), _
  ControlChars.CrLf _
  )

                If LiveLinkConfiguration.iPOSProductsMxCodeEnabled Then
                    sql.AppendFormat(", {0} {1}", _
  Product.MxCode, _
  ControlChars.CrLf _
  )
                End If
                sql.AppendLine(")")

                If Not iPOS.Execute(sql.ToString, sqlError) Then
                    Throw New MxException(String.Format("Error with insert of ProductKey={0}. SQL error: {1}", Product.ProductKey, sqlError))
                End If

                ' Lets the Windows Forms message loop process pending messages between inserts
                ' while a long product list is written.
                Application.DoEvents()

            Catch ex As Exception
                LogEvent(EventLogEntryType.Error, "iPOSUpdate exception occurred adding product. Exception: {0}", ex.ToString)
                success = False
            End Try

        Next

        Return success

    End Function

    ''' <summary>
    ''' Fetches the product list for the given session and entity, using the configured service URL,
    ''' proxy and POS type. Returns True only when a response arrives with code 0 and deserialises
    ''' to a non-empty list, which is left in _productList for ApplyUpdate. Every other outcome is
    ''' logged and returns False.
    ''' </summary>
    Public Function GetUpdate(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityId As Integer) As Boolean Implements IiPOSUpdate.GetUpdate

        Dim WebService As New LiveLinkWebService
        Dim response As LiveLinkResponse = Nothing

        WebService.Url = LiveLinkConfiguration.WebService_URL
        WebService.Proxy = modLiveLink.ConfigProxy()

        response = WebService.GetiPOSProducts(uniqueId, sessionKey, entityId, LiveLinkConfiguration.POSType)

        If response Is Nothing Then
            LogEvent(EventLogEntryType.Error, "iPOSUpdate: Failed to get list of products to update. Empty response")
            Return False
        End If

        If response.ResponseCode <> 0 Then
            LogEvent(EventLogEntryType.Error, "iPOSUpdate: Failure response code for products query  ({0})", response.ResponseCode)
            Return False
        End If

        ' ResponseCompressedData is handed straight to ProductList.Deserialise; a Nothing result
        ' is treated as a failed deserialise.
        _productList = ProductList.Deserialise(response.ResponseCompressedData)
        If _productList Is Nothing Then
            LogEvent(EventLogEntryType.Error, "iPOSUpdate: Deserialise of product list failed")
            Return False
        End If

        If _productList.Count <= 0 Then
            LogEvent(EventLogEntryType.Error, "iPOSUpdate: Decompressed product list has no products. Do not update")
            Return False
        End If

        Return True

    End Function

End Class

Public Class iPOSStaff
    Implements IiPOSUpdate

    ''' <summary>
    ''' Staff updates report False through RunRebuild, unlike products.
    ''' </summary>
    Private Const _runRebuild As Boolean = False

    Private _StaffList As StaffList

    Public ReadOnly Property RunRebuild As Boolean Implements IiPOSUpdate.RunRebuild
        Get
            Return _runRebuild
        End Get
    End Property

    ''' <summary>
    ''' Follows the same order and outcomes as the product update: refuse an empty list, clear the
    ''' Staff table, then insert each member.
    ''' </summary>
    Public Function ApplyUpdate() As Boolean Implements IiPOSUpdate.ApplyUpdate

        Dim success As Boolean
        success = True

        Try
            If _StaffList Is Nothing OrElse _StaffList.Count <= 0 Then
                MxLogger.LogWarning(MxLogger.LogCategory.General, "Warning: No Staff in update. Not proceeding with update")
                Return False
            End If

            DeleteStaff()
            If Not Insert(_StaffList) Then success = False

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "iPOSStaff exception occurred updating Staff. Exception: {0}", ex.ToString)
            success = False
        End Try


        Return success

    End Function

    Private Sub DeleteStaff()

        Dim sqlError As String
        sqlError = String.Empty

        Dim sql As StringBuilder
        sql = New StringBuilder

        sql.Append("DELETE FROM Staff")

        If Not iPOS.Execute(sql.ToString, sqlError) Then
            Throw New MxException(String.Format("Error deleting all the Staff. SQL error: {0}", sqlError))
        End If


    End Sub


    ''' <summary>
    ''' Builds one INSERT per staff member, continuing past failures and returning False if any
    ''' failed. The value blocks follow the same trailing-comma pattern as the product insert, with
    ''' the final StaffLogin block closing the list.
    ''' </summary>
    Private Function Insert(ByVal StaffList As StaffList) As Boolean

        Dim success As Boolean

        success = True

        For Each Staff As Staff In _StaffList

            Try
                Dim sql As StringBuilder
                sql = New StringBuilder(1024)
                Dim sqlError As String
                sqlError = String.Empty

                sql.AppendLine("INSERT INTO Staff ( ")
                ' The UserName column receives StaffLogin, while the StaffLogin column receives a
                ' value derived from the name and key in the last block.
                sql.AppendLine("StaffKey, UserName, StaffName, Active, Administrator, ")
                sql.AppendLine("PosPassword, PosSecurity, BackOfficePassword, BackOfficePasswordExpires, ")
                sql.AppendLine("ClockOperator, ClockPassword, ClockState, LabourRate, LabourSalary, ")
                sql.AppendLine("LabourDeptKey, Address, Phone1, Phone2, DateOfBirth, DriversLicence, ")
                sql.AppendLine("EagleDriver, TFN, AvailabilityLunch, AvailabilityDinner, ")
                sql.AppendLine("Notes, CommissionRate, AvailabilityBreakfast, ")
                sql.AppendLine("StaffLogin ")
                sql.AppendLine(") VALUES ( ")

                sql.AppendFormat("{0}, {1}, {2}, {3}, {4}, {5}", _
  Staff.StaffKey, _
  iPOSUpdateHelper.AccessEncode(Staff.StaffLogin), _
  iPOSUpdateHelper.AccessEncode(Staff.StaffName), _
  CInt(Staff.Active), _
  CInt(Staff.Administrator), _
  ControlChars.CrLf _
  )

                sql.AppendFormat("{0}, {1}, {2}, {3}, {4}", _
  iPOSUpdateHelper.AccessEncode(Staff.PosPassword), _
  iPOSUpdateHelper.AccessEncode(Staff.PosSecurity), _
  iPOSUpdateHelper.AccessEncode(Staff.BackOfficePassword), _
  iPOSUpdateHelper.AccessEncode(Staff.BackOfficePasswordExpires), _
  ControlChars.CrLf _
  )

                ' The invariant culture keeps '.' as the decimal separator for LabourRate and
                ' LabourSalary.
                sql.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0}, {1}, {2}, {3}, {4}, {5}", _
  CInt(Staff.ClockOperator), _
  iPOSUpdateHelper.AccessEncode(Staff.ClockPassword), _
  CInt(Staff.ClockState), _
  Staff.LabourRate, _
  Staff.LabourSalary, _
  ControlChars.CrLf _
  )

                sql.AppendFormat("{0}, {1}, {2}, {3}, {4}, {5}, {6}", _
  Staff.LabourDeptKey, _
  iPOSUpdateHelper.AccessEncode(Staff.Address), _
  iPOSUpdateHelper.AccessEncode(Staff.Phone1), _
  iPOSUpdateHelper.AccessEncode(Staff.Phone2), _
  iPOSUpdateHelper.AccessEncode(Staff.DateOfBirth), _
  iPOSUpdateHelper.AccessEncode(Staff.DriversLicence), _
  ControlChars.CrLf _
  )

                sql.AppendFormat("{0}, {1}, {2}, {3}, {4}", _
  CInt(Staff.EagleDriver), _
  iPOSUpdateHelper.AccessEncode(Staff.TFN), _
  iPOSUpdateHelper.AccessEncode(Staff.AvailabilityLunch), _
  iPOSUpdateHelper.AccessEncode(Staff.AvailabilityDinner), _
  ControlChars.CrLf _
  )

                ' The invariant culture applies here for CommissionRate.
                sql.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0}, {1}, {2}, {3}", _
  iPOSUpdateHelper.AccessEncode(Staff.Notes), _
  Staff.CommissionRate, _
  iPOSUpdateHelper.AccessEncode(Staff.AvailabilityBreakfast), _
  ControlChars.CrLf _
  )

                ' StaffLogin is built from the first space-separated word of StaffName plus the
                ' key, so a name of "A B" with key 12 gives "A-12". An empty name gives "-12", and
                ' a Nothing name raises an exception that this row's Catch logs.
                sql.AppendFormat("{0} {1}", _
  iPOSUpdateHelper.AccessEncode(String.Format("{0}-{1}", Staff.StaffName.Split(" "c)(0), Staff.StaffKey)), _
  ControlChars.CrLf _
  )

                sql.AppendLine(")")

                If Not iPOS.Execute(sql.ToString, sqlError) Then
                    Throw New MxException(String.Format("Error with insert of StaffKey={0}. SQL error: {1}", Staff.StaffKey, sqlError))
                End If


            Catch ex As Exception
                LogEvent(EventLogEntryType.Error, "iPOSUpdate exception occurred adding Staff. Exception: {0}", ex.ToString)
                success = False
            End Try
        Next

        Return success

    End Function

    ''' <summary>
    ''' Mirrors the product download for staff, using the configured URL, proxy and POS type. It
    ''' checks for a response, code 0, a successful deserialise and a non-empty list before keeping
    ''' the list in _StaffList.
    ''' </summary>
    Public Function GetUpdate(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityId As Integer) As Boolean Implements IiPOSUpdate.GetUpdate

        Dim WebService As New LiveLinkWebService
        Dim response As LiveLinkResponse = Nothing

        WebService.Url = LiveLinkConfiguration.WebService_URL
        WebService.Proxy = modLiveLink.ConfigProxy()

        response = WebService.GetiPOSStaff(uniqueId, sessionKey, entityId, LiveLinkConfiguration.POSType)

        If response Is Nothing Then
            LogEvent(EventLogEntryType.Error, "iPOSUpdate: Failed to get list of Staff to update. Empty response")
            Return False
        End If

        If response.ResponseCode <> 0 Then
            LogEvent(EventLogEntryType.Error, "iPOSUpdate: Failure response code for Staff query  ({0})", response.ResponseCode)
            Return False
        End If

        _StaffList = StaffList.Deserialise(response.ResponseCompressedData)
        If _StaffList Is Nothing Then
            LogEvent(EventLogEntryType.Error, "iPOSUpdate: Deserialise of Staff list failed")
            Return False
        End If

        If _StaffList.Count <= 0 Then
            LogEvent(EventLogEntryType.Error, "iPOSUpdate: Decompressed Staff list has no Staff. Do not update")
            Return False
        End If

        Return True

    End Function

End Class
