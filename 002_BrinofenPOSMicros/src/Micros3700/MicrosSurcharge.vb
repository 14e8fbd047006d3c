' Maps one surcharge row to a name, net amount, tax and category. The source columns carry a
' Surcharge prefix that the property names drop, and each read falls back to an empty name or
' zero.
Imports RENVATEC.Utilities

Namespace Micros3700
Public Class MicrosSurcharge
    Public Property Name As String
    Public Property NetAmount As Decimal
    Public Property Tax As Decimal
    Public Property CategoryId As Integer
    
    Sub New(dataRow As DataRow)
        Name = MxDataUtility.TryGetValueFromRow(Of String)(dataRow, "SurchargeName", "")
        NetAmount = MxDataUtility.TryGetValueFromRow(Of Decimal)(dataRow, "SurchargeAmount", 0.0)
        Tax = MxDataUtility.TryGetValueFromRow(Of Decimal)(dataRow, "SurchargeTax", 0.0)
        CategoryId = MxDataUtility.TryGetValueFromRow(Of Integer)(dataRow, "SurchargeCategory", 0)

    End Sub
End Class
End Namespace
