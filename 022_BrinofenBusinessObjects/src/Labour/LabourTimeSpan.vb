Imports System.Xml.Serialization

Namespace Labour

    ''' <summary>
    ''' A period of paid time (a worked shift, an absence, a rostered shift) whose hours are
    ''' handed out to pay categories by <see cref="LabourPay.AddHours"/>.
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class LabourTimeSpan
        Inherits MxBusinessObject

        Private _payRange As DateRange
        Private _netPayHours As Double
        Private _hoursAllocated As Double
        Private _payAllocations As New PayAllocationCollection
        Private _validationErrors As New MxEventList

        <XmlIgnore()> _
        Public Overridable Property PayRange() As DateRange
            Get
                Return _payRange
            End Get
            Set(ByVal value As DateRange)
                _payRange = value
            End Set
        End Property

        ''' <summary>
        ''' The hours this span pays, net of unpaid breaks.
        ''' </summary>
        Public Property NetPayHours() As Double
            Get
                Return _netPayHours
            End Get
            Set(ByVal value As Double)
                _netPayHours = value
            End Set
        End Property

        ''' <summary>
        ''' The hours of this span already handed to pay categories.
        ''' </summary>
        <XmlIgnore()> _
        Public Property HoursAllocated() As Double
            Get
                Return _hoursAllocated
            End Get
            Set(ByVal value As Double)
                _hoursAllocated = value
            End Set
        End Property

        ''' <summary>
        ''' True once the allocated hours reach the net pay hours, compared to five decimals as
        ''' AddHours compares them.
        ''' </summary>
        <XmlIgnore()> _
        Public ReadOnly Property AllAllocated() As Boolean
            Get
                Return Math.Round(_hoursAllocated, 5) >= Math.Round(_netPayHours, 5)
            End Get
        End Property

        ''' <summary>
        ''' The allocations this span contributed to, one per category key.
        ''' </summary>
        <XmlIgnore()> _
        Public ReadOnly Property PayAllocations() As PayAllocationCollection
            Get
                Return _payAllocations
            End Get
        End Property

        <XmlIgnore()> _
        Public ReadOnly Property ValidationErrors() As MxEventList
            Get
                Return _validationErrors
            End Get
        End Property

        <XmlIgnore()> _
        Public Overridable ReadOnly Property IsValid() As Boolean
            Get
                Return _validationErrors.Count = 0
            End Get
        End Property

    End Class

End Namespace
