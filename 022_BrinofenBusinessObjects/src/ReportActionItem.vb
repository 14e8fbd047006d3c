''' <summary>
''' Wraps an existing ActionItem as a report action. The base copy constructor takes the source
''' item, then the type ID is forced to ActionType.Report. The control and processor type names are
''' fixed strings.
''' </summary>
Public Class ReportActionItem
    Inherits ActionItem

#Region "Constructors"
    Public Sub New(ByVal actionItem As ActionItem)
        MyBase.New(actionItem)

        ActionTypeID = ActionType.Report
    End Sub

#End Region

#Region "Public Properties"

    Public Overrides ReadOnly Property ActionItemControlType() As String
        Get
            Return "ReportActionItemControl"
        End Get
    End Property

    Public Overrides ReadOnly Property ActionItemProcessorType() As String
        Get
            Return "ReportActionItemProcessor"
        End Get
    End Property

#End Region

#Region "Public Shared Methods"


#End Region

#Region "Public Methods"


#End Region

#Region "Private Methods"


#End Region

End Class
