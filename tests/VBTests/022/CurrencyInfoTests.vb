Imports Brinofen.BusinessObjects
Imports Xunit

Public Class CurrencyInfoTests

    <Fact>
    Public Sub DenominationSet_FlagsTheThousandNote_AndReadsOnPastAToken_ThatIsNeitherMajorNorMinor()
        ' D gives a Maj code and d a Min code with the same amount; X5 fits neither and keeps its
        ' text as the code, and the tokens after it are still read.
        Dim reader As IDataReader = Query("SELECT 3 AS CurrencyID, 'CZK' AS CurrencyCode, 'Kc' AS Symbol, 'h' AS MinorSymbol, 'D1000,X5,D20R5,d50' AS DenominationSet")
        reader.Read()
        Dim denominations As DenominationSet = New CurrencyInfo(reader).GetDenominationSet()

        Assert.True(denominations.Maj1000)
        Assert.True(denominations.Maj20)
        Assert.True(denominations.Min50)
        ' Codes keep the order of the tokens, and D20R5 yields Maj20 and sets that flag.
        Assert.Equal({"Maj1000", "X5", "Maj20", "Min50"}, denominations.Denominations.Cast(Of Denomination)().Select(Function(d) d.Code))
    End Sub

    <Fact>
    Public Sub DenominationSet_WithATrailingComma_StillBuildsFromTheOtherTokens()
        ' The empty token after the last comma adds nothing and does not stop the others.
        Dim reader As IDataReader = Query("SELECT 3 AS CurrencyID, 'CZK' AS CurrencyCode, 'Kc' AS Symbol, 'h' AS MinorSymbol, 'D1000,d50,' AS DenominationSet")
        reader.Read()
        Dim denominations As DenominationSet = New CurrencyInfo(reader).GetDenominationSet()

        Assert.Equal({"Maj1000", "Min50"}, denominations.Denominations.Cast(Of Denomination)().Select(Function(d) d.Code))
    End Sub

    <Fact>
    Public Sub DenominationSet_CountsHalfAndQuarterNotesAtTheirFaceValue()
        ' The face values 1, 0.5 and 0.25 are taken from the text after each D.
        Dim reader As IDataReader = Query("SELECT 4 AS CurrencyID, 'USD' AS CurrencyCode, '$' AS Symbol, 'c' AS MinorSymbol, 'D1,D0.5,D0.25' AS DenominationSet")
        reader.Read()
        Dim totals As New List(Of Double)
        For Each denomination As Denomination In New CurrencyInfo(reader).GetDenominationSet().Denominations
            Dim detail As CashCountDetail = denomination.CreateCashCountDetail()
            detail.Loose = 2
            detail.UpdateTotal()
            totals.Add(detail.Total)
        Next

        ' Two loose of each gives 2 × 1, 2 × 0.5 and 2 × 0.25, once UpdateTotal recomputes Total
        ' from Loose.
        Assert.Equal({2.0, 1.0, 0.5}, totals)
    End Sub

End Class
