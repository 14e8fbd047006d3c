Imports System.Data.SqlTypes

''' <summary>
''' Date sentinels. DATETIME_NULL and DATE_NULL stand for a database null date (see MxDataUtility);
''' like the SQL_ bounds, they are the limits of a SQL Server datetime column, the earliest date
''' MxIsDBNull assumes.
''' </summary>
Public NotInheritable Class MxConstants
    Public Shared ReadOnly SQL_MINDATETIME As DateTime = SqlDateTime.MinValue.Value
    Public Shared ReadOnly SQL_MAXDATETIME As DateTime = SqlDateTime.MaxValue.Value
    Public Shared ReadOnly DATETIME_NULL As DateTime = SQL_MINDATETIME
    Public Shared ReadOnly DATE_NULL As Date = SQL_MINDATETIME.Date
End Class
