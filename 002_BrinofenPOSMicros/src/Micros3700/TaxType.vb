Namespace Global.Brinofen.BusinessObjects.LiveLink.Micros

    ''' <summary>
    ''' The first active tax rate of a MICROS 3700 tax class, from one row of Micros.GetTaxType
    ''' (columns TaxRateSeq and TaxRateName). ProcessMicrosCheck names a check's tax rows by it.
    ''' </summary>
    Public Class TaxType

        Private _taxRateSeq As Long
        Private _taxRateName As String

        Public ReadOnly Property TaxRateSeq As Long
            Get
                Return _taxRateSeq
            End Get
        End Property

        Public ReadOnly Property TaxRateName As String
            Get
                Return _taxRateName
            End Get
        End Property

        Public Sub New(ByVal row As DataRow)
            _taxRateSeq = RENVATEC.Utilities.MxDataUtility.TryGetValueFromRow(Of Long)(row, "TaxRateSeq", 0)
            _taxRateName = RENVATEC.Utilities.MxDataUtility.TryGetValueFromRow(Of String)(row, "TaxRateName", String.Empty)
        End Sub

    End Class

End Namespace
