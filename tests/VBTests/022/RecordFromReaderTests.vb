Imports Brinofen.BusinessObjects
Imports RENVATEC.Utilities
Imports Xunit

Public Class RecordFromReaderTests

    <Fact>
    Public Sub TransactionCashDeposit_TakesItsColumnsFromTheReader_AndFallsBackForMissingOnes()
        ' The query yields exactly one row, so Assert.Single checks the count and also hands back
        ' that record.
        Dim deposits As New TransactionCashDepositList(Query(
            "SELECT 901 AS TransactionCashDepositID, 12 AS EntityID, '2024-03-04' AS CashDepositDate, 250.5 AS CashDeposit," &
            " 40.0 AS Cheque, 17 AS CashierID, 3 AS FloatNumber"))
        Dim deposit As TransactionCashDeposit = Assert.Single(deposits)

        Assert.Equal(901L, deposit.TransactionCashDepositID)
        Assert.Equal(12L, deposit.EntityID)
        Assert.Equal(#3/4/2024#, deposit.CashDepositDate)
        ' SQLite returns these columns in its own types, so these checks also cover the conversion
        ' to the properties' types.
        Assert.Equal(250.5, deposit.CashDeposit)
        Assert.Equal(40.0, deposit.Cheque)
        Assert.Equal(17, deposit.CashierID)
        Assert.Equal(3, deposit.FloatNumber)
        ' Columns the query left out keep their fallbacks.
        Assert.Equal(Long.MinValue, deposit.OwnerEntityID)
        Assert.Equal(MxConstants.DATETIME_NULL, deposit.StartDate)
        Assert.Equal(-1L, deposit.FloatCountRefID)
    End Sub

    <Fact>
    Public Sub AChangeHandler_ReadsTheNewValueFromItems()
        Dim rules As New Labour.CommonRuleGroup()
        Dim seen As New List(Of Object)
        ' Items looked up by property name gives the current value: 0 here before any assignment,
        ' and Nothing for the unset string on the element.
        Assert.Equal(0, rules.Items("PayRoundingInterval"))
        ' The handler reads Items while PropertyChanged is being raised. It gets the new value
        ' only if the setter stores the value before raising the event.
        AddHandler rules.PropertyChanged, Sub(sender, e) seen.Add(rules.Items(e.PropertyName))
        rules.PayRoundingInterval = 15
        rules.MaxLeaveHoursPerDay = 6.5D

        Dim element As New MxCustomisationElement()
        Assert.Null(element.Items("FunctionVarChar1"))
        AddHandler element.PropertyChanged, Sub(sender, e) seen.Add(element.Items(e.PropertyName))
        element.FunctionVarChar1 = "Till 2"

        ' The values arrive in assignment order. CObj boxes 15 and 6.5D so each compares by both
        ' type and value with the boxed Items results.
        Assert.Equal({CObj(15), CObj(6.5D), "Till 2"}, seen)
    End Sub

End Class
