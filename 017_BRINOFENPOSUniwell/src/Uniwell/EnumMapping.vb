' An attribute that tags enum members with record type, sub type and poll item text, an enabled
' flag and a value kind. The shared helpers take an enum value, find its member by reflection, and
' read this attribute back.
Namespace Uniwell

    ''' <summary>
    ''' Any target is allowed, but the helpers only look for the attribute on enum fields.
    ''' </summary>
    <AttributeUsage(AttributeTargets.All)>
    Public Class EnumMapping
        Inherits Attribute

#Region " Attributes "
        Private _recordType As String
        Private _recordSubType As String
        Private _pollItem As String
        Private _enabled As Boolean
        Private _valueType As ValueType
#End Region

#Region " Constructors "
        ''' <summary>
        ''' When no value kind is given, valueType is Both.
        ''' </summary>
        Public Sub New(recordType As String,
                       recordSubType As String,
                       pollItem As String,
                       enabled As Boolean,
                       Optional valueType As ValueType = ValueType.Both)

            Me._recordType = recordType
            Me._recordSubType = recordSubType
            Me._pollItem = pollItem
            Me._enabled = enabled
            Me._valueType = valueType
        End Sub
#End Region

#Region " Properties "
        Public ReadOnly Property RecordType() As String
            Get
                Return _recordType
            End Get
        End Property

        Public ReadOnly Property RecordSubType() As String
            Get
                Return _recordSubType
            End Get
        End Property

        Public ReadOnly Property PollItem() As String
            Get
                Return _pollItem
            End Get
        End Property

        Public ReadOnly Property Enabled() As Boolean
            Get
                Return _enabled
            End Get
        End Property

        Public ReadOnly Property Type() As ValueType
            Get
                Return _valueType
            End Get
        End Property
#End Region

#Region " Functions "
        Public Shared Function GetRecordType(Of T)(ByVal type As T) As String
            Dim mapping As EnumMapping = EnumMapping.GetMapping(type)
            ' A member without a mapping gives an empty string; the sub type and poll item helpers
            ' behave the same way.
            If mapping Is Nothing Then Return [String].Empty

            Return mapping.RecordType
        End Function

        Public Shared Function GetRecordSubType(Of T)(ByVal type As T) As String
            Dim mapping As EnumMapping = EnumMapping.GetMapping(type)
            If mapping Is Nothing Then Return [String].Empty

            Return mapping.RecordSubType
        End Function

        Public Shared Function GetPollItem(Of T)(ByVal type As T) As String
            Dim mapping As EnumMapping = EnumMapping.GetMapping(type)
            If mapping Is Nothing Then Return [String].Empty

            Return mapping.PollItem
        End Function

        Public Shared Function GetEnabled(Of T)(ByVal type As T) As Boolean
            Dim mapping As EnumMapping = EnumMapping.GetMapping(type)
            ' Returning Nothing from a Boolean function gives False, so an unmapped member reads
            ' as disabled.
            If mapping Is Nothing Then Return Nothing

            Return mapping.Enabled
        End Function

        Public Shared Function GetMapping(Of T)(ByVal type As T) As EnumMapping
            ' Looks up the field named by the value's ToString, so only defined members resolve;
            ' an undefined number gives a digit string, no field is found, and the result is
            ' Nothing.
            Dim fieldInfo As Reflection.FieldInfo = GetType(T).GetField(type.ToString())
            If Not fieldInfo Is Nothing Then
                Dim attributes As Object() = fieldInfo.GetCustomAttributes(GetType(EnumMapping), True)
                If Not attributes Is Nothing AndAlso attributes.Length > 0 Then
                    ' When more than one EnumMapping is found, only the first is used.
                    Return attributes(0)
                End If
            End If
            Return Nothing
        End Function
#End Region

#Region " Enums "
        ''' <summary>
        ''' Inside this class, ValueType means this enum, not System.ValueType.
        ''' </summary>
        Public Enum ValueType As Integer
            Quantity = 0
            Amount = 1
            Both = 2
        End Enum
#End Region

    End Class

End Namespace
