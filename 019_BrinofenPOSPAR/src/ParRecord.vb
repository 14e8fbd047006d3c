''' <summary>
''' Six PAR record kinds all derive from the shared SalesRecord base, and each differs only in the
''' fixed one-letter code its RecordType returns (C, F, H, I, S, T) and in which inherited fields
''' its constructor fills. Constructors copy arguments straight into base properties with no checks
''' of their own, so a record is populated at creation. Header and time records declare no
''' constructor and get only the implicit parameterless one.
''' </summary>
Public Class ParRecordControl : Inherits Brinofen.POS.Common.SalesRecord

    Public Overrides ReadOnly Property RecordType As String
        Get
            Return "C"
        End Get
    End Property

    ''' <summary>
    ''' The PollDate default #12:00:00 AM# has no date part, so it equals Date.MinValue. PollCount
    ''' and PollAmount are Single, which keeps about seven significant digits; for example,
    ''' 12345678.9 is stored as 12345679.
    ''' </summary>
    Public Sub New(ByVal RecordSubType As String, Optional ByVal PollDate As Date = #12:00:00 AM#, Optional ByVal PollCount As Single = 0, Optional ByVal PollAmount As Single = 0, Optional ByVal PluCodeId As Integer = 0, Optional ByVal PluCode As String = "", Optional ByVal SubTypeDescription As String = "", Optional ByVal ClerkID As Integer = 0, Optional ByVal ClerkName As String = "")
        ' Each assignment needs Me. because the parameter names match the inherited property
        ' names, and VB compares names without regard to case.
        Me.RecordSubType = RecordSubType
        Me.PollDate = PollDate
        Me.PollCount = PollCount
        Me.PollAmount = PollAmount
        Me.PluCodeId = PluCodeId
        Me.PluCode = PluCode
        Me.SubTypeDescription = SubTypeDescription
        Me.ClerkId = ClerkID
        Me.ClerkName = ClerkName
    End Sub

End Class
Public Class ParRecordFinancial : Inherits Brinofen.POS.Common.SalesRecord

    Public Overrides ReadOnly Property RecordType As String
        Get
            Return "F"
        End Get
    End Property

    ''' <summary>
    ''' Financial records take no PollDate, ClerkId or ClerkName, so those keep whatever the base
    ''' class starts them with.
    ''' </summary>
    Public Sub New(ByVal RecordSubType As String, Optional ByVal PollCount As Single = 0, Optional ByVal PollAmount As Single = 0, Optional ByVal PluCodeId As Integer = 0, Optional ByVal PluCode As String = "", Optional ByVal SubTypeDescription As String = "")
        Me.RecordSubType = RecordSubType
        Me.PollCount = PollCount
        Me.PollAmount = PollAmount
        Me.PluCodeId = PluCodeId
        Me.PluCode = PluCode
        Me.SubTypeDescription = SubTypeDescription
    End Sub

End Class
Public Class ParRecordHeader : Inherits Brinofen.POS.Common.SalesRecord

    Public Overrides ReadOnly Property RecordType As String
        Get
            Return "H"
        End Get
    End Property

End Class
Public Class ParRecordItem : Inherits Brinofen.POS.Common.SalesRecord

    Public Overrides ReadOnly Property RecordType As String
        Get
            Return "I"
        End Get
    End Property

    ''' <summary>
    ''' Every parameter is optional and there is no RecordSubType, so New ParRecordItem() builds a
    ''' record carrying only base defaults.
    ''' </summary>
    Public Sub New(Optional ByVal PollCount As Single = 0, Optional ByVal PollAmount As Single = 0, Optional ByVal PluCodeId As Integer = 0, Optional ByVal PluCode As String = "")
        Me.PollCount = PollCount
        Me.PollAmount = PollAmount
        Me.PluCodeId = PluCodeId
        Me.PluCode = PluCode
    End Sub

End Class
Public Class ParRecordService : Inherits Brinofen.POS.Common.SalesRecord

    Public Overrides ReadOnly Property RecordType As String
        Get
            Return "S"
        End Get
    End Property

    ''' <summary>
    ''' The signature matches ParRecordControl exactly; only the RecordType code, "S", differs.
    ''' </summary>
    Public Sub New(ByVal RecordSubType As String, Optional ByVal PollDate As Date = #12:00:00 AM#, Optional ByVal PollCount As Single = 0, Optional ByVal PollAmount As Single = 0, Optional ByVal PluCodeId As Integer = 0, Optional ByVal PluCode As String = "", Optional ByVal SubTypeDescription As String = "", Optional ByVal ClerkID As Integer = 0, Optional ByVal ClerkName As String = "")
        Me.RecordSubType = RecordSubType
        Me.PollDate = PollDate
        Me.PollCount = PollCount
        Me.PollAmount = PollAmount
        Me.PluCodeId = PluCodeId
        Me.PluCode = PluCode
        Me.SubTypeDescription = SubTypeDescription
        Me.ClerkId = ClerkID
        Me.ClerkName = ClerkName
    End Sub

End Class
Public Class ParRecordTime : Inherits Brinofen.POS.Common.SalesRecord

    Public Overrides ReadOnly Property RecordType As String
        Get
            Return "T"
        End Get
    End Property

End Class
