' Wraps one DataRow of Micros query results as typed, read-only values. The constructor reads the
' transaction id, card number, check detail, clerk id and business day once into fields. Clerk
' name, check number, poll date, register and revenue centre are read again from the held row on
' each access, so later changes to the row show through. A card number is kept only when line_01
' starts with the configured prefix.
Imports Brinofen.POS.Common
Imports RENVATEC.Utilities

Public Class MicrosRow

    Private ReadOnly _dataRow As DataRow

    Private ReadOnly _businessDay As Date?
    Private ReadOnly _transactionId As Integer
    Private ReadOnly _checkNumDetail As Integer
    Private ReadOnly _cardNumber As String
    Private ReadOnly _clerkId As Integer
    Public Sub New(ByVal dataRow As DataRow)
        ' Create the object and gather our essential information here.
        Me._dataRow = dataRow

        ' Unlike the other columns, TransactionId is not passed through EvalNull.
        Me._transactionId = dataRow("TransactionId")
        Me._cardNumber = GetCardNumber(modLiveLink.EvalNull(dataRow("line_01")))
        Me._checkNumDetail = modLiveLink.EvalNull(dataRow("CheckNumDetail"))
        ' When the alternate clerk setting is on, the clerk id comes from the ClerkId2 column
        ' instead of ClerkId.
        If Common.LiveLinkConfiguration.MicrosAlternateClerkID Then
            Me._clerkId = modLiveLink.EvalNull(dataRow("ClerkId2"))
        Else
            Me._clerkId = modLiveLink.EvalNull(dataRow("ClerkId"))
        End If
        ' BusinessDay stays Nothing when the helper yields no value, so callers must handle a
        ' missing day.
        Me._businessDay = MxDataUtility.TryGetValueFromRow(Of Date?)(dataRow, "BusinessDay", Nothing)

    End Sub

    Public ReadOnly Property BusinessDay As Date?
        Get
            Return _businessDay
        End Get
    End Property

    Public ReadOnly Property TransactionId As Integer
        Get
            Return Me._transactionId
        End Get
    End Property

    Public ReadOnly Property CheckNumDetail As Integer
        Get
            Return Me._checkNumDetail
        End Get
    End Property
    Public ReadOnly Property CardNumber As String
        Get
            Return Me._cardNumber
        End Get
    End Property

    Public ReadOnly Property ClerkId As Integer
        Get
            Return Me._clerkId
        End Get
    End Property

    Public ReadOnly Property ClerkName As String
        Get
            Return EvalNull(_dataRow("ClerkName"))
        End Get
    End Property

    Public ReadOnly Property CheckNumber As Integer
        Get
            Return modLiveLink.EvalNull(_dataRow("CheckNumber"))
        End Get
    End Property

    Public ReadOnly Property [PollDate] As DateTime
        Get
            Return _dataRow("PollDate")
        End Get
    End Property

    ''' <summary>
    ''' A null register is turned into the text "0", which converts to the Integer 0.
    ''' </summary>
    Public ReadOnly Property RegisterId As Integer
        Get
            Return EvalNull(_dataRow("RegisterId"), "0")
        End Get
    End Property

    Public ReadOnly Property RevenueCentre As String
        Get
            Return EvalNull(_dataRow("RevenueCentre"), "")
        End Get
    End Property

    ''' <summary>
    ''' Returns the trimmed text after the prefix. For example, prefix "CARD" and line "CARD 1234 "
    ''' give "1234". Returns an empty string if no prefix is configured, the line is empty, or the
    ''' prefix is not at the start.
    ''' </summary>
    Private Function GetCardNumber(ByVal lineInfo As String) As String

        If String.IsNullOrEmpty(LiveLinkConfiguration.MicrosCardNumberPrefix) Then
            Return String.Empty
        End If

        If String.IsNullOrEmpty(lineInfo) Then
            Return String.Empty
        End If

        ' An index of 0 means the prefix begins the line; a match later in the line is ignored.
        If lineInfo.IndexOf(LiveLinkConfiguration.MicrosCardNumberPrefix) = 0 Then
            Return lineInfo.Remove(0, Common.LiveLinkConfiguration.MicrosCardNumberPrefix.Length).Trim
        End If

        Return String.Empty

    End Function

End Class
