''' <summary>
''' Wraps an existing ActionItem as an order action by passing it to the base constructor and then
''' setting ActionTypeID to Order. It names its control, processor and filter control types as
''' strings, derives Delivery items, and uses OrderRequiredOffset as the offset for them.
''' </summary>
Public Class OrderActionItem
    Inherits ActionItem

#Region " Constructors "

    Public Sub New(actionItem As ActionItem)
        MyBase.New(actionItem)
        ActionTypeID = ActionType.Order
    End Sub

#End Region

#Region " Accessors "

    Public Overrides ReadOnly Property ActionItemControlType() As String
        Get
            Return "OrderActionItemControl"
        End Get
    End Property

    Public Overrides ReadOnly Property ActionItemProcessorType() As String
        Get
            Return "OrderActionItemProcessor"
        End Get
    End Property

    Public Overrides ReadOnly Property ActionItemFilterControlType() As String
        Get
            Return "OrderActionItemFilterControl"
        End Get
    End Property

    Public Overrides ReadOnly Property TypeToDerive() As ActionItem.ActionType
        Get
            Return ActionType.Delivery
        End Get
    End Property

    Public Overrides ReadOnly Property DerivedItemOffset() As Integer
        Get
            Return OrderRequiredOffset
        End Get
    End Property

#End Region
End Class
