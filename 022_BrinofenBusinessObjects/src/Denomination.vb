''' <summary>
''' Holds one currency denomination: its code, value, multiplier, count in a roll and display
''' symbol. DisplayValue places the symbol after the value for codes beginning with "Min" and before
''' it otherwise. CreateCashCountDetail seeds a cash count line linked back to this denomination.
''' </summary>
<Serializable()>
Public Class Denomination

    Private _code As String
    Private _value As Double
    Private _multiplier As Double
    Private _numInRole As Integer
    Private _symbol As String

    'default constructor
    Public Sub New()
    End Sub

    Public Sub New(ByVal code As String, ByVal value As Double, ByVal multiplier As Double, ByVal numInRole As Integer, ByVal symbol As String)
        _code = code
        _value = value
        _multiplier = multiplier
        _numInRole = numInRole
        _symbol = symbol
    End Sub

    Public Property Code() As String
        Get
            Return _code
        End Get
        Set(value As String)
            _code = value
        End Set
    End Property

    Public Property Value() As Double
        Get
            Return _value
        End Get
        Set(value As Double)
            _value = value
        End Set
    End Property

    Public Property Multiplier() As Double
        Get
            Return _multiplier
        End Get
        Set(value As Double)
            _multiplier = value
        End Set
    End Property

    Public Property NumInRole() As Integer
        Get
            Return _numInRole
        End Get
        Set(ByVal value As Integer)
            _numInRole = value
        End Set
    End Property

    Public Property Symbol() As String
        Get
            Return _symbol
        End Get
        Set(ByVal value As String)
            _symbol = value
        End Set
    End Property

    Public ReadOnly Property DisplayValue() As String
        Get
            ' Only a "Min" prefix at position 0 counts. For example, code "Min50", value 50 and
            ' symbol "c" give "50c", while a "Maj" code with symbol "$" gives "$" followed by the
            ' value.
            If (_code.IndexOf("Min") = 0) Then
                Return _value & _symbol
            Else
                Return _symbol & _value
            End If
        End Get
    End Property

    Public Function CreateCashCountDetail() As CashCountDetail
        ' The new detail carries both the code and a reference to this very instance.
        Return New CashCountDetail() With {.DenominationCode = Code, .Denomination = Me}
    End Function

End Class
