' Makes an existing ActionItem a pay-cycle action by passing it to the base constructor and
' setting ActionTypeID to PayCycle; it names a processor type but returns Nothing as control type.
Imports Brinofen.Common

Public Class PayCycleActionItem
    Inherits ActionItem

#Region " Constructors "

    Public Sub New(actionItem As ActionItem)
        MyBase.New(actionItem)
        ActionTypeID = ActionType.PayCycle
    End Sub

#End Region

#Region " Accessors "

    Public Overrides ReadOnly Property ActionItemControlType() As String
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property ActionItemProcessorType() As String
        Get
            Return "PayCycleActionItemProcessor"
        End Get
    End Property


#End Region

End Class
