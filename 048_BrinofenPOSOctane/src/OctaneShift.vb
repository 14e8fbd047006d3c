' Reads a shift record: the shared fields plus the sales total. Its AddToDB returns True without
' writing any row, so callers treat it as stored.
Imports Brinofen.POS.Common

#Disable Warning IDE1006 ' Naming Styles
Public Class OctaneShift
#Enable Warning IDE1006 ' Naming Styles
    Inherits OctaneExport

#Region " Private Members "

    Private salesTotal As Decimal
    Private totalPayIn As Decimal
    Private floatIn As Decimal
    Private floatOut As Decimal
    Private safeDeposit As Decimal
    Private cashDue As Decimal
    Private cashDifference As Decimal
    Private chequeEncashmentTotal As Decimal
    Private noSales As Decimal
    Private voidLine As Decimal
    Private voidTransaction As Decimal
    Private customerCount As Decimal

    ''' <summary>
    ''' These are positions in the split row. The constructor reads only salesTotal, so the row
    ''' needs at least 17 items.
    ''' </summary>
    Private Enum ShiftFileIndex
        salesTotal = 16
        totalPayIn = 17
        floatIn = 18
        floatOut = 19
        safeDeposit = 20
        cashDue = 21
        cashDifference = 22
        chequeEncashmentTotal = 23
        noSales = 24
        voidLine = 25
        voidTransaction = 26
        customerCount = 27
    End Enum

#End Region

#Region " Public Methods "

    Public Sub New(data As List(Of String))
        MyBase.New(data)

        ' Decimal.Parse uses Globals.NumberCulture and throws on blank or non-numeric text.
        salesTotal = Decimal.Parse(data.Item(ShiftFileIndex.salesTotal), Globals.NumberCulture)

    End Sub

    Public Overrides Function AddToDB(entityId As Long, connection As SqlClient.SqlConnection, transaction As SqlClient.SqlTransaction) As Boolean
        Return True
    End Function

#End Region

End Class
