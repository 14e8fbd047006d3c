''' <summary>
''' Builds reversal parameters from a sales-main row. The original ID, parent and flag are kept, the
''' new ID and parent are cleared, and discount, tax, amount and count are negated. A null
''' SalesMainId makes Value throw.
''' </summary>
Public Class ReverseSalesMainParameters
   Inherits SalesMainParameters

   Public Property OriginalSalesMainId As Long
   Public Property OriginalParentId As Long?
   Public Property OriginalFlag As Long?

   Public Sub New(dataRow As DataRow)
      MyBase.New(dataRow)

      OriginalSalesMainId = SalesMainId.Value
      OriginalFlag = Flag
      SalesMainId = Nothing
      OriginalParentId = ParentId
      ParentId = Nothing

      If ItemDiscount.HasValue Then ItemDiscount = ItemDiscount * -1
      If ItemTax.HasValue Then ItemTax = ItemTax * -1
      PollAmount *= -1
      PollCount *= -1

   End Sub

End Class
