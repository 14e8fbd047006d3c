Imports RENVATEC.Utilities
Imports RENVATEC.Data

''' <summary>
''' A drop action in a cooker, tracking how much of the cooker's capacity it uses.
''' </summary>
Public Class DropAction : Inherits DmpcAction : Implements IComparable(Of DropAction)
    Friend Sub New()
        MyBase.New()
    End Sub
    Friend Sub New(ByVal source As DmpcAction)
        MyBase.New(source)
    End Sub

    Public Shared Shadows Function FromDmpcAction(ByVal source As DmpcAction) _
        As DropAction
        If source Is Nothing Then
            Return Nothing
        Else
            Return New DropAction(source)
        End If
    End Function

    ''' <summary>
    ''' Remaining room: CookerCapacity 20 with Quantity 14 gives 6.
    ''' </summary>
    Public ReadOnly Property Capacity() As Double
        Get
            Return CookerCapacity - Quantity
        End Get
    End Property

    Public ReadOnly Property HasRoom() As Boolean
        Get
            Return Quantity < CookerCapacity
        End Get

    End Property

    ''' <summary>
    ''' Accepts only the same item, only while there is room, and only if the drop's expiry plus
    ''' WasteLeeway is no earlier than reqtime plus HoldTime. With HoldTime 30, WasteLeeway 10 and a
    ''' required time of 12:00, the latest waste time is 12:30, so the expiry must be at or after
    ''' 12:20.
    ''' </summary>
    Public Function CanAddTo(ByVal item As DmpcItem, _
                             ByVal reqtime As DateTime) As Boolean
        Dim result As Boolean

        ' Or evaluates both sides, so item must not be Nothing even when there is no room.
        If HasRoom = False Or Not ItemID = item.ItemId Then
            Return False
        End If

        result = False
        Dim latestWasteTime As DateTime
        latestWasteTime = reqtime.AddMinutes(item.HoldTime)

        If ExpiryTime(item.HoldTime).AddMinutes(item.WasteLeeway) >= latestWasteTime Then
            result = True
        End If
        Return result

    End Function

    ''' <summary>
    ''' Returns the part that did not fit. With Capacity 6, adding 10 fills the cooker and returns
    ''' 4.
    ''' </summary>
    Public Function AddTo(ByVal quantityToAdd As Double) As Double
        If Capacity >= quantityToAdd Then
            ' quantity will fit.
            Quantity += quantityToAdd
            quantityToAdd = 0
        Else
            quantityToAdd -= Capacity
            Quantity = CookerCapacity
        End If
        Return quantityToAdd
    End Function

    Public Function CompareTo(ByVal other As BusinessObjects.DropAction) As Integer Implements System.IComparable(Of BusinessObjects.DropAction).CompareTo
        Return MyBase.CompareTo(other)
    End Function
End Class
''' <summary>
''' Holds drop actions in memory, and saves through the manager each drop it creates, tops up or
''' validates.
''' </summary>
Public Class DropManager

    Private _items As New List(Of DropAction)
    Private _manager As IDmpcManager

    Public Sub New(ByVal manager As IDmpcManager)
        _manager = manager
    End Sub

    Public ReadOnly Property DmpcItems() As Brinofen.BusinessObjects.DmpcItemCollection
        Get
            Return _manager.Items
        End Get
    End Property

    Private ReadOnly Property Manager() As IDmpcManager
        Get
            Return _manager
        End Get
    End Property

    Private ReadOnly Property Items() As List(Of DropAction)
        Get
            Return _items
        End Get

    End Property

    ''' <summary>
    ''' Sorts the internal list in place and returns that same list, so changes made through the
    ''' result affect this manager.
    ''' </summary>
    Public ReadOnly Property Drops() As IList(Of DropAction)
        Get
            Items.Sort()
            Return Items
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other overload, this one neither checks ActionID for duplicates nor saves the
    ''' drop.
    ''' </summary>
    Public Sub LoadSavedDrop(ByVal actionId As Long, _
                             ByVal itemId As Int32, _
                             ByVal quantity As Double, _
                             ByVal time As DateTime, _
                             ByVal cookerId As Int32, _
                             ByVal capacity As Double)
        Dim mda As DropAction = DmpcAction.NewDrop(itemId, quantity, time, cookerId, capacity)
        mda.CookTime = Manager.GetCookerTime(mda).CookTime
        mda.ActionID = actionId
        Items.Add(mda)

    End Sub

    ''' <summary>
    ''' Skips Nothing and any drop whose ActionID is already held. The drop is not saved here.
    ''' </summary>
    Public Sub LoadSavedDrop(ByVal drop As DropAction)
        If Not drop Is Nothing AndAlso Not AlreadyInCollection(drop) Then
            Items.Add(drop)
        End If
    End Sub

    Private Function AlreadyInCollection(ByVal di As DropAction) As Boolean
        For Each d As DropAction In Items
            If d.ActionID = di.ActionID Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' The order matters: the nearby unfinished drop is loaded, existing drops are topped up, and
    ''' only the remainder claims a new cooker. A quantity of zero or less does nothing.
    ''' </summary>
    Public Sub AddDrop(ByVal itemId As Int32, _
                       ByVal quantity As Double, _
                       ByVal currentTime As DateTime, _
                       ByVal dropTime As DateTime, _
                       ByVal requiredTime As DateTime, _
                       ByVal useFirstAvailable As Boolean)

        Dim resolveTime As DateTime = Nothing

        If quantity <= 0 Then
            Exit Sub
        End If

        LoadNearbyDrops(itemId, dropTime) ' modifies collection

        quantity = TryFillDrop(itemId, requiredTime, quantity) ' modifies collection

        If quantity <= 0 Then
            Exit Sub
        End If
        Dim capacity As Double = 0
        Dim cookerId As Integer

        cookerId = Manager.GetCooker(itemId, dropTime, currentTime, capacity, resolveTime) ' --> updates cooker pattern list
        ' GetCooker returning -1 means no cooker, which always throws NoCookersException.
        If cookerId = -1 Then
            Throw New NoCookersException
        End If

        If (resolveTime <> MxConstants.DATETIME_NULL AndAlso resolveTime <> dropTime) And useFirstAvailable Then
            ' if it is in use firstavailable mode, then set the droptime to the Resolve Time of the cooker if it is different from dropTime.
            dropTime = resolveTime
        Else
            ' if it is not UseFirstAvailable and the Cooker Id is 0, then the dropped item 
            ' exceeds the available hold time or would exceed the waste threshold, so we 
            ' throw an exception. This differes from non droppable items as starvation of dropped
            ' items should be transparent to the user, whereas starvation of non drop items 
            ' breaks the service passed to a requesting  system and requires some feedback. 
            If resolveTime <> MxConstants.DATETIME_NULL AndAlso resolveTime <> dropTime Then
                Throw New NoCookersException
            End If
        End If

        ' A batch larger than capacity is split into full-capacity calls plus a remainder.
        ' Quantity 25 with capacity 10 gives two calls of 10 and one of 5, and each call repeats
        ' the fill and cooker lookup. A capacity of 0 makes the integer division throw
        ' DivideByZeroException.
        If quantity > capacity Then
            For i As Long = 1 To CLng(quantity) \ CLng(capacity)
                AddDrop(itemId, capacity, currentTime, dropTime, requiredTime, useFirstAvailable)
            Next

            If (quantity Mod capacity > 0) Then
                AddDrop(itemId, quantity Mod capacity, currentTime, dropTime, requiredTime, useFirstAvailable)
            End If

        Else

            ' investigate whether we need to adjust the drop time so as to 
            ' work with the cooker prep time, as for all other actions, the 
            ' criteria is (ResolveTime - PrepTime) should be matched or not
            ' exceeded. However in the case of droppable items such as 
            ' rice or extras cooking every n minutes, we want to put two 
            ' drops into a cooker in such a way that the cooker can cook 
            ' them back to back so they come up at the right times. In the 
            ' drop list editor, we don't want to allow the user to enter 
            ' two drop actions such that the drops would 'risotto' (collide
            ' with each other). 

            ' So if we schedule the -second- drop to a cooker that already 
            ' has a drop other than the current one in it, we need to make 
            ' sure that the ResolveTime of the new drop (not MinStartTime) 
            ' is equal to or greater than the ResolveTime of the LastDrop 
            ' (another droppable item) plus the prepTime, even though we know
            ' that the minstarttime criteria is satisfied.  
            If Not LastDrop Is Nothing AndAlso LastDrop.CookerID = cookerId Then
                ' Pushes the start to at least the last drop's ResolveTime plus PrepTime. A last
                ' drop resolving at 12:00 with PrepTime 8 gives a start no earlier than 12:08.
                dropTime = New DateTime(Math.Max(LastDrop.ResolveTime.AddMinutes(DmpcItems(itemId).PrepTime).Ticks, dropTime.Ticks))
            End If

            AddItem(itemId, quantity, dropTime, cookerId, capacity)

        End If
    End Sub

    ''' <summary>
    ''' The start is the required time minus PrepTime. The quantity is scaled by CookProportion
    ''' percent and rounded up, so 7 at 80 percent gives 5.6 and becomes 6.
    ''' </summary>
    Public Sub AddDrop(ByVal itemId As Int32, _
                       ByVal quantity As Double, _
                       ByVal currentTime As DateTime, _
                       ByVal requiredTime As DateTime)
        ' we subtract the prep time as the 'dropTime' since the 
        ' 'requiredTime' is synonymous with resolveTime in other drop 
        ' processing actions.
        Dim dropTime As DateTime = requiredTime.AddMinutes(-DmpcItems(itemId).PrepTime)
        ' if we want it by 14:00, we must set the new drop item's resolve
        ' time to ensure that it is complete by then, so we must subtract
        ' the preptime from the complete by time to start.
        quantity = (Math.Ceiling(quantity * (Manager.CookProportion / 100)))
        ' the droppable items are just for place holding in such 
        ' a way that items -complete- by the time that stock levels 
        ' need to be reached. 
        AddDrop(itemId, quantity, currentTime, dropTime, requiredTime, False)
        ' i.e - the useFirstAvailable should be false here, in this 
        ' method. this is used in the case of manually added drops 
        ' where the user has a range of allowed drop times to choose 
        ' from.

    End Sub

    ''' <summary>
    ''' Fills eligible drops in list order. The loop continues after the quantity reaches 0, so each
    ''' further eligible drop receives 0 and is still saved.
    ''' </summary>
    Private Function TryFillDrop(ByVal itemId As Int32, _
                                 ByVal time As DateTime, _
                                 ByVal quantity As Double) As Double
        For Each di As DropAction In Items
            If Not di Is Nothing _
            AndAlso di.CanAddTo(DmpcItems(itemId), time) Then
                quantity = di.AddTo(quantity)
                Manager.SaveDrop(di)
            End If
        Next
        Return quantity
    End Function

    Private Sub AddItem(ByVal itemId As Int32, _
                     ByVal quantity As Double, _
                     ByVal dropTime As DateTime, _
                     ByVal cookerId As Int32, _
                     ByVal capacity As Double)

        Dim mda As DropAction = DmpcAction.NewDrop(itemId, quantity, dropTime, cookerId, capacity)
        mda.CookTime = Manager.GetCookerTime(mda).CookTime

        Items.Add(mda)
        Manager.SaveDrop(mda)
    End Sub

    ''' <summary>
    ''' Pulls in the latest unfinished drop before dropTime, so that TryFillDrop and the LastDrop
    ''' spacing can see it.
    ''' </summary>
    Private Sub LoadNearbyDrops(ByVal itemId As Int32, _
                               ByVal dropTime As DateTime)
        ' load the lastdrop only, i.e. the most recent one, 
        ' prior to the proposed new dropTime. however, the
        ' 'LastDrop' may not be complete it the cooker ops board, so 
        ' only load it if it is not complete.
        Dim dynamicAction As DropAction = Manager.GetLastDrop(dropTime, itemId)
        If Not dynamicAction Is Nothing AndAlso _
                Not dynamicAction.Complete Then
            LoadSavedDrop(dynamicAction)
            ' LastDrop sorts Items as a side effect.
            MxClientLogger.LogInfo("DropManager - loaded nearby drop. Item: {0}, DropTime: {1}, Nearby Drop Time: {2}, Nearby Drop Quantity: {3}, Nearby Drop CookerId: {4}, Nearby Drop ActionId: {5}", itemId, dropTime, LastDrop.ResolveTime, LastDrop.Quantity, LastDrop.CookerID, LastDrop.ActionID)
        End If
    End Sub

    ''' <summary>
    ''' Considers every held drop regardless of item or cooker, so the caller compares CookerID
    ''' itself.
    ''' </summary>
    Private Function LastDrop() As DropAction
        If Items.Count > 0 Then
            ' we sort the list on demand to get the last drop for a cooker 
            ' by resolvetime. Assume at the end that the drop list may be 
            ' unsorted when we get back from this method, so it is not 
            ' the last item in the drop list that we want unless it is also 
            ' the last in order of time. If the goal is to find the relevant
            ' previous DroP Action, then we must do this thing. 
            Items.Sort()
            Return Items.Item(Items.Count - 1)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Rounds each quantity to a multiple of the larger of Divisor and CookInMultiples, with halves
    ''' rounding up. With divisor 4, 10 becomes 12 and 9 becomes 8. The minimum cook quantity is
    ''' applied afterwards, so the result may not be a multiple. Every drop is saved, changed or
    ''' not.
    ''' </summary>
    Public Sub ValidateDrops()

        'check the dropaction to see if they are appropriate Item.AdjustedMinimumCookQuantity and Item.CookInMultiples
        For Each action As DropAction In Items

            Dim minCookQty As Double = DmpcItems(action.ItemID).AdjustedMinimumCookQuantity
            Dim divisor As Double = Math.Max(DmpcItems(action.ItemID).Divisor, DmpcItems(action.ItemID).CookInMultiples)
            Dim actionQty As Double = action.Quantity

            'if divisor is larger than 1, make sure the action quantity is divisible by the divisor
            If divisor > 1 Then
                Dim excessQty As Double = actionQty Mod divisor

                If excessQty > 0 Then
                    If (excessQty / divisor) >= 0.5 Then
                        'round up the actionQty
                        actionQty += (divisor - (actionQty Mod divisor))
                    Else
                        'round down the actionQty
                        actionQty -= (actionQty Mod divisor)
                    End If

                    action.Quantity = actionQty

                    MxClientLogger.LogInfo("DropManager - updated a DROP Action to make quantity divisible by divisor {0}. New Quantity: {1}, ActionId: {2}", divisor, action.Quantity, action.ActionID)

                End If

            End If

            'if current action quantity is less than minimum Cook Quantity, update it to be the Minimum cook Quantity
            If action.Quantity < minCookQty Then
                MxClientLogger.LogInfo("DropManager - updated a DROP Action because its quantity {0} was below the min cook. New Min Cook Quantity: {1}, ActionId: {2}", action.Quantity, minCookQty, action.ActionID)
                action.Quantity = minCookQty

            End If

            Manager.SaveDrop(action)

        Next

    End Sub


End Class
