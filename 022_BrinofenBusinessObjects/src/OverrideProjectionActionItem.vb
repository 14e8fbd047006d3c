''' <summary>
''' Makes an existing ActionItem an override action: the base constructor receives it and
''' ActionTypeID is then set to Override. It reports an empty control type, the override processor
''' name, and "P" as icon text.
''' </summary>
Public Class OverrideProjectionActionItem
    Inherits ActionItem

#Region " Constructors "

    Public Sub New(actionItem As ActionItem)
        MyBase.New(actionItem)
        ActionTypeID = ActionType.Override

    End Sub

#End Region

#Region " Accessors "

    Public Overrides ReadOnly Property ActionItemControlType() As String
        Get
            Return String.Empty
        End Get
    End Property

    Public Overrides ReadOnly Property ActionItemProcessorType() As String
        Get
            Return "OverrideActionItemProcessor"
        End Get
    End Property

    Public Overrides ReadOnly Property Icon() As String
        Get
            Return "P"
        End Get
    End Property

#End Region

End Class
