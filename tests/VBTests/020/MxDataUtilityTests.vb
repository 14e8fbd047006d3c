Imports System.Data
Imports RENVATEC.Utilities
Imports Xunit

Public Class MxDataUtilityTests

    <Fact>
    Public Sub RowValues_FallBackToTheDefault_WhenTheColumnIsMissingOrNull()
        Dim table As New DataTable()
        table.Columns.Add("Qty", GetType(Integer))
        table.Columns.Add("Sold", GetType(DateTime))
        Dim row As DataRow = table.Rows.Add(7, DBNull.Value)

        ' The default's type fixes the generic type, so Integer.MinValue makes this an Integer
        ' lookup.
        Assert.Equal(7, row.TryGetValueFromRow("Qty", Integer.MinValue))
        ' With Integer? the default is Nothing, and a value that is present still comes back
        ' wrapped.
        Assert.Equal(7, row.TryGetValueFromRow(Of Integer?)("Qty", Nothing).Value)
        ' A column that does not exist gives the default instead of throwing.
        Assert.Equal(Integer.MinValue, row.TryGetValueFromRow("Missing", Integer.MinValue))
        ' A DBNull cell also gives the default.
        Assert.Equal(MxConstants.DATETIME_NULL, row.TryGetValueFromRow("Sold", MxConstants.DATETIME_NULL))
    End Sub

    <Fact>
    Public Sub DatabaseNulls_BecomeSentinelsThatMxIsDBNullRecognises()
        ' DateTimeValue and IntegerValue turn DBNull into sentinel values that MxIsDBNull reports
        ' as null, while ordinary values, including 0 and False, are not null.
        Assert.True(MxDataUtility.MxIsDBNull(DBNull.Value.DateTimeValue()))
        Assert.True(MxDataUtility.MxIsDBNull(DBNull.Value.IntegerValue()))
        Assert.False(MxDataUtility.MxIsDBNull(New DateTime(2020, 5, 1)))
        Assert.False(MxDataUtility.MxIsDBNull(0))
        Assert.False(MxDataUtility.MxIsDBNull(False))
    End Sub

    <Fact>
    Public Sub Coalesce_SkipsSentinelsButKeepsZero()
        ' Integer.MinValue is skipped as a null sentinel, but 0 is a real value, so the result is
        ' 0 rather than 5; with only a sentinel given, the sentinel itself comes back.
        Assert.Equal(0, CoalesceInteger(Integer.MinValue, 0, 5))
        Assert.Equal(Integer.MinValue, CoalesceInteger(Integer.MinValue))
        Dim day As New DateTime(2021, 3, 4)
        Assert.Equal(day, CoalesceDate(MxConstants.DATE_NULL, day))
        Assert.Equal(day, CoalesceDbValuesAsDate(DBNull.Value, day))
        ' Both Nothing and the empty string are skipped, so "b" is the first usable value.
        Assert.Equal("b", CoalesceString(Nothing, "", "b"))
    End Sub

    <Fact>
    Public Sub SqlDayOfWeek_CountsFromSundayAndWraps()
        ' Days run from 1 for Sunday to 7 for Saturday.
        Assert.Equal(1, New DateTime(2024, 6, 2).SqlDayOfWeek())   ' a Sunday
        Assert.Equal(7, New DateTime(2024, 6, 8).SqlDayOfWeek())   ' a Saturday
        ' After 7 the next day wraps to 1 and before 1 the previous day wraps to 7; a value
        ' outside 1 to 7 throws InvalidOperationException.
        Assert.Equal(1, NextSqlDayOfWeek(7))
        Assert.Equal(7, PreviousSqlDayOfWeek(1))
        Assert.Throws(Of InvalidOperationException)(Function() NextSqlDayOfWeek(8))
    End Sub

End Class
