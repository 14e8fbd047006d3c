' Represents one transaction line of a point-of-sale order and posts it onward. GetDetail runs one
' join over Transactions, Products, Departments, Orders and Staff for a single order key. It turns
' each returned row into an instance through the DataRow constructor. Add then classifies the line
' by its transaction type and, for sales, by the department lists in configuration, and writes it
' through iPOS.AddRowDB or iPOS.AddItemDB. Add fills Type and may fill
' SalesMainIdOfPromoSalesItem, so both carry meaningful values only after Add has run.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Text
Imports RENVATEC.Utilities
Imports Brinofen.POS.Common

Public Class iPOSStandardOrderDetail

  Implements IEquatable(Of iPOSStandardOrderDetail)

  ''' <summary>
  ''' Single-letter codes that Add matches against the TranType column; any other value makes Add
  ''' throw.
  ''' </summary>
  Public Class TransactionType

    Public Shared Sale As String = "S"
    Public Shared Tender As String = "T"
    Public Shared Expense As String = "E"

  End Class

  Public Class TransactionModifier

    Public Shared R As String = "R"
    Public Shared P As String = "P"
    Public Shared U As String = "U"
    Public Shared F As String = "F"
    Public Shared W As String = "W"

  End Class

  ''' <summary>
  ''' Classification that Add assigns; until Add runs, Type holds the enum default, Tender.
  ''' </summary>
  Public Enum DetailType
    Tender
    Expense
    Item
    Discount
  End Enum

  ''' <summary>
  ''' Stays 0 unless Add posts a promo-department sale or a regular sale whose PromoKey is above 0;
  ''' it then holds the id that AddItemDB returned for that item.
  ''' </summary>
  Private _salesMainIdOfPromoSalesItem As Long = 0
  Public ReadOnly Property SalesMainIdOfPromoSalesItem() As Long
    Get
      Return _salesMainIdOfPromoSalesItem
    End Get
  End Property

  Private _orderKey As Long
  Public ReadOnly Property OrderKey() As Long
    Get
      Return _orderKey
    End Get
  End Property

  Private _transactionKey As Long
  Public ReadOnly Property TransactionKey() As Long
    Get
      Return _transactionKey
    End Get
  End Property

  Private _sequence As Integer
  Public ReadOnly Property Sequence() As Integer
    Get
      Return _sequence
    End Get
  End Property

  Private _tranType As String
  Public ReadOnly Property TranType() As String
    Get
      Return _tranType
    End Get
  End Property

  Private _tranModifier As String
  Public ReadOnly Property TranModifier() As String
    Get
      Return _tranModifier
    End Get
  End Property

  Private _tranQty As Decimal
  Public ReadOnly Property TranQty() As Decimal
    Get
      Return _tranQty
    End Get
  End Property

  Private _tranTotalPrice As Decimal
  Public ReadOnly Property TranTotalPrice() As Decimal
    Get
      Return _tranTotalPrice
    End Get
  End Property

  Private _promoKey As Integer
  Public ReadOnly Property PromoKey() As Integer
    Get
      Return _promoKey
    End Get
  End Property


  Private _productKey As Integer
  Public ReadOnly Property ProductKey() As Integer
    Get
      Return _productKey
    End Get
  End Property

  Private _productName As String
  Public ReadOnly Property ProductName() As String
    Get
      Return _productName
    End Get
  End Property

  Private _departmentKey As Integer
  Public ReadOnly Property DepartmentKey() As Integer
    Get
      Return _departmentKey
    End Get
  End Property

  Private _departmentName As String
  Public ReadOnly Property DepartmentName() As String
    Get
      Return _departmentName
    End Get
  End Property

  Private _staffKey As Integer
  Public ReadOnly Property StaffKey() As Integer
    Get
      Return _staffKey
    End Get
  End Property

  Private _staffName As String
  Public ReadOnly Property StaffName() As String
    Get
      Return _staffName
    End Get
  End Property

  Private _type As DetailType
  Public ReadOnly Property Type() As DetailType
    Get
      Return _type
    End Get
  End Property


  ''' <summary>
  ''' Key and numeric columns are converted directly, so a DBNull in OrderKey, TransactionKey,
  ''' Sequence, TranQty, TranTotalPrice or ProductKey raises an exception. Text and optional key
  ''' columns fall back to an empty string or 0 through MxDataUtility, which covers the nulls that
  ''' the LEFT JOINs in GetDetail can return.
  ''' </summary>
  Public Sub New(ByVal row As DataRow)
    _orderKey = CLng(row("OrderKey"))
    _transactionKey = CLng(row("TransactionKey"))
    _sequence = CInt(row("Sequence"))
    _tranType = MxDataUtility.StringValue(row("TranType"), String.Empty)
    _tranModifier = MxDataUtility.StringValue(row("TranModifier"), String.Empty)
    _tranQty = CDec(row("TranQty"))
    _tranTotalPrice = CDec(row("TranTotalPrice"))
    _promoKey = MxDataUtility.IntegerValue(row("PromoKey"), 0)
    _productKey = CInt(row("ProductKey"))
    _productName = MxDataUtility.StringValue(row("ProductName"), String.Empty)
    _departmentKey = MxDataUtility.IntegerValue(row("DepartmentKey"), 0)
    _departmentName = MxDataUtility.StringValue(row("DepartmentName"), String.Empty)
    _staffKey = MxDataUtility.IntegerValue(row("StaffKey"), 0)
    _staffName = MxDataUtility.StringValue(row("StaffName"), String.Empty)
  End Sub

  ''' <summary>
  ''' Two lines count as equal when transaction key, total price, quantity and product key all
  ''' match; order key, sequence, type codes and names are not compared.
  ''' </summary>
  Public Overloads Function Equals(ByVal other As iPOSStandardOrderDetail) As Boolean Implements IEquatable(Of iPOSStandardOrderDetail).Equals

    If _transactionKey <> other.TransactionKey Then Return False
    If _tranTotalPrice <> other.TranTotalPrice Then Return False
    If _tranQty <> other.TranQty Then Return False
    If _productKey <> other.ProductKey Then Return False

    Return True

  End Function

  Public Overrides Function Equals(ByVal obj As System.Object) As Boolean

    ' Any argument not of this type, Nothing included, raises InvalidCastException instead of
    ' returning False.
    If TypeOf obj Is iPOSStandardOrderDetail Then
      Return Equals(DirectCast(obj, iPOSStandardOrderDetail))
    End If

    Throw New InvalidCastException("The 'obj' argument is not a iPOSStandardOrderDetail object.")

  End Function

  ''' <summary>
  ''' Returns the lines of one order sorted by transaction key and then sequence. An order with no
  ''' transactions yields an empty list, and a query failure raises MxException carrying the order
  ''' key and the SQL error text.
  ''' </summary>
  Public Shared Function GetDetail(ByVal order As iPOSStandardOrder, ByVal orderKey As Long) As List(Of iPOSStandardOrderDetail)

    Dim sql As StringBuilder
    sql = New StringBuilder(1024)
    Dim ds As DataSet = Nothing
    Dim sqlError As String
    sqlError = String.Empty

    sql.AppendLine("SELECT ")
    sql.AppendLine("Transactions.TransactionKey")
    sql.AppendLine(",	Transactions.OrderKey ")
    sql.AppendLine(",	Transactions.Sequence ")
    sql.AppendLine(",	Transactions.TranType ")
    sql.AppendLine(",	Transactions.TranModifier ")
    sql.AppendLine(",	Transactions.TranQty ")
    sql.AppendLine(",	Transactions.TranTotalPrice ")
    sql.AppendLine(",	Transactions.PromoKey ")
    sql.AppendLine(",	Transactions.ProductKey ")
    sql.AppendLine(",	Products.ProductName ")

    ' The SQL Server path uses COALESCE and the other path uses the Access IIF(ISNULL()) form.
    ' Both turn a missing product department into 0, which ProductInDepartment later compares
    ' against the configured lists.
    If LiveLinkConfiguration.iPOSSQLDataAccessEnabled Then
      sql.AppendLine(",	COALESCE(Products.DepartmentKey,0) AS DepartmentKey ")
    Else
      sql.AppendLine(",	IIF(ISNULL(Products.DepartmentKey),0,Products.DepartmentKey) AS DepartmentKey ")
    End If

    sql.AppendLine(",	Departments.DepartmentName ")
    sql.AppendLine(",	Orders.StaffKey   AS StaffKey ")
    sql.AppendLine(",	Staff.StaffName  As StaffName ")
    sql.AppendLine("FROM ")
    ' Each join is wrapped in parentheses, the form Access needs for chained joins, and the same
    ' text is also sent on the SQL Server path.
    sql.AppendLine("	(((Transactions LEFT JOIN Products ON Transactions.ProductKey = Products.ProductKey) ")
    sql.AppendLine("	LEFT JOIN Departments ON Products.DepartmentKey = Departments.DepartmentKey) ")
    sql.AppendLine("    LEFT JOIN Orders ON Transactions.orderkey = Orders.orderkey )")
    sql.AppendLine("	LEFT JOIN Staff ON Orders.StaffKey = Staff.StaffKey ")

    sql.AppendLine("WHERE ")
    ' orderKey is a Long, so it is embedded as plain digits.
    sql.AppendFormat("	Transactions.OrderKey={0} {1}", orderKey, ControlChars.CrLf)
    sql.AppendLine("ORDER BY ")
    sql.AppendLine("	Transactions.OrderKey ")
    sql.AppendLine(",	Transactions.TransactionKey ")
    sql.AppendLine(",	Transactions.Sequence ")

    If Not iPOS.ListAll(sql.ToString, "Transactions", ds, sqlError) Then
      Throw New MxException(String.Format("Error getting order detail (OrderKey={0}). SQL error: {1}", orderKey, sqlError))
    End If

    Dim row As DataRow
    Dim detailList As List(Of iPOSStandardOrderDetail)
    detailList = New List(Of iPOSStandardOrderDetail)

    For Each row In ds.Tables(0).Rows
      Dim detail As iPOSStandardOrderDetail
      detail = New iPOSStandardOrderDetail(row)
      detailList.Add(detail)
    Next

    Return detailList

  End Function

  ''' <summary>
  ''' Posts this line through the iPOS layer according to its TranType and records the resulting
  ''' classification in Type. Tender and Rounding rows pass the price negated, so a tender of 12.50
  ''' is written as -12.50, while other rows keep their sign. Row writes outside the promo branch
  ''' pass -1 in the position where the promo branch passes the id of its item.
  ''' </summary>
  Public Sub Add(ByVal order As iPOSStandardOrder, ByVal transactionVersion As Integer)
    Select Case _tranType

      Case iPOSStandardOrderDetail.TransactionType.Tender
        _type = iPOSStandardOrderDetail.DetailType.Tender
        iPOS.AddRowDB("F", "Payment", order.OrderKey, order.WorkStation, order.TransactionDate, order.StaffKey, order.StaffName, 0, _tranTotalPrice * -1, _tranQty, _productName, _productKey, order.CustomerKey, _sequence, -1, 0, transactionVersion, Me.TranModifier)

      Case iPOSStandardOrderDetail.TransactionType.Expense
        _type = iPOSStandardOrderDetail.DetailType.Expense
        iPOS.AddRowDB("F", _departmentName, order.OrderKey, order.WorkStation, order.TransactionDate, order.StaffKey, order.StaffName, 0, _tranTotalPrice, _tranQty, _productName, _productKey, order.CustomerKey, _sequence, -1, 0, transactionVersion, Me.TranModifier)

      Case iPOSStandardOrderDetail.TransactionType.Sale
        _type = iPOSStandardOrderDetail.DetailType.Item

        ' Discount is tested before Promo, so a department listed in both configuration strings is
        ' treated as a discount.
        If ProductInDepartment(LiveLinkConfiguration.iPOSStandardModeDepartmentDiscount, DepartmentKey) Then
          _type = iPOSStandardOrderDetail.DetailType.Discount
          iPOS.AddRowDB("F", "Discount", order.OrderKey, order.WorkStation, order.TransactionDate, order.StaffKey, order.StaffName, 0, _tranTotalPrice, _tranQty, _productName, _productKey, order.CustomerKey, _sequence, -1, 0, transactionVersion, Me.TranModifier)


        ElseIf ProductInDepartment(LiveLinkConfiguration.iPOSStandardModeDepartmentPromo, DepartmentKey) Then
          ' A promo sale is written twice: first as an item, whose returned id is kept, then as a
          ' Promo row that carries that id.
          _salesMainIdOfPromoSalesItem = iPOS.AddItemDB(False, order.OrderKey, order.WorkStation, order.TransactionDate, order.StaffKey, order.StaffName, 0, _tranTotalPrice, _tranQty, _productName, _productKey, order.CustomerKey, _sequence, 0, 0, transactionVersion)
          iPOS.AddRowDB("F", "Promo", order.OrderKey, order.WorkStation, order.TransactionDate, order.StaffKey, order.StaffName, 0, _tranTotalPrice, _tranQty, _productName, _productKey, order.CustomerKey, _sequence, _salesMainIdOfPromoSalesItem, 0, transactionVersion, Me.TranModifier)
        Else

          ' Rounding lines are recognised by product name alone and get no item record; Type stays
          ' Item.
          If ProductName = "Rounding" Then
            iPOS.AddRowDB("F", "Rounding", order.OrderKey, order.WorkStation, order.TransactionDate, order.StaffKey, order.StaffName, 0, _tranTotalPrice * -1, _tranQty, _productName, _productKey, order.CustomerKey, _sequence, -1, 0, transactionVersion, Me.TranModifier)
          Else
            Dim salesMainId As Long
            salesMainId = iPOS.AddItemDB(False, order.OrderKey, order.WorkStation, order.TransactionDate, order.StaffKey, order.StaffName, 0, _tranTotalPrice, _tranQty, _productName, _productKey, order.CustomerKey, _sequence, 0, 0, transactionVersion)

            ' A regular item carrying a promotion key exposes its item id through
            ' SalesMainIdOfPromoSalesItem.
            If _promoKey > 0 Then
              _salesMainIdOfPromoSalesItem = salesMainId
            End If
          End If

        End If

      Case Else
        Throw New MxException(String.Format("Error getting order detail (_tranType={0}).", _tranType))

    End Select
  End Sub

  ''' <summary>
  ''' Parses a comma-separated id list from configuration and checks the department against it; a
  ''' list of "5,12" matches department 12. Unknown departments read as 0, so a list containing 0
  ''' matches products that have no department.
  ''' </summary>
  Private Function ProductInDepartment(ByVal configString As String, ByVal departmentKey As Integer) As Boolean

    Dim discountDeptList As List(Of Long)
    discountDeptList = General.GetIdList(configString, ","c)

    Return discountDeptList.Contains(departmentKey)

  End Function

End Class
