Imports RENVATEC.Utilities

Namespace Labour
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Define the method with which Shift Tipcredit is calculated
    ''' </summary>
    ''' <remarks>
    ''' Note:  to preserve existing values, do not change the ordering.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    <System.Serializable()> Public Enum TipCreditUnit
        ''' <summary>
        ''' Amount is 0 and the default; reordering would swap Amount and Percent in values already
        ''' serialized.
        ''' </summary>
        <EnumDescription("Amount")> Amount
        <EnumDescription("Percent")> Percent
    End Enum
End Namespace
