' Represents one Transactions row of an iPOS order and copies it into the Vitals database.
' GetDetail queries an order's rows together with their product, department and staff names. It
' builds one instance per row and flags the order as a prepaid delivery when any row's product
' matches the configured prepaid-delivery product. Add then writes each detail as a petty cash,
' payment or item record, and AddDeletion writes a voiding record instead. Item rows are linked
' through the order's ParentKeyMappings, PromoGroupKeyMappings and PromoGroupKeyItems, so an
' order's details must be added against the same order object, each parent before the rows that
' point to it.
Imports System.Text
Imports Brinofen.POS.Common
Imports RENVATEC.Utilities

Public Class iPOSOrderDetail
    Implements IEquatable(Of iPOSOrderDetail)

#Region "Private Members"

    Private _orderKey As Long
    ''' <summary>
    ''' Source key of this row; once Add inserts an item, it becomes the key under which the new
    ''' record's key is stored in order.ParentKeyMappings.
    ''' </summary>
    Private _transactionKey As Long
    Private _sequence As Integer
    Private _tranType As String
    Private _tranModifier As String
    Private _tranQty As Decimal
    Private _tranTotalPrice As Decimal
    Private _tranOrigPrice As Decimal
    ''' <summary>
    ''' Source TransactionKey of this row's parent, 0 when the column is null; Add translates it to
    ''' a new key through order.ParentKeyMappings.
    ''' </summary>
    Private _parentKey As Long
    ''' <summary>
    ''' Promotion group key that ties promo rows to the item anchoring the group in Add.
    ''' </summary>
    Private _promoGroupKey As Long
    Private _promoKey As Integer
    Private _productKey As Integer
    Private _productName As String
    Private _departmentKey As Integer
    Private _departmentName As String
    Private _staffKey As Integer
    Private _staffName As String
    ''' <summary>
    ''' Dispatch topping flag and extended quantity; together they decide whether Add writes the row
    ''' at all.
    ''' </summary>
    Private _isDispTop As Integer
    Private _extDispTopQty As Double
    ''' <summary>
    ''' Stays DetailType.Item (0) until Add or AddDeletion assigns it.
    ''' </summary>
    Private _type As DetailType
    Private _prepaidDelivery As Boolean

#End Region

#Region "Public Properties"

    Public ReadOnly Property OrderKey() As Long
        Get
            Return _orderKey
        End Get
    End Property

    Public ReadOnly Property TransactionKey() As Long
        Get
            Return _transactionKey
        End Get
    End Property

    Public ReadOnly Property Sequence() As Integer
        Get
            Return _sequence
        End Get
    End Property

    Public ReadOnly Property TranType() As String
        Get
            Return _tranType
        End Get
    End Property

    Public ReadOnly Property TranModifier() As String
        Get
            Return _tranModifier
        End Get
    End Property

    Public ReadOnly Property TranQty() As Decimal
        Get
            Return _tranQty
        End Get
    End Property

    Public ReadOnly Property TranTotalPrice() As Decimal
        Get
            Return _tranTotalPrice
        End Get
    End Property

    Public ReadOnly Property TranOrigPrice() As Decimal
        Get
            Return _tranOrigPrice
        End Get
    End Property

    Public ReadOnly Property ParentKey() As Long
        Get
            Return _parentKey
        End Get
    End Property

    Public ReadOnly Property PromoKey() As Integer
        Get
            Return _promoKey
        End Get
    End Property

    Public ReadOnly Property ProductKey() As Integer
        Get
            Return _productKey
        End Get
    End Property

    Public ReadOnly Property ProductName() As String
        Get
            Return _productName
        End Get
    End Property

    Public ReadOnly Property DepartmentKey() As Integer
        Get
            Return _departmentKey
        End Get
    End Property

    Public ReadOnly Property DepartmentName() As String
        Get
            Return _departmentName
        End Get
    End Property

    Public ReadOnly Property StaffKey() As Integer
        Get
            Return _staffKey
        End Get
    End Property

    Public ReadOnly Property StaffName() As String
        Get
            Return _staffName
        End Get
    End Property

    Public ReadOnly Property Type() As DetailType
        Get
            Return _type
        End Get
    End Property

    Public ReadOnly Property PrepaidDelivery() As Boolean
        Get
            Return _prepaidDelivery
        End Get
    End Property

#End Region

#Region "iPOSOrder Detail Type Enumeration"

    ''' <summary>
    ''' iPOSOrder Detail Type Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum DetailType
        ''' <summary>
        ''' PettyCash and Payment share their values with department keys 13 and 14, which Add and
        ''' AddDeletion switch on.
        ''' </summary>
        Charges = 10
        ChargesAutomatic = 11
        ChargesManual = 12
        PettyCash = 13
        Payment = 14
        Item = 0
    End Enum

#End Region

#Region "Public Constructor"

    ''' <summary>
    ''' Constructor with DataRow.
    ''' </summary>
    ''' <param name="row">DataRow</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal row As DataRow)
        ' Key, quantity and price columns are converted directly, so a DBNull in any of them
        ' raises InvalidCastException. The nullable columns fall back to an empty string or to 0,
        ' which is Nothing converted to Long or Integer.
        _orderKey = CLng(row!OrderKey)
        _transactionKey = CLng(row!TransactionKey)
        _sequence = CInt(row!Sequence)
        _tranType = MxDataUtility.StringValue(row!TranType, String.Empty)
        _tranModifier = MxDataUtility.StringValue(row!TranModifier, String.Empty)
        _tranQty = CDec(row!TranQty)
        _tranTotalPrice = CDec(row!TranTotalPrice)
        _tranOrigPrice = CDec(row!TranOrigPrice)
        _parentKey = MxDataUtility.LongValue(row!ParentKey, Nothing)
        _promoKey = MxDataUtility.IntegerValue(row!PromoKey, Nothing)
        _productKey = CInt(row!ProductKey)
        _productName = MxDataUtility.StringValue(row!ProductName, String.Empty)
        _departmentKey = MxDataUtility.IntegerValue(row!DepartmentKey, Nothing)
        _departmentName = MxDataUtility.StringValue(row!DepartmentName, String.Empty)
        _staffKey = MxDataUtility.IntegerValue(row!StaffKey, Nothing)
        _staffName = MxDataUtility.StringValue(row!StaffName, String.Empty)
        ' GetDetail selects these three columns only when the matching configuration flag is on,
        ' so they are read with 0 as the fallback.
        _promoGroupKey = MxDataUtility.TryGetValueFromRow(Of Long)(row, "PromoGroupKey", 0)
        _isDispTop = MxDataUtility.TryGetValueFromRow(Of Integer)(row, "IsDispTop", 0)
        _extDispTopQty = MxDataUtility.TryGetValueFromRow(Of Double)(row, "ExtDispTopQty", 0)

        ' Only a product key equal to the configured prepaid-delivery key marks the detail;
        ' GetDetail copies this flag onto the order.
        If _productKey = LiveLinkConfiguration.iPOSPrepaidDeliveryProductKey Then
            _prepaidDelivery = True
        Else
            _prepaidDelivery = False
        End If
    End Sub

#End Region

#Region "IEquatable<iPOSOrderDetail> Implementation"

    ''' <summary>
    ''' Equals function used to compare 2 objects
    ''' </summary>
    ''' <param name="other"></param>
    ''' <returns>True or False</returns>
    ''' <remarks></remarks>
    Public Overloads Function Equals(ByVal other As iPOSOrderDetail) As Boolean Implements IEquatable(Of iPOSOrderDetail).Equals
        ' Equality looks only at TransactionKey, TranTotalPrice, TranQty and ProductKey. Two rows
        ' that differ only in sequence, names, promo or parent still compare equal.
        If _transactionKey <> other.TransactionKey Then
            Return False
        ElseIf _tranTotalPrice <> other.TranTotalPrice Then
            Return False
        ElseIf _tranQty <> other.TranQty Then
            Return False
        End If
        If _productKey <> other.ProductKey Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Equals override used to compare 2 objects
    ''' </summary>
    ''' <param name="obj">object to be compared</param>
    ''' <returns>True or False</returns>
    ''' <remarks></remarks>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' Nothing, or an object of any other type, raises InvalidCastException instead of
        ' returning False.
        If Not TypeOf obj Is iPOSOrderDetail Then
            Throw New System.InvalidCastException("The 'obj' argument is not a iPOSOrderDetail object.")
        End If

        Return Equals(DirectCast(obj, iPOSOrderDetail))
    End Function

#End Region

#Region "Public Subroutines"

    ''' <summary>
    ''' GetDetail Method - This method gets rows (detail) from Transactions table based on OrderKey
    ''' </summary>
    ''' <param name="orderKey">Long - OrderKey</param>
    ''' <returns>List(Of iPOSOrderDetail)</returns>
    ''' <remarks></remarks>
    Public Shared Function GetDetail(ByVal order As iPOSOrder, ByVal orderKey As Long) As List(Of iPOSOrderDetail)

        ' Builds the select for one order, runs it through iPOS.ListAll and turns every returned
        ' row into a detail, ordered by TransactionKey and then Sequence.
        Dim sql As New StringBuilder(1024)
        Dim data As DataSet = Nothing
        Dim errorMessage As String = String.Empty

        ' SQL query text.
        sql.AppendLine("SELECT ")
        sql.AppendLine("	Transactions.TransactionKey ")
        sql.AppendLine(",	Transactions.OrderKey ")
        sql.AppendLine(",	Transactions.Sequence ")
        sql.AppendLine(",	Transactions.TranType ")
        sql.AppendLine(",	Transactions.TranModifier ")
        sql.AppendLine(",	Transactions.TranQty ")
        sql.AppendLine(",	Transactions.TranTotalPrice ")
        sql.AppendLine(",	Transactions.TranOrigPrice ")
        sql.AppendLine(",	Transactions.ParentKey ")
        sql.AppendLine(",	Transactions.PromoKey ")
        sql.AppendLine(",	Transactions.ProductKey ")
        sql.AppendLine(",	Products.ProductName ")
        ' Picks the null-to-zero syntax for the back end, so DepartmentKey and StaffKey reach the
        ' constructor as 0 rather than null. SQL Server uses COALESCE and ISNULL, and Access uses
        ' IIF(ISNULL()).
        If LiveLinkConfiguration.iPOSSQLDataAccessEnabled Then
            sql.AppendLine(",	COALESCE(Products.DepartmentKey,0) AS DepartmentKey ")
            sql.AppendLine(",	ISNULL(Transactions.StaffKey,0) AS StaffKey ")
        Else
            sql.AppendLine(",	IIF(ISNULL(Products.DepartmentKey),0,Products.DepartmentKey) AS DepartmentKey ")
            sql.AppendLine(",	IIF(ISNULL(Transactions.StaffKey),0,Transactions.StaffKey) AS StaffKey ")
        End If
        sql.AppendLine(",	Departments.DepartmentName ")
        sql.AppendLine(",	Staff.StaffName ")
        If LiveLinkConfiguration.iPOSPromoGroupKeyEnabled Then
            sql.AppendLine(",	Transactions.PromoGroupKey ")
        End If

        If LiveLinkConfiguration.iPOSDispatchToppingEnabled Then
            sql.AppendLine(",	Transactions.IsDispTop ")
            sql.AppendLine(",	Transactions.ExtDispTopQty ")
        End If
        sql.AppendLine("FROM ")
        ' Left joins keep transaction rows whose product, department or staff is missing; their
        ' names arrive null and the constructor turns them into empty strings. The nested
        ' parentheses are the form Access requires for more than one join.
        sql.AppendLine("	((Transactions LEFT JOIN Products ON Transactions.ProductKey = Products.ProductKey) ")
        sql.AppendLine("	LEFT JOIN Departments ON Products.DepartmentKey = Departments.DepartmentKey) ")
        sql.AppendLine("	LEFT JOIN Staff ON Transactions.StaffKey = Staff.StaffKey ")
        sql.AppendLine("WHERE ")
        sql.AppendFormat("	Transactions.OrderKey={0} {1}", orderKey, vbCrLf)
        sql.AppendLine("ORDER BY ")
        sql.AppendLine("	Transactions.OrderKey ")
        sql.AppendLine(",	Transactions.TransactionKey ")
        sql.AppendLine(",	Transactions.Sequence ")

        ' Query the Vitals database.
        If Not iPOS.ListAll(sql.ToString, "Transactions", data, errorMessage) Then
            ' There was an error getting the Order Detail.
            Throw New MxException(String.Format("Error getting order detail (OrderKey={0}). SQL error: {1}", _
                orderKey, errorMessage))
        End If

        Dim rowItem As DataRow
        Dim orderDetails As New List(Of iPOSOrderDetail)()
        ' A failed query has already thrown, so data.Tables(0) holds the result here; an order
        ' with no rows yields an empty list.
        For Each rowItem In data.Tables(0).Rows
            Dim detail As New iPOSOrderDetail(rowItem)
            orderDetails.Add(detail)

            ' The flag is only ever raised here, never cleared, so one prepaid-delivery row marks
            ' the whole order.
            If detail.PrepaidDelivery = True Then
                order.PrepaidDelivery = True
            End If
        Next

        Return orderDetails
    End Function

    ''' <summary>
    ''' Add method inserts Detail to the Vitals database.
    ''' </summary>
    Public Sub Add(ByVal order As iPOSOrder, ByVal transactionVersion As Integer)
        ' Holds the key returned by iPOS.AddItemDB for the inserted item. It stays 0 for petty
        ' cash, payment and skipped topping rows, so nothing is mapped for them.
        Dim newPayment As Long = 0

        ' Department key 13 is written as a PettyCash row and 14 as a Payment row. Any other key,
        ' including 0 for a missing department, is written as an item.
        Select Case _departmentKey
            Case 13
                _type = DetailType.PettyCash
                iPOS.AddRowDB("F", "PettyCash", order.OrderKey, order.WorkStation, order.TransactionDate, order.StaffKey, order.StaffName, order.DriverKey, _tranTotalPrice, _tranQty, _productName, _productKey, order.CustomerKey, _sequence, -1, 0, transactionVersion, String.Empty, Nothing, Nothing)
            Case 14
                _type = DetailType.Payment
                ' The total is negated for the payment row; a TranTotalPrice of 25.00, for
                ' example, is written as -25.00.
                iPOS.AddRowDB("F", "Payment", order.OrderKey, order.WorkStation, order.TransactionDate, order.StaffKey, order.StaffName, order.DriverKey, _tranTotalPrice * -1, _tranQty, _productName, _productKey, order.CustomerKey, _sequence, -1, 0, transactionVersion, String.Empty, Nothing, Nothing)
            Case Else
                ' Item
                _type = DetailType.Item
                ' -1 is the parent key passed to AddItemDB when no mapped parent is found.
                Dim parentKey As Long = -1
                Dim usePromoGroupKeyItems As Boolean = False
                Dim usePromoGroupKeyMapping As Boolean = False
                Dim useParentKey As Boolean = False
                ' A parent key takes precedence over a promo group. A child whose parent was not
                ' added earlier on this order still passes useParentKey True, but with parentKey
                ' -1.
                If _parentKey > 0 Then
                    useParentKey = True
                    If order.ParentKeyMappings.ContainsKey(_parentKey) Then
                        parentKey = order.ParentKeyMappings(_parentKey)
                    End If
                ElseIf _promoGroupKey > 0 Then
                    ' Within a promo group, the row with PromoKey 0 is the anchor and records its
                    ' new key for the group. A promo row whose anchor is already mapped is
                    ' parented to it; otherwise its new key is kept in PromoGroupKeyItems with its
                    ' group key.
                    If _promoKey = 0 Then
                        usePromoGroupKeyMapping = True
                    ElseIf order.PromoGroupKeyMappings.ContainsKey(_promoGroupKey) Then
                        parentKey = order.PromoGroupKeyMappings(_promoGroupKey)
                    Else
                        usePromoGroupKeyItems = True
                    End If

                End If

                'only add the disp toppings if the extended disp top qty is not zero
                'disp top zero quantity adds happen after a product is added to the order to remove any see outs from the order
                If _isDispTop < 1 OrElse (_isDispTop > 0 AndAlso _extDispTopQty <> 0) Then
                    ' Only a dispatch topping with an ExtDispTopQty of 0 is skipped: IsDispTop 1
                    ' with ExtDispTopQty 0 writes nothing, while IsDispTop 0, or IsDispTop 1 with
                    ' ExtDispTopQty 2, is written.
                    newPayment = iPOS.AddItemDB(useParentKey, order.OrderKey, order.WorkStation, order.TransactionDate, order.StaffKey, order.StaffName, order.DriverKey, _tranTotalPrice, _tranQty, _productName, _productKey, order.CustomerKey, _sequence, parentKey, 0, transactionVersion)

                    If newPayment > 0 Then
                        ' Recording this row's source key lets later rows whose ParentKey equals
                        ' it find the new record.
                        order.ParentKeyMappings.Add(_transactionKey, newPayment)

                        If usePromoGroupKeyItems Then
                            order.PromoGroupKeyItems.Add(newPayment, _promoGroupKey)
                        ElseIf usePromoGroupKeyMapping AndAlso _
                       Not order.PromoGroupKeyMappings.ContainsKey(_promoGroupKey) Then

                            ' The first anchor written for a group wins; a later anchor of the
                            ' same group leaves the mapping unchanged.
                            order.PromoGroupKeyMappings.Add(_promoGroupKey, newPayment)
                        End If

                        ' Modifier F adds a Discount row and P adds a Promo row, each carrying the
                        ' original price and the promo key and parented to the new item. Any other
                        ' modifier adds nothing.
                        If _tranModifier = "F" Then
                            iPOS.AddRowDB("F", "Discount", order.OrderKey, order.WorkStation, order.TransactionDate, order.StaffKey, order.StaffName, order.DriverKey, _tranOrigPrice, _tranQty, "Discount", _promoKey, order.CustomerKey, _sequence, newPayment, 0, transactionVersion, "Discount", Nothing, Nothing)
                        ElseIf _tranModifier = "P" Then
                            iPOS.AddRowDB("F", "Promo", order.OrderKey, order.WorkStation, order.TransactionDate, order.StaffKey, order.StaffName, order.DriverKey, _tranOrigPrice, _tranQty, "Promo", _promoKey, order.CustomerKey, _sequence, newPayment, 0, transactionVersion, "Promo", Nothing, Nothing)
                        End If
                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' AddDeletion method inserts Detail to the Vitals database to acknowledge voiding the transaction.
    ''' </summary>
    Public Sub AddDeletion(ByVal order As iPOSOrder, ByVal transactionVersion As Integer)
        Select Case _departmentKey
            ' Petty cash and payment rows get no deletion record and keep their current type.
            Case 13, 14
                Exit Sub
            Case Else
                ' Item
                _type = DetailType.Item
                ' The deletion row carries parent key 0 and the item's total and quantity as read
                ' from the source row.
                iPOS.AddRowDB("F", "Deletion", order.OrderKey, order.WorkStation, order.TransactionDate, order.StaffKey, order.StaffName, order.DriverKey, _tranTotalPrice, _tranQty, _productName, _productKey, order.CustomerKey, _sequence, 0, 0, transactionVersion, String.Empty, Nothing, Nothing)
        End Select
    End Sub

#End Region

End Class
