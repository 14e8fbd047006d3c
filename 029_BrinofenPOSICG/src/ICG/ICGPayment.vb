' Holds one payment line read from a DataRow, exposing its type ID, description and amount as
' read-only values set in the constructor.
Namespace ICG
  Friend Class ICGPayment

#Region "Member Variables"
    Private _typeID As Int32
    Private _description As String
    Private _modificationTime As Date
    Private _amount As Decimal
#End Region

#Region "Public Properties"
    Public ReadOnly Property TypeID As Int32
      Get
        Return _typeID
      End Get
    End Property
    Public ReadOnly Property Description As String
      Get
        Return _description
      End Get
    End Property
    Public ReadOnly Property Amount As Decimal
      Get
        Return _amount
      End Get
    End Property
#End Region

#Region "Constructors"
    Public Sub New(ByVal row As DataRow)
      ' A null row is accepted silently and leaves every field at its default, including Nothing
      ' for the description.
      If Not row Is Nothing Then
        _typeID = RENVATEC.Utilities.MxDataUtility.IntegerValue(row("typeID"), 0)
        _description = RENVATEC.Utilities.MxDataUtility.StringValue(row("description"), String.Empty)
        ' Date.MinValue is the fallback passed for modificationTime, just as zero is for the
        ' numeric fields.
        _modificationTime = RENVATEC.Utilities.MxDataUtility.DateTimeValue(row("modificationTime"), Date.MinValue)
        _amount = RENVATEC.Utilities.MxDataUtility.DecimalValue(row("amount"), Decimal.Zero)
      End If
    End Sub
#End Region

  End Class

End Namespace
