' Reads a pay-out record: the shared fields, plus eight amounts at fixed positions. AddToDB writes
' one header, then one "F"/"PaidOut" line for each non-zero amount, with the category name as the
' PLU code. The lines are written in a fixed order and stop at the first failed insert.
Imports Brinofen.POS.Common

#Disable Warning IDE1006 ' Naming Styles
Public Class OctanePayOut
#Enable Warning IDE1006 ' Naming Styles
    Inherits OctaneExport

#Region " Private Members "

    Private lottery As Decimal
    Private cashBack As Decimal
    Private foodControl As Decimal
    Private cleaning As Decimal
    Private repairs As Decimal
    Private customerCare As Decimal
    Private others As Decimal
    Private washDiesel As Decimal

    ''' <summary>
    ''' The amounts sit at positions 18 to 25, so the row needs at least 26 items. Positions 8 to 17
    ''' are not read by this class.
    ''' </summary>
    Private Enum PayOutFileIndex
        Lottery = 18
        CashBack = 19
        FoodControl = 20
        Cleaning = 21
        Repairs = 22
        CustomerCare = 23
        Others = 24
        WashDiesel = 25
    End Enum

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Decimal.Parse throws on blank or non-numeric text, so every amount field must be filled,
    ''' even with 0.
    ''' </summary>
    Public Sub New(data As List(Of String))
        MyBase.New(data)

        lottery = Decimal.Parse(data.Item(PayOutFileIndex.Lottery), Globals.NumberCulture)
        cashBack = Decimal.Parse(data.Item(PayOutFileIndex.CashBack), Globals.NumberCulture)
        foodControl = Decimal.Parse(data.Item(PayOutFileIndex.FoodControl), Globals.NumberCulture)
        cleaning = Decimal.Parse(data.Item(PayOutFileIndex.Cleaning), Globals.NumberCulture)
        repairs = Decimal.Parse(data.Item(PayOutFileIndex.Repairs), Globals.NumberCulture)
        customerCare = Decimal.Parse(data.Item(PayOutFileIndex.CustomerCare), Globals.NumberCulture)
        others = Decimal.Parse(data.Item(PayOutFileIndex.Others), Globals.NumberCulture)
        washDiesel = Decimal.Parse(data.Item(PayOutFileIndex.WashDiesel), Globals.NumberCulture)
    End Sub

    Public Overrides Function AddToDB(entityId As Long, connection As SqlClient.SqlConnection, transaction As SqlClient.SqlTransaction) As Boolean
        ' A zero or negative SequenceNo writes nothing and reports failure.
        If SequenceNo <= 0 Then
            Return False
        End If

        ' Add the header
        If AddHeader(entityId, connection, transaction) = False Then
            Return False
        End If

        ' Just add all of the payouts. If they are all zero do not bother adding them

        Dim lineAdded As Boolean = False

        ' Lottery
        If lottery <> 0 Then
            ' Each line has a count of 1 and PLU code id 0. Any non-zero amount is written,
            ' including a negative one. For example, Lottery 10.50 and Others -2 with the rest
            ' zero give a header and two lines.
            If Not AddLine(entityId, "F", "PaidOut", lottery, 1, "Lottery", 0, connection, transaction) Then
                Return False
            End If

            lineAdded = True
        End If

        ' Cashback
        If cashBack <> 0 Then
            If Not AddLine(entityId, "F", "PaidOut", cashBack, 1, "CashBack", 0, connection, transaction) Then
                Return False
            End If

            lineAdded = True
        End If

        ' FoodControl
        If foodControl <> 0 Then
            If Not AddLine(entityId, "F", "PaidOut", foodControl, 1, "FoodControl", 0, connection, transaction) Then
                Return False
            End If

            lineAdded = True
        End If

        ' Cleaning
        If cleaning <> 0 Then
            If Not AddLine(entityId, "F", "PaidOut", cleaning, 1, "Cleaning", 0, connection, transaction) Then
                Return False
            End If

            lineAdded = True
        End If

        ' Repairs
        If repairs <> 0 Then
            If Not AddLine(entityId, "F", "PaidOut", repairs, 1, "Repairs", 0, connection, transaction) Then
                Return False
            End If

            lineAdded = True
        End If

        ' CustomerCare
        If customerCare <> 0 Then
            If Not AddLine(entityId, "F", "PaidOut", customerCare, 1, "CustomerCare", 0, connection, transaction) Then
                Return False
            End If

            lineAdded = True
        End If

        ' Others
        If others <> 0 Then
            If Not AddLine(entityId, "F", "PaidOut", others, 1, "Others", 0, connection, transaction) Then
                Return False
            End If

            lineAdded = True
        End If

        ' WashDiesel
        If washDiesel <> 0 Then
            If Not AddLine(entityId, "F", "PaidOut", washDiesel, 1, "WashDiesel", 0, connection, transaction) Then
                Return False
            End If

            lineAdded = True
        End If

        ' When all eight amounts are zero, the result is False even though the header row has
        ' already been inserted.
        Return lineAdded
    End Function

#End Region

End Class
