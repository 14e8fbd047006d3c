' Holds one report line identified by record type, subtype and poll item, with a quantity and
' amount that can be changed afterwards. Equality compares only the three identifying strings, so
' lookups such as List.Contains or IndexOf find an existing line whatever its figures, and its
' amounts can then be updated in place.
Namespace Uniwell

    Public Class ReportDetail
        Implements IEquatable(Of ReportDetail)

        Private _recordType As String
        Private _recordSubType As String
        Private _pollItem As String
        Private _quantity As Decimal
        Private _amount As Decimal

        Public ReadOnly Property RecordType As String
            Get
                Return _recordType
            End Get
        End Property

        Public ReadOnly Property RecordSubType As String
            Get
                Return _recordSubType
            End Get
        End Property

        Public ReadOnly Property PollItem As String
            Get
                Return _pollItem
            End Get
        End Property

        Public Property Amount() As Decimal
            Get
                Return _amount
            End Get
            Set(ByVal value As Decimal)
                _amount = value
            End Set
        End Property

        Public Property Quantity() As Decimal
            Get
                Return _quantity
            End Get
            Set(ByVal value As Decimal)
                _quantity = value
            End Set
        End Property

        ''' <summary>
        ''' Quantity and amount start at zero, because Nothing assigned to a Decimal gives 0.
        ''' </summary>
        Public Sub New(ByVal recordType As String, ByVal recordSubType As String, ByVal pollItem As String)

            _recordType = recordType
            _recordSubType = recordSubType
            _pollItem = pollItem
            _quantity = Nothing
            _amount = Nothing

        End Sub

        ''' <summary>
        ''' Sets all five values at once, for when the figures are already known.
        ''' </summary>
        Public Sub New(ByVal recordType As String, ByVal recordSubType As String, ByVal pollItem As String, ByVal quantity As Decimal, ByVal amount As Decimal)

            _recordType = recordType
            _recordSubType = recordSubType
            _pollItem = pollItem
            _quantity = quantity
            _amount = amount

        End Sub

        ''' <summary>
        ''' Amount and Quantity are ignored, so two lines with the same three keys but different
        ''' figures are equal.
        ''' </summary>
        Public Overloads Function Equals(other As ReportDetail) As Boolean Implements IEquatable(Of ReportDetail).Equals

            If Not other.RecordType = _recordType Then Return False
            If Not other.RecordSubType = _recordSubType Then Return False
            If Not other.PollItem = _pollItem Then Return False

            Return True

        End Function

        ''' <summary>
        ''' Makes comparisons through Object follow the same three-key rule.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean

            ' Any other type, including Nothing, returns False.
            If Not TypeOf obj Is ReportDetail Then Return False

            ' The cast selects the typed overload above.
            Return Equals(CType(obj, ReportDetail))

        End Function

    End Class

End Namespace
