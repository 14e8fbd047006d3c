' Holds one timed action on an item, typed by the DROP, RACK OUT, WASTE or DEFAULT code, with a
' planned time and quantity plus an optional actual time and adjusted quantity; Double.MinValue,
' Int32/Int64.MinValue and MxConstants.DATETIME_NULL mark fields that hold no value. The resolved
' values, where ActualTime wins over ActionTime and AdjustedQuantity over Quantity, feed the pan
' counts, rack-out and expiry times, totals and ordering. Every setter clears the cached Items map
' and raises PropertyChanged, plus any dependent names, only when the value really changes.
' DmpcActionCollection keys actions by ActionID, relays item changes as ListChanged once
' EnableBindingList is called, and filters, sums and sorts them by resolved time.
Imports Brinofen.Common

<Serializable()> _
Public Class DmpcAction
	Inherits MxBusinessObject
    Implements IComparable(Of DmpcAction)

#Region "Constants"
    ''' <summary>
    ''' Action codes matched against the Action property throughout; a code other than DROP, RACK
    ''' OUT or WASTE, such as DEFAULT, fails every CanChangeQuantity check and makes RackOutTime
    ''' return the default DateTime.
    ''' </summary>
    Public Const ActionDrop As String = "DROP"
    Public Const ActionRackOut As String = "RACK OUT"
    Public Const ActionWaste As String = "WASTE"
    Public Const ActionUnspecified As String = "DEFAULT"
#End Region


#Region "Private Fields"

    Private _actionID As Int64
    Private _itemID As Integer
    Private _action As String
    Private _actionTime As DateTime
    Private _cookTime As Double
    Private _quantity As Double
    ''' <summary>
    ''' Holds Double.MinValue when no adjustment has been made; UserQuantity, ResolveQuantity and
    ''' RackoutWaste all test for that value.
    ''' </summary>
    Private _adjustedQuantity As Double
    Private _cookerCapacity As Double
    Private _complete As Boolean
    Private _cookerID As Integer
    ''' <summary>
    ''' Equals DATETIME_NULL until an actual time is recorded, and ResolveTime falls back to
    ''' _actionTime while it does.
    ''' </summary>
    Private _actualTime As DateTime
    ''' <summary>
    ''' Snapshot of the fields for Items, built on demand; every setter sets it to Nothing so the
    ''' next read rebuilds it from current values.
    ''' </summary>
    Private _items As System.Collections.Generic.Dictionary(Of String, Object)

#End Region

#Region "New Action Methods"
    ''' <summary>
    ''' ActionID, cook time, cooker and capacity take their MinValue markers, no adjustment is set
    ''' and no actual time is recorded, so ResolveTime and ResolveQuantity return the given
    ''' actionTime and quantity.
    ''' </summary>
    Public Shared Function NewAction(itemId As Integer, action As String, actionTime As DateTime, quantity As Double) As DmpcAction
        Return New DmpcAction(actionID:=System.Int64.MinValue, _
                              itemID:=itemId, _
                              action:=action, _
                              actionTime:=actionTime, _
                              cookTime:=System.Double.MinValue, _
                              quantity:=quantity, _
                              adjustedQuantity:=System.Double.MinValue, _
                              cookerCapacity:=System.Double.MinValue, _
                              complete:=False, _
                              cookerID:=System.Int32.MinValue, _
                              actualTime:=RENVATEC.Utilities.MxConstants.DATETIME_NULL)

    End Function

    ''' <summary>
    ''' Count taken off a rack-out by an adjustment, zero unless the action is RACK OUT and
    ''' AdjustedQuantity is set; e.g. Quantity 12 and AdjustedQuantity 8 give 4. CInt rounds half to
    ''' even, so 12 - 8.5 also gives 4. The attribute names the two properties it is computed from.
    ''' </summary>
    <Domain.DependsOnAttribute("AdjustedQuantity", "Quantity")> _
    Public ReadOnly Property RackoutWaste As Integer
        Get
            If Me.AdjustedQuantity <> System.Double.MinValue And Me.Action = ActionRackOut Then
                Return CInt(Me.Quantity - Me.AdjustedQuantity)
            Else
                Return 0
            End If

        End Get
    End Property

    ''' <summary>
    ''' Builds a DROP on the given cooker with its capacity and wraps it in a DropAction. CookTime
    ''' stays at Double.MinValue, so it must be set before RackOutTime or ExpiryTime, whose
    ''' AddMinutes would otherwise go out of range.
    ''' </summary>
    Public Shared Function NewDrop(itemId As Integer, quantity As Double, dropTime As DateTime, cookerId As Integer, capacity As Double) As DropAction
        Dim action As DmpcAction = New DmpcAction(actionID:=System.Int64.MinValue, _
                              itemID:=itemId, _
                              action:=ActionDrop, _
                              actionTime:=dropTime, _
                              cookTime:=System.Double.MinValue, _
                              quantity:=quantity, _
                              adjustedQuantity:=Double.MinValue, _
                              cookerCapacity:=capacity, _
                              complete:=False, _
                              cookerID:=cookerId, _
                              actualTime:=RENVATEC.Utilities.MxConstants.DATETIME_NULL)
        Return New DropAction(action)

    End Function

#End Region

#Region "Simple Read-Only Properties"

    ''' <summary>
    ''' Applies proposedQuantity only when CanChangeQuantity allows it; going back to the planned
    ''' Quantity resets AdjustedQuantity to Double.MinValue, so UserQuantity becomes Nothing instead
    ''' of holding a copy of Quantity. A rejected proposal leaves the action unchanged and returns
    ''' False.
    ''' </summary>
    Public Function TryChangeQuantity(ByVal proposedQuantity As Integer, cookerDetail As ProjectionCookerTime) As Boolean
        Dim changeSuccessful As Boolean = False

        If CanChangeQuantity(proposedQuantity, cookerDetail) Then
            If proposedQuantity = Quantity Then
                AdjustedQuantity = Double.MinValue
            Else
                AdjustedQuantity = proposedQuantity
            End If
            changeSuccessful = True
        End If

        Return changeSuccessful
    End Function

    ''' <summary>
    ''' For RACK OUT, besides CanChangeQuantity, the change from Quantity must be whole pans of
    ''' divisor items and at least one pan must end up off. E.g. Quantity 12, divisor 4, no
    ''' adjustment: 8 passes (4 Mod 4 = 0, 2 + 1 &lt;= 3), 10 fails the modulus and 12 fails both
    ''' pan tests; once adjusted to 8, proposing 12 passes because the current value already has a
    ''' pan off. divisor must be non-zero, since CInt of an infinite pan count throws
    ''' OverflowException. Other actions use CanChangeQuantity alone.
    ''' </summary>
    Public Function CanAdjustQuantity(proposedQuantity As Integer, cookerDetail As ProjectionCookerTime, divisor As Integer) As Boolean
        Dim canAdjust As Boolean = False

        Select Case Me.Action
            Case ActionRackOut
                ' Pan count is taken from the current resolved quantity, which is the user value
                ' if present. The check below is against the original Quantity: either a pan is
                ' already off, or the proposal takes at least one off.
                Dim originalPans As Integer = CInt(Me.ResolveQuantity / divisor)
                If Me.CanChangeQuantity(proposedQuantity, cookerDetail) Then
                    ' Quantity is a Double, so this Mod is floating-point and a fractional
                    ' Quantity leaves a remainder that rejects the proposal.
                    If (Me.Quantity - proposedQuantity) Mod divisor = 0 Then
                        If originalPans + 1 <= Me.Quantity / divisor OrElse CInt(proposedQuantity / divisor) + 1 <= Me.Quantity / divisor Then
                            canAdjust = True
                        End If
                    End If
                End If

            Case Else
                canAdjust = Me.CanChangeQuantity(proposedQuantity, cookerDetail)
        End Select


        Return canAdjust

    End Function

    ''' <summary>
    ''' Range check per action type: RACK OUT and WASTE accept 0 up to the planned Quantity, DROP
    ''' accepts 1 up to cookerDetail.Capacity, and any other code is rejected. cookerDetail is read
    ''' only for DROP, so callers may pass Nothing for the other types.
    ''' </summary>
    Public Function CanChangeQuantity(proposedQuantity As Integer, cookerDetail As ProjectionCookerTime) As Boolean
        Dim canChange As Boolean = False

        Select Case Me.Action
            Case ActionRackOut
                If proposedQuantity <= Me.Quantity AndAlso proposedQuantity >= 0 Then
                    canChange = True
                End If

            Case ActionDrop
                ' A drop cannot be zero and is bounded by the cooker's given capacity, not by the
                ' stored CookerCapacity or Quantity.
                If proposedQuantity <= cookerDetail.Capacity AndAlso proposedQuantity > 0 Then
                    canChange = True
                End If

            Case ActionWaste
                If proposedQuantity <= Me.Quantity AndAlso proposedQuantity >= 0 Then
                    canChange = True
                End If

        End Select

        Return canChange

    End Function

    ''' <summary>
    ''' Time the product leaves the cooker: the resolved time for RACK OUT, the resolved time plus
    ''' CookTime minutes for DROP (e.g. 10:00 plus 12 gives 10:12); WASTE throws, and any other code
    ''' falls through both branches and returns the default DateTime.
    ''' </summary>
    Public Function RackOutTime() As DateTime
        If Me.Action = ActionWaste Then
            Throw New InvalidOperationException("Only valid for Rack Out and Drop actions.")
        End If

        Dim outTime As DateTime
        If Me.Action = ActionRackOut Then
            outTime = Me.ResolveTime
        ElseIf Me.Action = ActionDrop Then
            outTime = Me.ResolveTime.AddMinutes(Me.CookTime)
        End If
        Return outTime
    End Function

    ''' <summary>
    ''' Adds CookTime and holdTime minutes to the resolved time for any action type; e.g. resolved
    ''' 10:00, CookTime 12 and holdTime 20 give 10:32. TotalWaste compares this, plus the item's
    ''' leeway, with the current time.
    ''' </summary>
    Public Function ExpiryTime(holdTime As Double) As DateTime
        Dim expireTime As DateTime = Me.ResolveTime
        expireTime = expireTime.AddMinutes(Me.CookTime)
        Return expireTime.AddMinutes(holdTime)
    End Function

    ''' <summary>
    ''' Uses the planned ActionTime, not ResolveTime, so recording an actual time does not change
    ''' whether the action counts as due.
    ''' </summary>
    Public Function IsDue(ByVal currentTime As DateTime) As Boolean
        Return (Me.ActionTime <= currentTime)
    End Function

    ''' <summary>
    ''' Minutes still to go before the planned ActionTime, rounded to one decimal, and 0 once due;
    ''' e.g. 90 seconds ahead gives 1.5.
    ''' </summary>
    Public Function MinutesEarly(ByVal currentTime As DateTime) As Single
        Dim earlyMinutes As Single = 0
        If (currentTime < Me.ActionTime) Then
            earlyMinutes = CType(Math.Round(Me.ActionTime.Subtract(currentTime).TotalSeconds / 60.0, 1), Single)
        End If
        Return earlyMinutes
    End Function

    ''' <summary>
    ''' TotalQuantity, TotalWaste and the pan count in CanAdjustQuantity all read this rather than
    ''' Quantity.
    ''' </summary>
    Public ReadOnly Property ResolveQuantity As Double
        Get
            If Not (Me.UserQuantity.HasValue) Then
                Return Me.Quantity
            End If
            Return Me.UserQuantity.Value
        End Get
    End Property

    ''' <summary>
    ''' CompareTo, RackOutTime, ExpiryTime and FilterRackOuts all go through this, so a recorded
    ''' ActualTime replaces the planned time in each of them.
    ''' </summary>
    Public ReadOnly Property ResolveTime As DateTime
        Get
            If Me.ActualTime = RENVATEC.Utilities.MxConstants.DATETIME_NULL Then
                Return Me.ActionTime
            Else
                Return Me.ActualTime
            End If
        End Get
    End Property

#End Region

#Region "Interface Implementation"

    ''' <summary>
    ''' Orders by resolved time, so SortByActionTime, FirstWasteAction and ToArray put actions with
    ''' an actual time where that time falls; other must not be Nothing.
    ''' </summary>
    Public Function CompareTo(ByVal other As DmpcAction) As Integer Implements System.IComparable(Of DmpcAction).CompareTo
        Return Me.ResolveTime.CompareTo(other.ResolveTime)
    End Function

    ''' <summary>
    ''' Placeholders are numbered so ActionId ({0}) prints last; the AdjustedQuantity label shows
    ''' UserQuantity or 0, so an adjustment to 0 and no adjustment print alike.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim UserQuantityDouble As Double = 0.0
        If UserQuantity.HasValue Then UserQuantityDouble = UserQuantity.Value

        Return String.Format("Action={1}, Quantity={2}, AdjustedQuantity={3}, ActionTime={4}, ActualTime={5}, CookerId={6}, ActionId={0}", _
                             New Object() {ActionID.ToString(), _
                                           Me.Action, _
                                           Quantity.ToString(), _
                                           UserQuantityDouble.ToString(), _
                                           ActionTime.ToString(), _
                                           ActualTime.ToString("G"), _
                                           CookerID.ToString()})
    End Function

#End Region
    ''' <summary>
    ''' Nothing while AdjustedQuantity holds Double.MinValue, otherwise its value; the getter
    ''' assigns to the property name, which VB uses as the return value.
    ''' </summary>
    <Domain.DependsOnAttribute("AdjustedQuantity")> _
    Public ReadOnly Property UserQuantity() As Nullable(Of Double)
        Get
            UserQuantity = Nothing
            If Me.AdjustedQuantity <> System.Double.MinValue Then UserQuantity = Me.AdjustedQuantity
        End Get
    End Property

#Region "Public Properties"

    ''' <summary>
    ''' Each setter below raises PropertyChanged only when the value differs, but always drops the
    ''' cached Items map, so Items never returns values from before a set.
    ''' </summary>
    Public Property ActionID() As Int64
        Get
            Return _actionID
        End Get
        Set(ByVal Value As Int64)
            If _actionID <> Value Then
                _actionID = Value
                OnPropertyChanged("ActionID")
            End If
            Me._items = Nothing
        End Set
    End Property

    Public Property ItemID() As Integer
        Get
            Return _itemID
        End Get
        Set(ByVal Value As Integer)
            If _itemID <> Value Then
                _itemID = Value
                OnPropertyChanged("ItemID")
            End If
            Me._items = Nothing
        End Set
    End Property

    Public Property Action() As String
        Get
            Return _action
        End Get
        Set(ByVal Value As String)
            If _action <> Value Then
                _action = Value
                OnPropertyChanged("Action")
            End If
            Me._items = Nothing
        End Set
    End Property

    Public Property ActionTime() As DateTime
        Get
            Return _actionTime
        End Get
        Set(ByVal Value As DateTime)
            If _actionTime <> Value Then
                _actionTime = Value
                OnPropertyChanged("ActionTime")
            End If
            Me._items = Nothing
        End Set
    End Property

    Public Property CookTime() As Double
        Get
            Return _cookTime
        End Get
        Set(ByVal Value As Double)
            If _cookTime <> Value Then
                _cookTime = Value
                OnPropertyChanged("CookTime")
            End If
            Me._items = Nothing
        End Set
    End Property

    Public Property Quantity() As Double
        Get
            Return _quantity
        End Get
        Set(ByVal Value As Double)
            If _quantity <> Value Then
                _quantity = Value
                OnPropertyChanged("Quantity")
            End If
            Me._items = Nothing
        End Set
    End Property

    Public Property AdjustedQuantity() As Double
        Get
            Return _adjustedQuantity
        End Get
        Set(ByVal Value As Double)
            If _adjustedQuantity <> Value Then
                _adjustedQuantity = Value
                OnPropertyChanged("AdjustedQuantity")
            End If
            Me._items = Nothing
        End Set
    End Property

    Public Property CookerCapacity() As Double
        Get
            Return _cookerCapacity
        End Get
        Set(ByVal Value As Double)
            If _cookerCapacity <> Value Then
                _cookerCapacity = Value
                OnPropertyChanged("CookerCapacity")
            End If
            Me._items = Nothing
        End Set
    End Property

    Public Property Complete() As Boolean
        Get
            Return _complete
        End Get
        Set(ByVal Value As Boolean)
            If _complete <> Value Then
                _complete = Value
                OnPropertyChanged("Complete")
            End If
            Me._items = Nothing
        End Set
    End Property

    Public Property CookerID() As Integer
        Get
            Return _cookerID
        End Get
        Set(ByVal Value As Integer)
            If _cookerID <> Value Then
                _cookerID = Value
                OnPropertyChanged("CookerID")
            End If
            Me._items = Nothing
        End Set
    End Property

    Public Property ActualTime() As DateTime
        Get
            Return _actualTime
        End Get
        Set(ByVal Value As DateTime)
            If _actualTime <> Value Then
                _actualTime = Value
                OnPropertyChanged("ActualTime")
            End If
            Me._items = Nothing
        End Set
    End Property
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Leaves every field at its .NET default (0, Nothing, False), not at the MinValue markers;
    ''' Empty sets the markers afterwards through the setters.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Assigns the fields directly, so no PropertyChanged is raised while constructing.
    ''' </summary>
    Public Sub New( _
		byVal actionID As Int64 _
		, byVal itemID As Integer _
		, byVal action As String _
		, byVal actionTime As DateTime _
		, byVal cookTime As Double _
		, byVal quantity As Double _
		, byVal adjustedQuantity As Double _
		, byVal cookerCapacity As Double _
		, byVal complete As Boolean _
		, byVal cookerID As Integer _
		, byVal actualTime As DateTime _
	)
        _actionID = actionID
        _itemID = itemID
        _action = action
        _actionTime = actionTime
        _cookTime = cookTime
        _quantity = quantity
        _adjustedQuantity = adjustedQuantity
        _cookerCapacity = cookerCapacity
        _complete = complete
        _cookerID = cookerID
        _actualTime = actualTime
    End Sub

	''' <summary>
	''' Reads the row the reader is on without calling Read, passing each column its marker as the
	''' fallback. closeAfterRead defaults to True, so a caller looping over rows, as
	''' DmpcActionCollection does, must pass False to keep the reader open.
	''' </summary>
	Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)

        _actionID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "ActionID", System.Int64.MinValue)
        _itemID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "ItemID", System.Int32.MinValue)
        ' Falls back to Nothing here, whereas the dictionary constructor falls back to
        ' String.Empty.
        _action = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of String)(reader, "Action", Nothing)
        _actionTime = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "ActionTime", RENVATEC.Utilities.MxConstants.DATETIME_NULL)
        _cookTime = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Double)(reader, "CookTime", System.Double.MinValue)
        _quantity = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Double)(reader, "Quantity", System.Double.MinValue)
        _adjustedQuantity = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Double)(reader, "AdjustedQuantity", System.Double.MinValue)
        _cookerCapacity = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Double)(reader, "CookerCapacity", System.Double.MinValue)
        ' Nothing converts to False for a Boolean.
        _complete = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "Complete", Nothing)
        _cookerID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "CookerID", System.Int32.MinValue)
        _actualTime = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "ActualTime", RENVATEC.Utilities.MxConstants.DATETIME_NULL)


		If closeAfterRead Then reader.Close()
    End Sub

	''' <summary>
	''' Same mapping as the reader constructor, read from dictionary keys named like the properties.
	''' </summary>
	Public Sub New(ByVal dictionary As System.Collections.IDictionary)

        _actionID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "ActionID", System.Int64.MinValue)
        _itemID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "ItemID", System.Int32.MinValue)
        _action = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Action", String.Empty)
        _actionTime = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "ActionTime", RENVATEC.Utilities.MxConstants.DATETIME_NULL)
        _cookTime = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "CookTime", System.Double.MinValue)
        _quantity = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "Quantity", System.Double.MinValue)
        _adjustedQuantity = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "AdjustedQuantity", System.Double.MinValue)
        _cookerCapacity = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "CookerCapacity", System.Double.MinValue)
        _complete = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "Complete", Nothing)
        _cookerID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "CookerID", System.Int32.MinValue)
        _actualTime = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "ActualTime", RENVATEC.Utilities.MxConstants.DATETIME_NULL)


	End Sub

    ''' <summary>
    ''' Copies through the property setters, so each value that differs from the new object's
    ''' defaults raises PropertyChanged; the cached Items map is not copied and is rebuilt on
    ''' demand.
    ''' </summary>
    Public Sub New(ByVal source As DmpcAction)
        ActionID = source.ActionID
        ItemID = source.ItemID
        Action = source.Action
        ActionTime = source.ActionTime
        CookTime = source.CookTime
        Quantity = source.Quantity
        AdjustedQuantity = source.AdjustedQuantity
        CookerCapacity = source.CookerCapacity
        Complete = source.Complete
        CookerID = source.CookerID
        ActualTime = source.ActualTime
    End Sub
#End Region

    ''' <summary>
    ''' Built on the first read after construction or any set, keyed by property name and holding
    ''' the field values of that moment; XmlIgnore keeps it out of XML serialization.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            If Me._items Is Nothing Then
                Me._items = New System.Collections.Generic.Dictionary(Of String, Object)

                Me._items.Add("ActionID", Me._actionID)
                Me._items.Add("ItemID", Me._itemID)
                Me._items.Add("Action", Me._action)
                Me._items.Add("ActionTime", Me._actionTime)
                Me._items.Add("CookTime", Me._cookTime)
                Me._items.Add("Quantity", Me._quantity)
                Me._items.Add("AdjustedQuantity", Me._adjustedQuantity)
                Me._items.Add("CookerCapacity", Me._cookerCapacity)
                Me._items.Add("Complete", Me._complete)
                Me._items.Add("CookerID", Me._cookerID)
                Me._items.Add("ActualTime", Me._actualTime)
            End If

            Return Me._items
        End Get
    End Property


#Region "Default Empty Property"

    Private Shared _empty As DmpcAction

    ''' <summary>
    ''' Created on first read and then shared, so every caller gets the same instance and changing
    ''' its properties changes Empty for all of them. It carries the MinValue and DATETIME_NULL
    ''' markers with Action set to String.Empty.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As DmpcAction
        Get
            If System.Object.ReferenceEquals(_empty, Nothing) Then
                _empty = New DmpcAction
                With _empty
                    .ActionID = System.Int64.MinValue
                    .ItemID = System.Int32.MinValue
                    .Action = String.Empty
                    .ActionTime = RENVATEC.Utilities.MxConstants.DATETIME_NULL
                    .CookTime = System.Double.MinValue
                    .Quantity = System.Double.MinValue
                    .AdjustedQuantity = System.Double.MinValue
                    .CookerCapacity = System.Double.MinValue
                    .Complete = Nothing
                    .CookerID = System.Int32.MinValue
                    .ActualTime = RENVATEC.Utilities.MxConstants.DATETIME_NULL
                End With
            End If

            Return _empty

        End Get
    End Property

#End Region

#Region "Property Change Notification"

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler

    ''' <summary>
    ''' Raises PropertyChanged for the changed name, then once for each name the type's
    ''' PropertyDependencies entry lists under it, so listeners also hear about properties computed
    ''' from it.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))

        If Brinofen.Common.Domain.EntityBase.PropertyDependencies(Me.GetType()).ContainsKey(propertyName) Then
            For Each dependentProperty As String In Brinofen.Common.Domain.EntityBase.PropertyDependencies(Me.GetType())(propertyName)
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(dependentProperty))
            Next
        End If
    End Sub

#End Region

End Class

''' <summary>
''' Keyed by ActionID through GetKeyForItem; adding a second action with the same ID throws, and
''' this includes two actions from NewAction, which both carry Int64.MinValue.
''' </summary>
<Serializable()> _
Public Class DmpcActionCollection
    Inherits System.Collections.ObjectModel.KeyedCollection(Of Int64, DmpcAction)
    Implements System.ComponentModel.IBindingList

    ''' <summary>
    ''' Subscribes only to the actions present now; actions added later are not watched, and calling
    ''' it twice relays each change twice.
    ''' </summary>
    Public Sub EnableBindingList()
        For Each item As DmpcAction In Me.Items
            AddHandler item.PropertyChanged, AddressOf Me.PropertyChanged
        Next
    End Sub

    ''' <summary>
    ''' Finds the changed property by name, ignoring case, and raises an ItemChanged ListChanged
    ''' carrying its descriptor; a name with no matching property raises nothing.
    ''' </summary>
    Private Sub PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        Dim property_descriptor As System.ComponentModel.PropertyDescriptor = _
            System.ComponentModel.TypeDescriptor.GetProperties(sender).Find(e.PropertyName, True)
        If Not property_descriptor Is Nothing Then
            Dim args As New System.ComponentModel.ListChangedEventArgs(System.ComponentModel.ListChangedType.ItemChanged, property_descriptor)
            RaiseEvent ListChanged(Me, args)
        End If
    End Sub

    ''' <summary>
    ''' Removes WASTE actions with zero quantity, or with a positive quantity planned later than
    ''' currentTime plus filterWindow minutes; e.g. at 10:00 with a window of 30, a waste of 5 at
    ''' 10:45 goes and one at 10:20 stays. Negative quantities are kept.
    ''' </summary>
    Public Sub FilterWasteActions(ByVal currentTime As DateTime, ByVal filterWindow As Integer)
        Dim filtered As New System.Collections.ArrayList
        For Each [action] As DmpcAction In Me.Items
            If [action].Action = DmpcAction.ActionWaste And _
             ([action].Quantity = 0 Or ([action].Quantity > 0 And [action].ActionTime > currentTime.AddMinutes(filterWindow))) Then
                filtered.Add([action].ActionID)
            End If
        Next
        ' IDs are collected first and removed afterwards because removing while enumerating Items
        ' would throw InvalidOperationException; the other Filter methods follow the same two
        ' passes.
        For Each actionId As Int64 In filtered
            Me.Remove(actionId)
        Next
    End Sub

    ''' <summary>
    ''' Removes RACK OUT actions whose resolved time is strictly before filterOutBefore; an equal
    ''' time stays.
    ''' </summary>
    Public Sub FilterRackOuts(ByVal filterOutBefore As Date)
        Dim filtered As New System.Collections.ArrayList
        For Each [action] As DmpcAction In Me.Items
            If [action].Action = DmpcAction.ActionRackOut And [action].ResolveTime < filterOutBefore Then
                filtered.Add([action].ActionID)
            End If
        Next
        For Each actionId As Int64 In filtered
            Me.Remove(actionId)
        Next
    End Sub

    ''' <summary>
    ''' Removes DROP actions whose rack-out time (resolved time plus CookTime) is strictly after
    ''' filterOutAfter.
    ''' </summary>
    Public Sub FilterDrops(ByVal filterOutAfter As Date)
        Dim filtered As New System.Collections.ArrayList
        For Each [action] As DmpcAction In Me.Items
            ' AndAlso keeps RackOutTime from being called on WASTE actions, where it throws.
            If [action].Action = DmpcAction.ActionDrop AndAlso [action].RackOutTime > filterOutAfter Then
                filtered.Add([action].ActionID)
            End If
        Next
        For Each actionId As Int64 In filtered
            Me.Remove(actionId)
        Next
    End Sub

    ''' <summary>
    ''' With no filter list this returns the collection itself, not a copy, so later Filter calls on
    ''' the result change this collection. Otherwise it returns a new collection, with binding
    ''' enabled, holding the same DmpcAction objects minus the listed codes, so edits to an action
    ''' show in both.
    ''' </summary>
    Public Function GetFilteredCollection(ByVal filterOutActions() As String) As DmpcActionCollection
        If filterOutActions Is Nothing OrElse filterOutActions.Length = 0 Then
            Return Me
        Else
            Dim actionList As New DmpcActionCollection
            For Each [action] As DmpcAction In Me.Items
                If Array.IndexOf(filterOutActions, [action].Action) = -1 Then
                    actionList.Add([action])
                End If
            Next
            actionList.EnableBindingList()
            Return actionList
        End If
    End Function

    ''' <summary>
    ''' Sums resolved quantities of actions of any type whose expiry time plus item.WasteLeeway
    ''' minutes is before time; e.g. resolved 10:00, cook 12, hold 20 and leeway 5 count once time
    ''' passes 10:37.
    ''' </summary>
    Public Function TotalWaste(ByVal time As DateTime, ByVal item As DmpcItem) As Double
        Dim totalQty As Double = 0.0

        For Each action As DmpcAction In Me.Items
            If action.ExpiryTime(item.HoldTime).AddMinutes(item.WasteLeeway) < time Then
                totalQty += action.ResolveQuantity
            End If
        Next

        Return totalQty

    End Function

    ''' <summary>
    ''' Sorts the Items list that the base Collection constructor creates, in place, by CompareTo,
    ''' so the order is by resolved time rather than planned ActionTime; key lookup is unaffected
    ''' and no ListChanged is raised.
    ''' </summary>
    Public Sub SortByActionTime()
        DirectCast(Me.Items, System.Collections.Generic.List(Of DmpcAction)).Sort()
    End Sub


    ''' <summary>
    ''' Sorts the whole collection as a side effect, then returns the WASTE action with the earliest
    ''' resolved time, or Nothing when there is none.
    ''' </summary>
    Public Function FirstWasteAction() As DmpcAction

        Me.SortByActionTime()

        For Each [action] As DmpcAction In Me.Items
            If [action].Action = DmpcAction.ActionWaste Then
                Return [action]
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Sums resolved quantities over all actions, whatever their type.
    ''' </summary>
    Public Function TotalQuantity() As Double
        Dim totalQty As Double = 0.0

        For Each action As DmpcAction In Me.Items
            totalQty += action.ResolveQuantity
        Next

        Return totalQty

    End Function

    ''' <summary>
    ''' Returns a copy sorted by resolved time and leaves the collection's own order alone; an empty
    ''' collection gives a zero-length array because the upper bound is -1.
    ''' </summary>
    Public Overloads Function ToArray() As DmpcAction()
        Dim actionlist(Me.Count - 1) As DmpcAction
        Dim index As Integer = 0

        For Each action As DmpcAction In Me.Items
            actionlist(index) = action
            index += 1
        Next

        System.Array.Sort(actionlist)

        Return actionlist

    End Function

    ''' <summary>
    ''' Read when an action is added; changing its ActionID afterwards leaves it filed under the old
    ''' key.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(ByVal item As DmpcAction) As Int64
        Return item.ActionID
    End Function

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Builds one action per remaining row, passing False so the action constructor does not close
    ''' the reader between rows, then closes the reader if it is still open.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)

        MyBase.New()

        Do While reader.Read
            MyBase.Add(New DmpcAction(reader, False))
        Loop

        If Not reader.IsClosed() Then reader.Close()

    End Sub

    ' Declare the ListChanged event.
    Public Event ListChanged As System.ComponentModel.ListChangedEventHandler Implements System.ComponentModel.IBindingList.ListChanged

#Region "Not-Supported Interface Methods"
    ''' <summary>
    ''' Indexing, adding new rows, searching and sorting throw NotSupportedException; AllowNew,
    ''' SupportsSearching and SupportsSorting report False to match, while edits, removals and
    ''' change notification are allowed.
    ''' </summary>
    Public Sub AddIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.AddIndex
        Throw New System.NotSupportedException
    End Sub

    Public Function AddNew() As Object Implements System.ComponentModel.IBindingList.AddNew
        Throw New System.NotSupportedException
    End Function

    Public ReadOnly Property AllowEdit() As Boolean Implements System.ComponentModel.IBindingList.AllowEdit
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property AllowNew() As Boolean Implements System.ComponentModel.IBindingList.AllowNew
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AllowRemove() As Boolean Implements System.ComponentModel.IBindingList.AllowRemove
        Get
            Return True
        End Get
    End Property

    Public Sub ApplySort(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal direction As System.ComponentModel.ListSortDirection) Implements System.ComponentModel.IBindingList.ApplySort
        Throw New System.NotSupportedException
    End Sub

    Public Function Find(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal key As Object) As Integer Implements System.ComponentModel.IBindingList.Find
        Throw New System.NotSupportedException
    End Function

    Public ReadOnly Property IsSorted() As Boolean Implements System.ComponentModel.IBindingList.IsSorted
        Get
            Throw New System.NotSupportedException
        End Get
    End Property

    Public Sub RemoveIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.RemoveIndex
        Throw New System.NotSupportedException
    End Sub

    Public Sub RemoveSort() Implements System.ComponentModel.IBindingList.RemoveSort
        Throw New System.NotSupportedException
    End Sub

    Public ReadOnly Property SortDirection() As System.ComponentModel.ListSortDirection Implements System.ComponentModel.IBindingList.SortDirection
        Get
            Throw New System.NotSupportedException
        End Get
    End Property

    Public ReadOnly Property SortProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.IBindingList.SortProperty
        Get
            Throw New System.NotSupportedException
        End Get
    End Property

    Public ReadOnly Property SupportsChangeNotification() As Boolean Implements System.ComponentModel.IBindingList.SupportsChangeNotification
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsSearching() As Boolean Implements System.ComponentModel.IBindingList.SupportsSearching
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SupportsSorting() As Boolean Implements System.ComponentModel.IBindingList.SupportsSorting
        Get
            Return False
        End Get
    End Property
#End Region

End Class
