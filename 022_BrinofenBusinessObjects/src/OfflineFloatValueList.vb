Imports System

Imports System.Collections.Generic
Imports System.Data
Imports RENVATEC.Utilities

'--------------------------------------------------------------------------------
'    class OfflineFloatValueList
'--------------------------------------------------------------------------------
<Serializable()> _
Public Class OfflineFloatValueList
    Inherits List(Of OfflineFloatValue)

    '--------------------------------------------------------------------------------
    '   public sub New()
    '--------------------------------------------------------------------------------
    Public Sub New()
        MyBase.New()
    End Sub

    '--------------------------------------------------------------------------------
    '   public sub New(ByVal reader as IDataReader)
    '--------------------------------------------------------------------------------
    Public Sub New(ByVal reader As IDataReader)

        'add all records into the list
        Do While reader.Read()
            ' Needs an OfflineFloatValue constructor taking a reader and a Boolean. False
            ' leaves the reader open for the next row.
            Add(New OfflineFloatValue(reader, False))
        Loop

        'close the reader
        If (Not reader.IsClosed) Then
            ' Runs only after the last row. An empty result yields an empty list and a closed
            ' reader.
            reader.Close()
        End If
    End Sub ' end sub new

    '--------------------------------------------------------------------------------
    '    public ToBusinessObjectList() As List(Of MxBusinessObject)
    '--------------------------------------------------------------------------------
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        ' Holds the same instances, not copies.
        Return New List(Of MxBusinessObject)(ToArray())
    End Function ' end function ToBusinessObjectList

End Class ' end OfflineFloatValueList
