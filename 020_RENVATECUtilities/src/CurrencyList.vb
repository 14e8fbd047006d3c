' Reads typed fields out of fixed-width text records and describes enum members. A record layout
' is an enum whose members carry EnumFixedLengthField with a start index and a length. Each typed
' GetField overload passes the record and one member to the String overload, which cuts out and
' trims that span. The typed overload then converts the span, falling back to a default when it is
' blank. EnumOrderIndex is a second attribute holding one integer, and EnumWrapper pairs an enum
' value with a description, order index and grouping index, one per member, through
' CreateWrappers.
Imports System.Collections.Generic
Imports System.Globalization

Public Class EnumFixedLengthField
    Inherits Attribute
    Public Sub New(startIndex As Short, length As Short, Optional ignoreDataLength As Boolean = False)
        _startIndex = startIndex
        _length = length
        _ignoreDataLength = ignoreDataLength
    End Sub

    ''' <summary>
    ''' When True, a record too short for this field is accepted quietly: no warning is logged, and
    ''' a partial field at the end of the record is kept.
    ''' </summary>
    Private _ignoreDataLength As Boolean = False
    Private _length As Short
    Private _startIndex As Short

    ''' <summary>
    ''' Writable because the String overload of GetField shortens it to fit a short record when
    ''' IgnoreDataLength is set.
    ''' </summary>
    Public Property Length As Short
        <DebuggerStepThrough()>
        Get
            Return _length
        End Get
        <DebuggerStepThrough()>
        Set(ByVal value As Short)
            _length = value
        End Set
    End Property

    Public ReadOnly Property StartIndex As Short
        <DebuggerStepThrough()>
        Get
            Return _startIndex
        End Get
    End Property

    Public ReadOnly Property IgnoreDataLength As Boolean
        <DebuggerStepThrough()>
        Get
            Return _ignoreDataLength
        End Get
    End Property

    ''' <summary>
    ''' The numeric overloads share one path: a blank extracted span yields defaultValue, which is 0
    ''' when omitted, and any other text goes through a VB conversion that throws if it is not a
    ''' number. A span of all spaces trims to empty, so it gives the default rather than an error.
    ''' </summary>
    Public Shared Sub GetField(Of T)(ByVal data As String, ByVal enumValue As T, ByRef fieldValue As Short, Optional defaultValue As Short = Nothing)
        Dim valueData As String = String.Empty
        GetField(Of T)(data, enumValue, valueData)
        If String.IsNullOrEmpty(valueData) Then
            fieldValue = defaultValue
        Else
            fieldValue = CType(valueData, Short)
        End If
    End Sub

    Public Shared Sub GetField(Of T)(ByVal data As String, ByVal enumValue As T, ByRef fieldValue As Integer, Optional defaultValue As Integer = Nothing)
        Dim valueData As String = String.Empty
        GetField(Of T)(data, enumValue, valueData)
        If String.IsNullOrEmpty(valueData) Then
            fieldValue = defaultValue
        Else
            fieldValue = CType(valueData, Integer)
        End If
    End Sub

    Public Shared Sub GetField(Of T)(ByVal data As String, ByVal enumValue As T, ByRef fieldValue As Long, Optional defaultValue As Long = Nothing)
        Dim valueData As String = String.Empty
        GetField(Of T)(data, enumValue, valueData)
        If String.IsNullOrEmpty(valueData) Then
            fieldValue = defaultValue
        Else
            fieldValue = CType(valueData, Long)
        End If
    End Sub

    ''' <summary>
    ''' decimalPlaces places an implied decimal point: the text "12345" with decimalPlaces 2 becomes
    ''' 12345 / 10^2 = 123.45. An omitted or zero decimalPlaces leaves the parsed value unchanged.
    ''' </summary>
    Public Shared Sub GetField(Of T)(ByVal data As String, ByVal enumValue As T, ByRef fieldValue As Double, Optional decimalPlaces As Integer = Nothing, Optional defaultValue As Double = Nothing)
        Dim valueData As String = String.Empty
        GetField(Of T)(data, enumValue, valueData)
        If String.IsNullOrEmpty(valueData) Then
            fieldValue = defaultValue
        Else
            fieldValue = CType(valueData, Double)
            If decimalPlaces > 0 AndAlso fieldValue <> 0 Then
                fieldValue = fieldValue / Math.Pow(10, decimalPlaces)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works like the Double overload, but parses with Decimal.Parse, using style when it has a
    ''' value; "001250" with decimalPlaces 3 gives 1250 / 1000 = 1.25.
    ''' </summary>
    Public Shared Sub GetField(Of T)(ByVal data As String, ByVal enumValue As T, ByRef fieldValue As Decimal, style As NumberStyles?, Optional decimalPlaces As Integer = Nothing, Optional defaultValue As Decimal = Nothing)
        Dim valueData As String = String.Empty
        GetField(Of T)(data, enumValue, valueData)
        If String.IsNullOrEmpty(valueData) Then
            fieldValue = defaultValue
        Else
            If style.HasValue Then
                fieldValue = Decimal.Parse(valueData, style.Value)
            Else
                fieldValue = Decimal.Parse(valueData)
            End If
            If decimalPlaces > 0 AndAlso fieldValue <> 0 Then
                fieldValue = fieldValue / CDec(Math.Pow(10, decimalPlaces))
            End If
        End If
    End Sub

    Public Shared Sub GetField(Of T)(ByVal data As String, ByVal enumValue As T, ByRef fieldValue As Boolean, Optional defaultValue As Boolean = Nothing)

        Dim valueData As String = String.Empty
        GetField(Of T)(data, enumValue, valueData)
        If String.IsNullOrEmpty(valueData) Then
            fieldValue = defaultValue
        Else
            ' ToUpper makes the match case-insensitive, so "y" gives True; any other text, such as
            ' "T", is logged as a data error and replaced by defaultValue rather than throwing.
            Select Case valueData.ToUpper
                Case "Y", "1"
                    fieldValue = True
                Case "N", "0"
                    fieldValue = False
                Case Else
                    MxLogger.LogMessage(MxLogger.LogCategory.Polling, MxLogger.EventId.DataError, MxLogger.LogPriority.Normal, TraceEventType.Error, "EnumField : GetField(Boolean)", Nothing, "Unhandled boolean option:[{0}]. Using default value:[{1}]", valueData, defaultValue)
                    fieldValue = defaultValue
            End Select
        End If

    End Sub

    Public Shared Sub GetField(Of T)(ByVal data As String, ByVal enumValue As T, ByRef fieldValue As DateTime)
        Dim valueData As String = String.Empty
        GetField(Of T)(data, enumValue, valueData)
        If String.IsNullOrEmpty(valueData) Then
            fieldValue = Nothing
        Else
            ' A blank field above gives the default DateTime; here the VB conversion throws when
            ' the text is not a date.
            fieldValue = valueData ' implicit conversion
        End If
    End Sub

    ''' <summary>
    ''' Core extractor behind every typed overload. The member is looked up by name on T, so a value
    ''' with no named member throws MxException, and so does a member without the attribute; only
    ''' the first attribute found is used.
    ''' </summary>
    Public Shared Sub GetField(Of T)(ByVal data As String, ByVal enumValue As T, ByRef fieldValue As String)
        Dim fieldInfo As System.Reflection.FieldInfo = GetType(T).GetField(enumValue.ToString())
        If fieldInfo Is Nothing Then
            Throw New MxException($"No field information for enum:[{enumValue.ToString()}]")
        End If

        Dim atts As Object() = fieldInfo.GetCustomAttributes(GetType(EnumFixedLengthField), True)
        If atts Is Nothing OrElse atts.Length <= 0 Then
            Throw New MxException($"No attribute information for enum:[{enumValue.ToString()}]")
        End If

        Dim elf = DirectCast(atts(0), EnumFixedLengthField)
        ' The field starts at or past the end of the record, so the result is empty and typed
        ' callers use their default; the warning is skipped under IgnoreDataLength.
        If elf.StartIndex >= data.Length Then
            If Not elf.IgnoreDataLength Then
                MxLogger.LogMessage(MxLogger.LogCategory.Polling, MxLogger.EventId.DataError, MxLogger.LogPriority.Normal, TraceEventType.Warning, "EnumField : GetField", Nothing, "Data attributes for enum:[{0}] are not valid. data length={1}, startIndex={2} length={3}", enumValue.ToString(), data.Length, elf.StartIndex, elf.Length)
            End If
            fieldValue = String.Empty
            Exit Sub
        End If

        ' The field runs past the end, e.g. StartIndex 10 and Length 5 on a 12-character record.
        ' Without IgnoreDataLength this logs and returns empty; with it, Length becomes 12 - 10 =
        ' 2 and the last two characters are taken.
        If elf.StartIndex + elf.Length > data.Length Then
            If Not elf.IgnoreDataLength Then
                MxLogger.LogMessage(MxLogger.LogCategory.Polling, MxLogger.EventId.DataError, MxLogger.LogPriority.Normal, TraceEventType.Warning, "EnumField : GetField", Nothing, "Data attributes for enum:[{0}] are not valid. data length={1}, startIndex={2} length={3}", enumValue.ToString(), data.Length, elf.StartIndex, elf.Length)
                fieldValue = String.Empty
                Exit Sub
            Else
                elf.Length = CType(data.Length - elf.StartIndex, Short)
            End If
        End If

        fieldValue = data.Substring(elf.StartIndex, elf.Length) ' implicit conversion
        ' Only a Length of 0 gives an empty span here; a span of spaces passes and is trimmed
        ' afterwards.
        If String.IsNullOrEmpty(fieldValue) Then
            ' Throw by default
            Throw New MxException($"Empty value returned from data for enum:[{enumValue.ToString()}]")
        End If
        fieldValue = fieldValue.Trim()
    End Sub


End Class


Public Class EnumOrderIndex
    Inherits Attribute

    Public Sub New(ByVal orderIndex As Integer)
        _orderIndex = orderIndex
    End Sub

    Private _orderIndex As Integer

    Public ReadOnly Property OrderIndex() As Integer
        Get
            Return _orderIndex
        End Get
    End Property
End Class


Public Class EnumWrapper(Of T As Structure)
#Region " Properties "

    Private _enumValue As T
    Private _description As String
    Private _orderIndex As Integer
    Private _groupingIndex As Integer


    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = value
        End Set
    End Property

    ''' <summary>
    ''' Goes through Convert.ChangeType, so an underlying value outside the Int32 range throws
    ''' OverflowException.
    ''' </summary>
    Public ReadOnly Property IntValue() As Integer
        Get
            Return CType(System.Convert.ChangeType(_enumValue, TypeCode.Int32), Integer)
        End Get
    End Property

    Public Property Value() As T
        Get
            Return _enumValue
        End Get
        Set(ByVal value As T)
            _enumValue = value
        End Set
    End Property

    Public Property OrderIndex() As Integer
        Get
            Return _orderIndex
        End Get
        Set(ByVal value As Integer)
            _orderIndex = value
        End Set
    End Property

    Public Property GroupingIndex() As Integer
        Get
            Return _groupingIndex
        End Get
        Set(ByVal value As Integer)
            _groupingIndex = value
        End Set
    End Property
#End Region

#Region " Constructors "

    Public Sub New()
    End Sub

    Public Sub New(ByVal value As T, ByVal description As String)
        Me.Value = value
        Me.Description = description
    End Sub

    Public Sub New(ByVal value As T, ByVal description As String, orderIndex As Integer)
        Me.Value = value
        Me.Description = description
        Me.OrderIndex = orderIndex
    End Sub


    Public Sub New(ByVal value As T, ByVal description As String, orderIndex As Integer, groupingIndex As Integer)
        Me.Value = value
        Me.Description = description
        Me.OrderIndex = orderIndex
        Me.GroupingIndex = groupingIndex
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Builds a sorted collection of enum wrappers.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateWrappers() As List(Of EnumWrapper(Of T))
        ' Builds one wrapper per enum name, in the order Enum.GetValues lists them; the
        ' description, order index and grouping index each come from the matching EnumUtils(Of T)
        ' lookup.
        Dim list As New List(Of EnumWrapper(Of T))

        ' Create a new instance of T
        Dim instance As T = Activator.CreateInstance(Of T)()

        ' Loop through all values of T
        For i As Integer = 0 To System.Enum.GetNames(instance.GetType).Length - 1

            ' Get the values as an array
            Dim arrTypes As Array = System.Enum.GetValues(GetType(T))

            ' Get the description for each of the values
            Dim desc As String = EnumUtils(Of T).GetDescription(arrTypes.GetValue(i))
            Dim orderIndex As Integer = EnumUtils(Of T).GetOrderIndex(arrTypes.GetValue(i))
            Dim groupIndex As Integer = EnumUtils(Of T).GetGroupingIndex(arrTypes.GetValue(i))
            list.Add(New EnumWrapper(Of T)(arrTypes.GetValue(i), desc, orderIndex, groupIndex))
        Next

        Return list
    End Function

#End Region

End Class
