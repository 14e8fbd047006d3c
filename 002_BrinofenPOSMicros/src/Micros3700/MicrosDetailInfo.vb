' Copies one detail row's amounts, PLU code and tax flag into typed properties, each read with a
' fallback default, so numeric fields become zero and the code an empty string when no value is
' obtained.
Imports RENVATEC.Utilities

Namespace Micros3700
Public Class MicrosDetailInfo
    Public Property PollAmount() As Decimal
    Public Property ItemDiscount() As Decimal
    Public Property ItemDiscountTax() As Decimal
	Public Property Tax As Decimal
    Public Property PluCodeId() As String
    Public Property ApplyTax() As Boolean

    Public Sub New(ByVal dataRow As DataRow)
        Me.PollAmount = MxDataUtility.TryGetValueFromRow(Of Decimal)(dataRow, "PollAmount", 0.0)
        Me.ItemDiscount = MxDataUtility.TryGetValueFromRow(Of Decimal)(dataRow, "ItemDiscount", 0.0)
        Me.ItemDiscountTax = MxDataUtility.TryGetValueFromRow(Of Decimal)(dataRow, "ItemDiscountTax", 0.0)
		Me.Tax = MxDataUtility.TryGetValueFromRow(Of Decimal)(dataRow, "Tax", 0.0)		
        Me.PluCodeId = MxDataUtility.TryGetValueFromRow(Of String)(dataRow, "PluCodeId", String.Empty)
        ' ApplyTax arrives as an integer; Convert.ToBoolean turns 0 into False and any other
        ' value, such as 1, into True.
        Me.ApplyTax = Convert.ToBoolean(MxDataUtility.TryGetValueFromRow(Of Integer)(dataRow, "ApplyTax", 0))
    End Sub

End Class
End Namespace
