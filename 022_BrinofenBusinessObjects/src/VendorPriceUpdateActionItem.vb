''' <summary>
''' This class is responsible for the Action Registration definitions
''' </summary>
Public Class VendorPriceUpdateActionItem
    Inherits ActionItem

    ''' <summary>
    ''' The base constructor copies the given item first, and then the action type is
    ''' overwritten, so any type the source item had is replaced by VendorPriceUpdate.
    ''' </summary>
    Public Sub New(ByVal actionItem As ActionItem)
        MyBase.New(actionItem)
        Me.ActionTypeID = ActionType.VendorPriceUpdate
    End Sub

    ''' <summary>
    ''' Gets the Name of the User control that is going to be displayed for action items
    ''' </summary>
    Public Overrides ReadOnly Property ActionItemControlType() As String
        Get
            ' This is plain text, so renaming the control class does not update it.
            Return "VendorPriceUpdateActionItemControl"
        End Get
    End Property

    ''' <summary>
    ''' Gets the Name of the Class responsible for processing a definitive action item
    ''' </summary>
    ''' <remarks>this class must inherit from Brinofen.BusinessObjects.ActionProcessor</remarks>
    Public Overrides ReadOnly Property ActionItemProcessorType() As String
        Get
            ' Like the control name, this string has to be kept in step with the processor
            ' class name by hand.
            Return "VendorPriceUpdateActionItemProcessor"
        End Get
    End Property

End Class
