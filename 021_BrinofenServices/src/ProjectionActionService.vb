' Stores and schedules timed item actions (DROP, RACK OUT, WASTE) and applies their effects on
' stock tracking, cookers and the audit trail. UpdateActionForItem plans drops for one item
' interval by interval through a DropManager, using the projected required, on-hand and backorder
' quantities. PerformAction dispatches on the action's type string, so a performed DROP inserts
' its RACK OUT and a performed RACK OUT can schedule a WASTE, forming a chain of follow-up
' actions. Each data call follows one pattern: the data-layer result is returned, and a caught
' exception is rethrown only when the "Service Policy" exception policy asks for it, otherwise a
' default value comes back.
Imports RENVATEC.Utilities
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling

Imports Brinofen.BusinessObjects
Imports Brinofen.Data

''' <summary>
''' Projection Action Service
''' </summary>


Public Module ProjectionActionService

    ''' <summary>
    ''' Long.MinValue in ActionID marks an action that has not been stored yet, so it is inserted;
    ''' any other ID is treated as an existing row and updated, and the result of either call is
    ''' discarded.
    ''' </summary>
    Public Sub Save(ByVal action As Brinofen.BusinessObjects.DmpcAction)

        If (action.ActionID = Long.MinValue) Then
            Insert(action)
        Else
            Update(action)
        End If

    End Sub

    ''' <summary>
    ''' Replans drops for one item over the hour after the next interval, and does nothing before
    ''' the current projection has started. Example: actionTime 10:00, BaseInterval 15 and PrepTime
    ''' 10 give a first slot of 10:15 and a window ending 11:15; if the last completed drop resolved
    ''' at 10:20, slots start at 10:30, targetMinTime is 10:40, and drops are planned only for 10:45
    ''' and 11:00.
    ''' </summary>
    Public Sub UpdateActionForItem(ByVal manager As IDmpcManager, ByVal item As Brinofen.BusinessObjects.DmpcItem)

        Dim actionTime = GetIntervalDateTime(manager.CurrentStoreTime, manager.BaseInterval)

        If manager.CurrentStoreTime >= manager.CurrentProjection.StartTime Then
            MxClientLogger.LogInfo("Updating actions for item: {0}, actionTime: {1}, manager.CurrentProjection.EndTime: {2}", item.ItemId, actionTime, manager.CurrentProjection.EndTime)

            'Round down to nearest action interval to ensure that action times are consistent
            Dim currentTime = actionTime.AddMinutes(manager.BaseInterval)

            'Delete incomplete actions after current time to avoid overlapping actions
            'Sometimes it can be in the way of newly added actions in the Drop Manager's Add Drop method
            DeleteIncompleteByTime(item.ItemId, actionTime.AddMinutes(item.PrepTime))

            Dim cookQuantity As Double = 0
            Dim required As Double

            Dim futureWindowEnd As Date
            ' The window end is fixed from the first slot before that slot may be pushed later
            ' below, so a late previous drop shortens the loop rather than moving the window.
            futureWindowEnd = currentTime.AddMinutes(60)

            'select actions between currentTime and one hour from currentTime
            Dim futureActions = ProjectionActionService.GetByItemAndType(item.ItemId, "DROP", True, futureWindowEnd).ToArray
            Dim lastFutureAction As DmpcAction
            If futureActions.Length > 0 Then
                ' The last element of the returned collection is taken as the latest drop; its
                ' ResolveTime plus PrepTime becomes the first slot, but never earlier than the
                ' slot already computed.
                lastFutureAction = futureActions(futureActions.Length - 1)
                Dim lastActionTime As Date
                lastActionTime = lastFutureAction.ResolveTime.AddMinutes(item.PrepTime)
                currentTime = New Date(Math.Max(lastActionTime.Ticks, currentTime.Ticks))
            End If

            Dim targetMinTime As Date
            ' Slots not strictly later than targetMinTime are skipped in the loop, which leaves
            ' the item's prep time free before any new drop.
            targetMinTime = currentTime.AddMinutes(item.PrepTime)

            Dim itemDropManager As New DropManager(manager)
            Dim onHand As Double = 0

            'Check item's lookahead demand so as to check for any unrequested Required Quantity
            'Check if new current time has reached item's Drop Window, or goes up to the item's end time, whichever comes first
            While ((currentTime < futureWindowEnd) AndAlso
                        (currentTime < manager.CurrentProjection.EndTime))

                cookQuantity = 0

                If currentTime > targetMinTime Then
                    required = ProjectionItemService.CalculateRequired(item, currentTime, manager.BaseInterval)
                    ' On-hand is measured from actionTime up to the slot, and the backorder is
                    ' looked up by the slot's hour and minute only, so the date plays no part in
                    ' that lookup.
                    onHand = ProjectionItemService.CalculateOnHand(item, actionTime, currentTime, manager.BaseInterval)
                    Dim backOrder As Double = ProjectionItemTrackerService.GetByItemAndType(item.ItemId, "BackOrder", currentTime.ToString("HH:mm"))

                    ' The quantity to cook is rounded up to a whole unit, e.g. 2.3 becomes 3.
                    cookQuantity = Math.Ceiling(ProjectionCookerService.GetQuantityToCook(required, onHand, backOrder))
                    MxClientLogger.LogInfo("Update actions for item {0} and time {1}. Required: {2}, Quantity to Cook: {3}, OnHand: {4}", item.ItemId, currentTime, required, cookQuantity, onHand)

                    Try
                        ' The slot time is passed as both times. A missing cooker only skips this
                        ' slot; the loop goes on to the next interval.
                        itemDropManager.AddDrop(item.ItemId, cookQuantity, currentTime, currentTime)
                    Catch ex As NoCookersException
                        MxClientLogger.LogWarning("Update actions drop aborted - no cooker available for a drop.")
                    End Try
                End If

                currentTime = currentTime.AddMinutes(manager.BaseInterval)

            End While
            'Ensures that actions are validated
            itemDropManager.ValidateDrops()
        End If


    End Sub

    ''' <summary>
    ''' Applies the effects for the action's type, then marks it complete and audits it as
    ''' performed; a type other than DROP, RACK OUT or WASTE has no effect but is still completed
    ''' and audited.
    ''' </summary>
    Public Sub PerformAction(ByVal manager As IDmpcManager, ByVal action As Brinofen.BusinessObjects.DmpcAction)
        Select Case action.Action
            Case "DROP"
                PerformActionDrop(manager, action)
            Case "RACK OUT"
                PerformActionRackOut(manager, action)
            Case "WASTE"
                PerformActionWaste(manager, action)
        End Select

        ' Completion is saved after the effects, so an exception from them, such as the backorder
        ' mismatch in a rack out, leaves the action incomplete and unaudited.
        ProjectionActionService.CompleteAction(action)
        ProjectionAuditService.AuditActionPerformed(action)

        MxClientLogger.LogInfo("Action Performed - " & action.ToString)
    End Sub

    Private Sub PerformActionDrop(ByVal manager As IDmpcManager, ByVal action As Brinofen.BusinessObjects.DmpcAction)
        ' Schedules the matching RACK OUT for when cooking ends, at ResolveTime plus the cooker's
        ' CookTime, with the drop's resolved quantity and cooker; e.g. a drop resolved at 10:00
        ' with an 8 minute cook time gives a RACK OUT at 10:08.
        Dim cookerTime As ProjectionCookerTime = manager.GetCookerTime(action)
        ProjectionActionService.Insert(New DmpcAction(Nothing,
                                                  action.ItemID, "RACK OUT",
                                                  action.ResolveTime.AddMinutes(cookerTime.CookTime),
                                                  cookerTime.CookTime,
                                                  action.ResolveQuantity,
                                                  Double.MinValue,
                                                  Double.MinValue,
                                                  False,
                                                  action.CookerID,
                                                  MxConstants.DATETIME_NULL))

        ' Only a positive CookerID counts as a real cooker; it is marked busy here and freed again
        ' when the RACK OUT is performed.
        If action.CookerID > 0 Then
            ProjectionCookerService.SetInUse(action.CookerID, True)
            ProjectionCookerService.IncreaseUseCount(action.CookerID)
        End If
    End Sub

    Private Sub PerformActionWaste(ByVal manager As IDmpcManager,
                                   ByVal action As Brinofen.BusinessObjects.DmpcAction)

        ' The manager decides whether the waste is also sent to the server.
        Waste(action.ItemID, action.ResolveQuantity, action.ResolveTime, manager.LogWasteToServer)

    End Sub

    Private Sub PerformActionRackOut(ByVal manager As IDmpcManager, ByVal action As Brinofen.BusinessObjects.DmpcAction)

        Dim outValue As Double = 0

        ' The item is read from the manager only for its HoldTime, which is added in minutes to
        ' ResolveTime to place the on-hand entry and the follow-up WASTE.
        Dim item As DmpcItem = manager.Items(action.ItemID)

        ' create on hand for what was rolled off
        Dim rollOffOnHand As Double = item.HoldTime

        ' The backorder is read for the hour and minute ten minutes after the rack out; the time
        ' string carries no date.
        Dim backorder As Double = ProjectionItemTrackerService.GetByItemAndType(action.ItemID, "BackOrder", action.ResolveTime.AddMinutes(10).ToString("HH:mm"))
        ' Example: with backorder 6 and rack out 10, 4 becomes on-hand, a WASTE of 4 is
        ' scheduled, and remaining stays 6. With rack out 4, remaining is 4 and the backorder
        ' is reduced to 2. A zero rack out reduces nothing.
        Dim remaining As Double = backorder
        'has a backorder and the rackout will get rid of some or all of it

        If action.ResolveQuantity > backorder Then
            ' create onhand for the rack out
            ProjectionItemTrackerService.Insert(action.ItemID, action.ResolveQuantity - backorder, action.ResolveTime.AddMinutes(rollOffOnHand), action.ResolveTime, "OnHand")

            'Backorders were handled. Waste remaining rackouts quantity
            ProjectionActionService.Insert(New DmpcAction(Long.MinValue,
                                        action.ItemID,
                                        "WASTE",
                                        action.ResolveTime.AddMinutes(rollOffOnHand).AddMinutes(manager.WasteExtension),
                                        Double.MinValue,
                                        action.ResolveQuantity - backorder,
                                        Double.MinValue,
                                        Double.MinValue,
                                        False,
                                        action.CookerID,
                                        MxConstants.DATETIME_NULL))
        Else
            'reduce the backorder such that there is backorder left
            remaining = action.ResolveQuantity
        End If

        ' remaining is how much the backorder is reduced by; the data layer reports the amount it
        ' actually reduced in outValue, and any difference throws before rack-out waste is
        ' recorded or the cooker is freed.
        If remaining > 0 Then
            ProjectionItemTrackerService.Update(action.ItemID, remaining, True, outValue)
            If outValue = remaining Then
                MxClientLogger.LogWarning("Backorder found for {0} of item {1}. Rackout quantity and backorders were reduced by {2}.", backorder, action.ItemID, remaining)
            Else
                Throw New Exception(String.Format("Number updated {0} did not match reduceBackorderby {1}", outValue, remaining))
            End If
        End If

        ' Rack-out waste is only recorded as a Waste tracker entry; unlike Waste, it is neither
        ' taken off the tracked quantity nor sent to the server.
        If action.RackoutWaste > 0 Then
            ProjectionItemTrackerService.Insert(action.ItemID, action.RackoutWaste, MxConstants.DATETIME_NULL, action.ResolveTime, "Waste")
        End If

        If action.CookerID > 0 Then
            ProjectionCookerService.SetInUse(action.CookerID, False)
        End If

    End Sub

    ''' <summary>
    ''' Zero or negative quantities are ignored, so no tracker change or server record is made.
    ''' Otherwise the tracked quantity is reduced through Update, a Waste entry is added at
    ''' actionTime, and the server copy is written only when logToServer is set; unlike a rack out,
    ''' the amount Update reports back is not checked.
    ''' </summary>
    Public Sub Waste(itemId As Integer, quantity As Double, actionTime As Date, ByVal logToServer As Boolean)

        If quantity <= 0 Then
            Exit Sub
        End If


        Dim outValue As Double = 0
        ProjectionItemTrackerService.Update(itemId, quantity, False, outValue)

        ProjectionItemTrackerService.Insert(itemId, quantity, MxConstants.DATETIME_NULL, actionTime, "Waste")

        If (logToServer = True) Then

            ProjectionItemService.InsertWaste(itemId, actionTime, quantity)

        End If

    End Sub

    ''' <summary>
    ''' Inserts the action with all its fields, ActionID included, and logs it only on success. On
    ''' an exception it rethrows when HandleException returns True, otherwise -1 is returned.
    ''' </summary>
    Public Function Insert(ByVal action As Brinofen.BusinessObjects.DmpcAction) As Integer

        Dim returnValue As Integer = -1

        Try

            With action

                returnValue = ProjectionActionData.qryRENVATECProjectionAction_Insert(.ItemID, .Action, .ActionTime, .Quantity, .AdjustedQuantity, .CookerCapacity, .Complete, .CookerID, .ActualTime, .ActionID, Nothing, 0, False)

            End With

            MxClientLogger.LogInfo("Insert Action - " & action.ToString)

        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Writes every field to the row matched by ActionID; -1 comes back when the policy swallows a
    ''' failure.
    ''' </summary>
    Public Function Update(ByVal action As Brinofen.BusinessObjects.DmpcAction) As Integer

        Dim returnValue As Integer = -1
        Try
            With action

                returnValue = ProjectionActionData.qryRENVATECProjectionAction_Update(.ActionID, .ItemID, .Action, .ActionTime, .Quantity, .AdjustedQuantity, .CookerCapacity, .Complete, .CookerID, .ActualTime, Nothing, 0, False)
            End With

            MxClientLogger.LogInfo("Update Action - " & action.ToString)

        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Loads actions for one item with the given type and completion flag up to endTime, building
    ''' the collection while the reader is open; Nothing is returned when the policy swallows a
    ''' failure.
    ''' </summary>
    Public Function GetByItemAndType(ByVal itemId As Integer, ByVal action As String, ByVal complete As Boolean, ByVal endTime As Date) As DmpcActionCollection

        Dim actionCollection As Brinofen.BusinessObjects.DmpcActionCollection = Nothing

        Try

            Using reader As IDataReader = ProjectionActionData.qryRENVATECProjectionAction_GetByItemAndType_Reader(itemId, action, complete, endTime, Nothing)

                actionCollection = New Brinofen.BusinessObjects.DmpcActionCollection(reader)

            End Using

        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try

        Return actionCollection

    End Function


    ''' <summary>
    ''' Waste actions are filtered against currentTime and filterWasteWindow right after loading,
    ''' still inside the reader's Using block; a swallowed failure returns Nothing.
    ''' </summary>
    Public Function SelectByTime(ByVal currentTime As Date, ByVal endTime As Date, ByVal filterWasteWindow As Integer) As Brinofen.BusinessObjects.DmpcActionCollection

        Dim actionCollection As Brinofen.BusinessObjects.DmpcActionCollection = Nothing

        Try

            Using reader As IDataReader = ProjectionActionData.qryRENVATECProjectionAction_SelectByTime_Reader(currentTime, endTime, Nothing)

                actionCollection = New Brinofen.BusinessObjects.DmpcActionCollection(reader)
                actionCollection.FilterWasteActions(currentTime, filterWasteWindow)

            End Using

        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try

        Return actionCollection

    End Function

    ''' <summary>
    ''' Deletes all actions
    ''' </summary>
    ''' <returns>The number of actions deleted</returns>

    Public Function DeleteAll() As Integer

        Dim returnValue As Integer = -1

        Try
            returnValue = ProjectionActionData.qryRENVATECProjectionAction_DeleteAll(Nothing, 0, False)
        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try

        Return returnValue

    End Function

    Public Function Delete(ByVal action As Brinofen.BusinessObjects.DmpcAction) As Integer

        Dim returnValue As Integer = -1

        Try
            returnValue = ProjectionActionData.qryRENVATECProjectionAction_Delete(action.ActionID, Nothing, 0, False)
        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try

        Return returnValue

    End Function

    Public Function DeleteInComplete(ByVal itemID As Integer) As Integer

        Dim returnValue As Integer = -1

        Try
            returnValue = ProjectionActionData.qryRENVATECProjectionAction_DeleteIncomplete(itemID, Nothing, 0, False)
        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Unlike DeleteInComplete, this takes a cutoff time; UpdateActionForItem passes actionTime
    ''' plus the item's PrepTime.
    ''' </summary>
    Public Function DeleteIncompleteByTime(ByVal itemID As Integer, ByVal time As Date) As Integer

        Dim returnValue As Integer = -1

        Try
            returnValue = ProjectionActionData.qryRENVATECProjectionAction_DeleteIncompleteByTime(itemID, time, Nothing, 0, False)
        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Only the first row is read; Nothing means no match or a swallowed failure.
    ''' </summary>
    Public Function GetById(ByVal actionId As Integer) As Brinofen.BusinessObjects.DmpcAction

        Dim foundAction As Brinofen.BusinessObjects.DmpcAction = Nothing

        Try

            Using reader As IDataReader = ProjectionActionData.qryRENVATECProjectionAction_GetById_Reader(actionId, Nothing)
                If (reader.Read()) Then
                    foundAction = New Brinofen.BusinessObjects.DmpcAction(reader, True)
                End If

            End Using

        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try

        Return foundAction

    End Function

    ''' <summary>
    ''' Completes the action just as performing does, but skips the type's effects and audits it as
    ''' dismissed.
    ''' </summary>
    Public Function DismissAction(ByVal action As Brinofen.BusinessObjects.DmpcAction) As Integer

        CompleteAction(action)
        ProjectionAuditService.AuditActionDismissed(action)

    End Function

    ''' <summary>
    ''' Sets Complete on the caller's object before saving, so it stays True in memory even when the
    ''' Update fails.
    ''' </summary>
    Public Function CompleteAction(ByVal action As Brinofen.BusinessObjects.DmpcAction) As Integer
        action.Complete = True
        Return Update(action)
    End Function

    Public Function GetLastDrop(ByVal startTime As Date, ByVal endTime As Date, ByVal itemId As Integer) As DropAction

        Return DropAction.FromDmpcAction(ProjectionActionService.GetLastActionInRange(startTime, endTime, "DROP", itemId))

    End Function

    ''' <summary>
    ''' Only the first row the query returns for the type and item at currentTime is used.
    ''' </summary>
    Public Function GetLastAction(ByVal currentTime As Date, ByVal actionType As String, ByVal itemId As Integer) As DmpcAction

        Dim foundAction As DmpcAction = Nothing

        Try

            Using reader As IDataReader = ProjectionActionData.qryRENVATECProjectionAction_GetLastAction_Reader(currentTime, actionType, itemId, Nothing)
                If (reader.Read()) Then
                    foundAction = New Brinofen.BusinessObjects.DmpcAction(reader, True)
                End If

            End Using

        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try


        Return foundAction

    End Function

    Public Function GetLastActionInRange(ByVal startTime As Date, ByVal endTime As Date, ByVal actionType As String, ByVal itemId As Integer) As DmpcAction

        Dim foundAction As DmpcAction = Nothing

        Try

            Using reader As IDataReader = ProjectionActionData.qryRENVATECProjectionAction_GetLastActionInTimeRange_Reader(startTime, endTime, actionType, itemId, Nothing)
                If (reader.Read()) Then
                    foundAction = New Brinofen.BusinessObjects.DmpcAction(reader, True)
                End If

            End Using

        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try


        Return foundAction

    End Function

End Module
