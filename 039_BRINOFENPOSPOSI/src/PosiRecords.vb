' Header and item sales records for the POS import; each fixes RecordType as "H" or "I" and passes
' an optional EntityId to the base.
Imports Brinofen.POS.Common
Public Class PosiRecordHeader : Inherits SalesRecord
    ''' <summary>
    ''' EntityId defaults to 0; the importer sets it after construction.
    ''' </summary>
    Public Sub New(Optional EntityId As Long = 0)
        MyBase.EntityId = EntityId
    End Sub
    Public Overrides ReadOnly Property RecordType As String
        Get
            Return "H"
        End Get
    End Property
End Class
Public Class PosiRecordItem : Inherits SalesRecord
    Public Sub New(Optional EntityId As Long = 0)
        MyBase.EntityId = EntityId
    End Sub
    Public Overrides ReadOnly Property RecordType As String
        Get
            Return "I"
        End Get
    End Property
End Class
