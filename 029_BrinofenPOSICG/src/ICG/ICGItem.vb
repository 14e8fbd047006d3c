' Carries one item line of a transaction, copied from a DataRow whose column names the constructor
' fixes, together with its own, parent and modifier sequence numbers and a level. Most values are
' read-only once built; only ItemId and Quantity can be changed afterwards.
Namespace ICG
  Friend Class ICGItem

#Region "Member Variables"
    Private _sequenceNo As Int32
    Private _parentSeqNo As Int32
    Private _modifierSeqNo As Int32
    Private _itemId As Int32
    Private _description As String
    Private _quantity As Decimal
    Private _netAmount As Decimal
    Private _grossAmount As Decimal
    Private _taxRate As Decimal
    Private _type As String
    Private _defaultPrice As Decimal
    Private _level As Int32
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' ItemId and Quantity are the only settable properties, so callers can change them after the
    ''' row has been read.
    ''' </summary>
    Public Property ItemId As Int32
      Get
        Return _itemId
      End Get
      Set(value As Int32)
        _itemId = value
      End Set
    End Property
    Public ReadOnly Property Description As String
      Get
        Return _description
      End Get
    End Property
    Public Property Quantity As Decimal
      Get
        Return _quantity
      End Get
      Set(value As Decimal)
        _quantity = value
      End Set
    End Property
    Public ReadOnly Property DefaultPrice As Decimal
      Get
        Return _defaultPrice
      End Get
    End Property
    Public ReadOnly Property GrossAmount As Decimal
      Get
        Return _grossAmount
      End Get
    End Property
    Public ReadOnly Property NetAmount As Decimal
      Get
        Return _netAmount
      End Get
    End Property
    Public ReadOnly Property TaxRate As Decimal
      Get
        Return _taxRate
      End Get
    End Property
    Public ReadOnly Property ModifierSeqNo As Int32
      Get
        Return _modifierSeqNo
      End Get
    End Property
    Public ReadOnly Property Type As String
      Get
        Return _type
      End Get
    End Property
#End Region

#Region "Constructors"
    Public Sub New(ByVal row As DataRow)
      ' A null row leaves every field at its type default: numbers at 0 and both strings at
      ' Nothing, not String.Empty.
      If Not row Is Nothing Then

        ' Each column named here must exist in the row, because indexing a DataRow by an unknown
        ' column name throws; the second argument is the fallback value handed to each
        ' MxDataUtility reader.
        _sequenceNo = RENVATEC.Utilities.MxDataUtility.IntegerValue(row("sequenceNo"), 0)
        _parentSeqNo = RENVATEC.Utilities.MxDataUtility.IntegerValue(row("parentSequenceNo"), 0)
        _modifierSeqNo = RENVATEC.Utilities.MxDataUtility.IntegerValue(row("modifierSequenceNo"), 0)

        _itemId = RENVATEC.Utilities.MxDataUtility.IntegerValue(row("itemId"), 0)
        _description = RENVATEC.Utilities.MxDataUtility.StringValue(row("description"), String.Empty)
        _level = RENVATEC.Utilities.MxDataUtility.IntegerValue(row("level"), 0)
        ' The Type property is filled from the itemType column, not from a column named type.
        _type = RENVATEC.Utilities.MxDataUtility.StringValue(row("itemType"), String.Empty)
        _quantity = RENVATEC.Utilities.MxDataUtility.DecimalValue(row("quantity"), Decimal.Zero)
        _netAmount = RENVATEC.Utilities.MxDataUtility.DecimalValue(row("netAmount"), Decimal.Zero)
        _grossAmount = RENVATEC.Utilities.MxDataUtility.DecimalValue(row("grossAmount"), Decimal.Zero)
        _defaultPrice = RENVATEC.Utilities.MxDataUtility.DecimalValue(row("defaultPrice"), Decimal.Zero)
        _taxRate = RENVATEC.Utilities.MxDataUtility.DecimalValue(row("taxRate"), Decimal.Zero)
      End If
    End Sub
#End Region

  End Class

End Namespace
