' Read-only pair of sequence number and transaction sequence with value equality, so two instances
' holding the same pair are equal and hash alike, for example as a dictionary key.
Namespace Micros3700

    Public Class CompositeKey
        Public ReadOnly Property SequenceNo As Integer
        Public ReadOnly Property TransactionSeq As Integer

        Public Sub New(sequenceNo As Integer, transactionSeq As Integer)
            _sequenceNo = sequenceNo
            _transactionSeq = transactionSeq
        End Sub

        Public Overrides Function GetHashCode() As Integer
            ' XOR makes (3, 5) and (5, 3) hash alike; Equals below still tells them apart.
            Return _sequenceNo.GetHashCode() Xor _transactionSeq.GetHashCode()
        End Function

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim rightCK As CompositeKey = TryCast(obj, CompositeKey)
            Return If(rightCK IsNot Nothing, _sequenceNo = rightCK._sequenceNo AndAlso _transactionSeq = rightCK._transactionSeq, False)
        End Function
    End Class

End Namespace
