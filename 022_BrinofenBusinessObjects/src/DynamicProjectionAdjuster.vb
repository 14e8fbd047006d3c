''' <summary>
''' Turns projected and actual sales into a multiplier for the projection. The multiplier is
''' scaled by a weight that grows by GrowthRate after each adjusting call and resets to 0 on a
''' decrease whose variance falls within ResetMin..ResetMax.
''' </summary>
Public Class DynamicProjectionAdjuster

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="growthRate">The rate that determines how much the adjustment weight changes per adjustment</param>
    ''' <param name="resetMin">The minimum variance percentage at which the adjustment weight is reset</param>
    ''' <param name="resetMax">The maximum variance percentage at which the adjustment weight is reset</param>
    ''' <remarks>
    ''' Reset min/max is the range at which decreasing variances reset the adjustment weight
    ''' </remarks>
    Public Sub New(ByVal growthRate As Single, ByVal resetMin As Integer, ByVal resetMax As Integer)
        _growthRate = growthRate
        _resetMin = resetMin
        _resetMax = resetMax
    End Sub

    ''' <summary>
    ''' GrowthRate stays at 0.15, and ResetMin and ResetMax stay at 0, which disables weight
    ''' resets.
    ''' </summary>
    Public Sub New(ByVal trendIntervals As Integer)
        Me.Trend.Capacity = trendIntervals
    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="trendIntervals">The number of actual vs. projected quantities to use when determining trend.</param>
    ''' <param name="capped">Whether or not the adjustment weight is capped at 1</param>
    ''' <param name="growthRate">The rate that determines how much the adjustment weight changes per adjustment</param>
    ''' <param name="resetMin">The minimum variance percentage at which the adjustment weight is reset</param>
    ''' <param name="resetMax">The maximum variance percentage at which the adjustment weight is reset</param>
    ''' <remarks>
    '''   resetMin and resetMax represents the range at which the variance will reset the adjustment weight rather than increment it
    ''' </remarks>
    Public Sub New(ByVal trendIntervals As Integer, ByVal capped As Boolean, ByVal growthRate As Single, ByVal resetMin As Integer, ByVal resetMax As Integer)
        Me.Trend.Capacity = trendIntervals
        Me.Capped = capped
        Me.GrowthRate = growthRate
        _resetMin = resetMin
        _resetMax = resetMax
    End Sub

    Private _resetMax As Integer
    Public Property ResetMax() As Integer
        Get
            Return _resetMax
        End Get
        Set(ByVal value As Integer)
            _resetMax = value
        End Set
    End Property

    Private _resetMin As Integer
    Public Property ResetMin() As Integer
        Get
            Return _resetMin
        End Get
        Set(ByVal value As Integer)
            _resetMin = value
        End Set
    End Property

    Private _growthRate As Single = .15
    Public Property GrowthRate() As Single
        Get
            Return _growthRate
        End Get
        Set(ByVal value As Single)
            _growthRate = value
        End Set
    End Property

    ''' <summary>
    ''' Resets the trend and adjustment weight
    ''' </summary>
    Public Sub Reset()
        ' LastAdjustment is not cleared.
        Me.Trend.Reset()
        Me.AdjustmentWeight = 0
    End Sub

    Private _adjustmentWeight As Double = 0
    ''' <summary>
    ''' The weight applied to the variance when calculating an adjustment
    ''' </summary>
    Public Property AdjustmentWeight() As Double
        Get
            Return Me._adjustmentWeight
        End Get
        Set(ByVal value As Double)
            Me._adjustmentWeight = value
        End Set
    End Property

    Private _trend As TrendHistory
    ''' <summary>
    ''' Holds the trend history
    ''' </summary>
    Private ReadOnly Property Trend() As TrendHistory
        Get
            If _trend Is Nothing Then
                _trend = New TrendHistory()
            End If
            Return _trend
        End Get
    End Property

    Private _lastAdjustment As Double = 0
    ''' <summary>
    ''' The last adjustment calculated
    ''' </summary>
    Public Property LastAdjustment() As Double
        Get
            Return Me._lastAdjustment
        End Get
        Private Set(ByVal value As Double)
            Me._lastAdjustment = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the Lag Length by using the Trend Inteval
    ''' </summary>
    Public Property Lag() As Integer
        Get
            Return Me.Trend.Capacity
        End Get
        Set(ByVal value As Integer)
            ' Items keeps the capacity it had when it was first created. The new value still
            ' changes the point at which Add treats the history as full.
            Me.Trend.Capacity = value
        End Set
    End Property

    Public Property Capped() As Boolean
        Get
            Return Me._capped
        End Get
        Set(ByVal value As Boolean)
            Me._capped = value
        End Set
    End Property

    ''' <summary>
    ''' Calculates the adjustment from the variance between projected and actual sold, weighted by the AdjustmentWeight.
    '''     Returns 1 when there is nothing to adjust. The adjustment is never below 0.1.
    ''' </summary>
    ''' <param name="projectedSold">projected Sold.</param>
    ''' <param name="actualSold">actual sold.</param>
    Public Function CalculateAdjustment(ByVal projectedSold As Double, ByVal actualSold As Double) As Double
        ' When both values are zero, returns 1, the neutral multiplier. The weight and
        ' LastAdjustment are left as they were.
        If projectedSold + actualSold = 0 Then Return 1

        Dim max As Double = Math.Max(actualSold, projectedSold)
        Dim min As Double = Math.Min(actualSold, projectedSold)

        ' Gives +1 when actual is above projected, -1 when below, and 0 when equal.
        Dim factor As Integer = Math.Sign(actualSold - projectedSold)
        Dim trendAdjustment As Double = 1
        ' max - min represents how much the adjustment has to be adjusted ie the magnitude. Divide this value by max represents the percentage of max it equals and
        ' adjusted by Either a positive or Negative factor will determine if the value increases or decreases the projection
        If Not Me.ShouldAdjust(max, min) Then Return trendAdjustment

        ' Uses the weight from before this call's update. For projected 100, actual 50 and
        ' weight 0.5, the result is 1 + (50 / 100 × -1 × 0.5) = 0.75. The first adjusting call
        ' after a reset returns exactly 1, because the weight is 0.
        trendAdjustment = 1 + ((max - min) / max * factor * Me.AdjustmentWeight)
        ' Floors the multiplier at 0.1. For example, projected 100, actual 0 and weight 1
        ' gives 1 - 1 = 0, which becomes 0.1.
        If trendAdjustment < 0.1 Then trendAdjustment = 0.1

        ' The variance is a percentage of the larger value: 50 / 100 × 100 = 50.
        Me.ReCalulateWeight((max - min) / max * 100, factor)
        ' Set only on adjusting calls. Both early returns leave the previous value in place.
        Me.LastAdjustment = trendAdjustment
        Return trendAdjustment
    End Function

    Private Function ShouldAdjust(ByVal max As Double, ByVal min As Double) As Boolean
        ' No adjustment when the smaller value is at least 70% of the larger. For example, 80
        ' against 100 gives 0.8 and the method returns 1 with the weight unchanged. A zero on
        ' either side always adjusts.
        If min / max >= 0.7 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Outside the reset range, the weight grows by GrowthRate, is capped at 1 when Capped is
    ''' set, and never falls below 0. This floor matters only if GrowthRate is negative. Inside
    ''' the range, the weight drops to 0.
    ''' </summary>
    Private Sub ReCalulateWeight(ByVal variance As Double, ByVal sign As Integer)
        If Not VarianceInRange(variance, sign) Then
            If Me.Capped Then
                Me.AdjustmentWeight = Math.Min(1, Me.AdjustmentWeight + Me.GrowthRate)
            Else
                Me.AdjustmentWeight = Me.AdjustmentWeight + Me.GrowthRate
            End If
            Me.AdjustmentWeight = Math.Max(0, Me.AdjustmentWeight)
        Else
            Me.AdjustmentWeight = 0
        End If
    End Sub

    Private Function VarianceInRange(ByVal variance As Double, ByVal sign As Integer) As Boolean
        ' A sum of zero disables resets. This covers both values at 0, and also pairs such as
        ' -5 and 5.
        If Me.ResetMin + Me.ResetMax = 0 Then Return False
        ' Only decreases reset the weight, that is, actual below projected, with the bounds
        ' inclusive. Increases never reset it.
        If (sign = -1) And (((variance >= Me.ResetMin) And (variance <= Me.ResetMax))) Then Return True
        Return False
    End Function

    Private _capped As Boolean = False

    Private Class TrendHistory

#Region " Constructors "

        Public Sub New()
        End Sub

        Public Sub New(ByVal capactity As Integer)
            _capactity = capactity
        End Sub

#End Region

        ''' <summary>
        ''' Returns the average including the new value. When the count reaches Capacity, sets
        ''' IsFull and clears the history, so the next Add starts a new window. With Capacity 3,
        ''' adding 2, 4 and 6 returns 4 and empties the list. A Capacity of 0 or less is never
        ''' reached.
        ''' </summary>
        Public Function Add(ByVal amount As Double) As Double
            Me.Items.Add(amount)

            Dim average As Double = TrendAverage()

            If Me.Items.Count = Capacity Then
                Me.IsFull = True
                Reset()
                Return average
            Else
                Me.IsFull = False
            End If

            Return average
        End Function

        Private _isFull As Boolean
        Public Property IsFull() As Boolean
            Get
                Return _isFull
            End Get
            Private Set(ByVal value As Boolean)
                _isFull = value
            End Set
        End Property

        Public Sub Reset()
            Me.Items.Clear()
        End Sub

        Public Function TrendAverage() As Double
            Dim total As Double
            For Each value As Double In Me.Items
                total += value
            Next
            ' An empty history gives 0 / 0, which is NaN. Add never calls this method while
            ' the history is empty.
            total /= Me.Items.Count
            Return total
        End Function

        Private _items As List(Of Double)
        Private ReadOnly Property Items() As List(Of Double)
            Get
                If _items Is Nothing Then
                    _items = New List(Of Double)(Capacity)
                End If
                Return _items
            End Get
        End Property

        Private _capactity As Integer
        Public Property Capacity() As Integer
            Get
                Return _capactity
            End Get
            Set(ByVal value As Integer)
                _capactity = value
            End Set
        End Property
    End Class
End Class
