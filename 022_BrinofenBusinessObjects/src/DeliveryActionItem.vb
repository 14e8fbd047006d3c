' Wraps an existing ActionItem and stamps it as a Delivery action. It is compiled only when BRAZIL
' is not defined.
#If Not BRAZIL Then

Public Class DeliveryActionItem
    Inherits ActionItem

    Public Sub New(ByVal actionItem As ActionItem)
        MyBase.New(actionItem)
        ActionTypeID = ActionType.Delivery
    End Sub

End Class

#End If
