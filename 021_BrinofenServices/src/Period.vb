''' <summary>
''' A fiscal period: its fiscal year and period number.
''' </summary>
Public Class Period
    Public sFiscalYear As String
    Public PeriodNo As Integer
End Class
