''' <summary>
''' Holds id, type and date-window values. Each id filter starts at its type's MinValue, and setting
''' StartDate also moves EarliestDate to the same value, so a different EarliestDate must be
''' assigned after StartDate. The constructor fills every filter except ActionItemID, which stays
''' Integer.MinValue.
''' </summary>
Public Class ActionItemFilterArguments

    Public Property ActionItemID As Integer = Integer.MinValue

    Public Property EntityID As Long = Long.MinValue

    Public Property ZoneID As Integer = Integer.MinValue

    Public Property ActionTypeID As Short = Short.MinValue

    Public Property VendorID As Long = Long.MinValue

    Public Property OrderClassID As Integer = Integer.MinValue

    Public Property StartDate As DateTime
        Set(value As DateTime)
            _startDate = value
            _earliestDate = value
        End Set
        Get
            Return _startDate
        End Get
    End Property

    Private _startDate As DateTime

    ''' <summary>
    ''' Used for derived Actions. This will include all actions between EarliestDate and EndDate, allowing 
    ''' the derived instances to use this start date and offset
    ''' </summary>
    Public Property EarliestDate As DateTime
        Get
            Return _earliestDate
        End Get
        Set(value As DateTime)
            _earliestDate = value
        End Set
    End Property

    Private _earliestDate As DateTime

    Public Property EndDate As DateTime


    Public Sub New()

    End Sub

    Public Sub New(entityID As Long, zoneID As Integer, actionTypeID As Short, vendorId As Long, orderClassID As Integer, startDate As DateTime, endDate As DateTime)
        MyClass.New()
        Me.EntityID = entityID
        Me.ZoneID = zoneID
        Me.ActionTypeID = actionTypeID
        Me.VendorID = vendorId
        Me.OrderClassID = orderClassID

        ' This goes through the property, so EarliestDate also becomes startDate here.
        Me.StartDate = startDate
        Me.EndDate = endDate


    End Sub


End Class
