''' <summary>
''' Defines contracts for point-of-sale orders and records, each keyed by a Long with a Decimal
''' total, able to add itself and comparable against a Date, plus an update that fetches, then
''' applies changes and flags a rebuild.
''' </summary>
Public Interface IiPOSOrder
    Inherits IComparable(Of Date) 'Note: NOT a string!

    ReadOnly Property OrderKey() As Long
    ReadOnly Property TotalSales() As Decimal

    Function Add() As Boolean

End Interface

Public Interface IiPOSRec
    ReadOnly Property Key() As Long
    ReadOnly Property [Date]() As Date
    ReadOnly Property Total() As Decimal
    ''' <summary>
    ''' Takes a Date rather than another record, like the IComparable(Of Date) that IiPOSOrder
    ''' inherits.
    ''' </summary>
    Overloads Function CompareTo(ByVal queryDate As Date) As Integer
    Overloads Function Equals(ByVal other As IiPOSRec) As Boolean
    Function Add() As Boolean
End Interface

''' <summary>
''' ProcessUpdate calls GetUpdate, then ApplyUpdate, then reads RunRebuild.
''' </summary>
Public Interface IiPOSUpdate
    ReadOnly Property RunRebuild() As Boolean

#Region "Functions"
    Function GetUpdate(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityId As Integer) As Boolean
    Function ApplyUpdate() As Boolean
#End Region

End Interface
