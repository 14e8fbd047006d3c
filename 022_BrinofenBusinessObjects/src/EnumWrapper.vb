' Pairs an enum value with a display description and builds one wrapper for each enum member,
' taking descriptions from EnumUtils. Value and IntValue share the one stored field, so IntValue
' follows whatever Value was last set to.
Imports RENVATEC.Utilities

Public Class EnumWrapper(Of T As Structure)

    Private _enumValue As T
    Private _description As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal value As T, ByVal description As String)
        Me.Value = value
        Me.Description = description
    End Sub

    Public Property Description As String
        Get
            Return _description
        End Get
        Set(value As String)
            _description = value
        End Set
    End Property

    Public ReadOnly Property IntValue As Integer
        Get
            ' Converts through IConvertible, so an underlying value outside the Int32 range throws
            ' instead of truncating.
            Return CInt(Convert.ChangeType(_enumValue, TypeCode.Int32))
        End Get
    End Property

    Public Property Value As T
        Get
            Return _enumValue
        End Get
        Set(value As T)
            _enumValue = value
        End Set
    End Property

    Public Shared Function CreateWrappers() As List(Of EnumWrapper(Of T))
        Dim wrappers = New List(Of EnumWrapper(Of T))()
        ' A default T is created only to get its runtime type for GetNames, which gives the loop
        ' its upper bound.
        Dim inst As T = Activator.CreateInstance(Of T)()
        For i As Integer = 0 To [Enum].GetNames(inst.GetType()).Length - 1
            ' GetValues returns members in the same order and count as GetNames, so
            ' list.GetValue(i) lines up with the i-th name.
            Dim list As Array = [Enum].GetValues(GetType(T))
            Dim description As String = EnumUtils(Of T).GetDescription(list.GetValue(i))
            Dim wrapper = New EnumWrapper(Of T)(list.GetValue(i), description)
            wrappers.Add(wrapper)
        Next
        Return wrappers
    End Function

End Class
