Imports System.Reflection

''' <summary>
''' Reads the attributes placed on the members of the enum T: EnumClassName, EnumDescription and
''' EnumOrderIndex. A value that is no named member of T, or a member without the attribute, gives
''' the member's own text (or the fallback named below).
''' </summary>
Public Class EnumUtils(Of T)

    Public Shared Function GetClassName(ByVal value As T) As String
        Dim att As EnumClassName = GetAttribute(Of EnumClassName)(value)
        Return If(att Is Nothing, value.ToString(), att.ClassName)
    End Function

    Public Shared Function GetDescription(ByVal value As T) As String
        Dim att As EnumDescription = GetAttribute(Of EnumDescription)(value)
        Return If(att Is Nothing, value.ToString(), att.Description)
    End Function

    ''' <summary>
    ''' Empty when the member has no EnumDescription or was given only a description.
    ''' </summary>
    Public Shared Function GetExtendedDescription(ByVal value As T) As String
        Dim att As EnumDescription = GetAttribute(Of EnumDescription)(value)
        Return If(att Is Nothing OrElse att.ExtendedDescription Is Nothing, String.Empty, att.ExtendedDescription)
    End Function

    ''' <summary>
    ''' 0 when the member has no EnumOrderIndex.
    ''' </summary>
    Public Shared Function GetOrderIndex(ByVal value As T) As Integer
        Dim att As EnumOrderIndex = GetAttribute(Of EnumOrderIndex)(value)
        Return If(att Is Nothing, 0, att.OrderIndex)
    End Function

    ''' <summary>
    ''' No attribute assigns enum members to groups, so every member is in group 0.
    ''' </summary>
    Public Shared Function GetGroupingIndex(ByVal value As T) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Parses a member name or a number, as Enum.Parse does; text that is neither throws
    ''' ArgumentException.
    ''' </summary>
    Public Shared Function GetEnumFromString(ByVal value As String, ByVal ignoreCase As Boolean) As T
        Return CType([Enum].Parse(GetType(T), value, ignoreCase), T)
    End Function

    ''' <summary>
    ''' The first member, in declaration order, whose EnumClassName equals className. Throws
    ''' ArgumentException when no member carries it.
    ''' </summary>
    Public Shared Function GetEnumFromClassName(ByVal className As String, ByVal ignoreCase As Boolean) As T
        For Each field As FieldInfo In GetType(T).GetFields(BindingFlags.Public Or BindingFlags.Static)
            Dim att = DirectCast(Attribute.GetCustomAttribute(field, GetType(EnumClassName)), EnumClassName)
            If att IsNot Nothing AndAlso String.Compare(att.ClassName, className, ignoreCase) = 0 Then
                Return CType(field.GetValue(Nothing), T)
            End If
        Next
        Throw New ArgumentException(String.Format("No member of {0} has the class name '{1}'.", GetType(T).Name, className), NameOf(className))
    End Function

    Private Shared Function GetAttribute(Of TAttribute As Attribute)(ByVal value As T) As TAttribute
        Dim field As FieldInfo = GetType(T).GetField(value.ToString(), BindingFlags.Public Or BindingFlags.Static)
        If field Is Nothing Then
            Return Nothing
        End If
        Return DirectCast(Attribute.GetCustomAttribute(field, GetType(TAttribute)), TAttribute)
    End Function

End Class
