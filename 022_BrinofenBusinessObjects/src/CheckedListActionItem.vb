''' <summary>
''' Builds a checked-list action from an existing ActionItem, passed to the base constructor, then
''' sets ActionTypeID to ActionType.CheckedList and returns fixed control and processor type names
''' as strings.
''' </summary>
Public Class CheckedListActionItem
    Inherits ActionItem

    Sub New(ByVal actionItem As ActionItem)
        MyBase.New(actionItem)
        ActionTypeID = ActionType.CheckedList
    End Sub

    Public Overrides ReadOnly Property ActionItemControlType() As String
        Get
            Return "CheckedListActionItemControl"
        End Get
    End Property
    Public Overrides ReadOnly Property ActionItemProcessorType() As String
        Get
            Return "CheckedListActionItemProcessor"
        End Get
    End Property

End Class
