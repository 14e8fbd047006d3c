' Contract for a parsed sales report: its file name and mask, date, batch and register, and Add to
' store it.
Namespace Uniwell
Public Interface ISalesReport
    ReadOnly Property FileName As String
    ReadOnly Property FileMask As String
    Property ReportDate As Date
    Property BatchNumber As Integer
    Property RegisterID As Integer
    Function Add(entityID As Integer) As Boolean
End Interface
End Namespace
