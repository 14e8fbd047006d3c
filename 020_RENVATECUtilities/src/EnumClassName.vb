''' <summary>
''' Assigns a class name to an Enumeration element: the text that EnumUtils.GetClassName returns
''' and EnumUtils.GetEnumFromClassName reads back.
''' </summary>
Public Class EnumClassName
    Inherits Attribute

    Private _className As String

    Public Sub New(ByVal className As String)
        _className = className
    End Sub

    Public ReadOnly Property ClassName() As String
        Get
            Return _className
        End Get
    End Property
End Class
