''' <summary>
''' A factory to make action items
''' </summary>
Public Class ActionItemFactory

    ''' <summary>
    ''' Maps one row to a typed item. The base ActionItem's ActionTypeID picks the subclass, and a
    ''' DatePattern read from the same row becomes its Pattern, so the reader must already be on a
    ''' row holding both sets of columns.
    ''' </summary>
    Public Shared Function Create(ByVal reader As IDataReader) As ActionItem

        Dim item As New ActionItem(reader, False)

        ' For Generic this is item itself; for any other type it is a new subclass object, which
        ' is why Pattern is set on typedItem.
        Dim typedItem As ActionItem = CreateSubClass(item, item.ActionTypeID)

        typedItem.Pattern = New DatePattern(reader, False)

        Return typedItem

    End Function
    Public Shared Function Create(type As ActionItem.ActionType) As ActionItem


        Return CreateSubClass(New ActionItem() With {.ActionItemIDParent = Integer.MinValue, .VendorEntityStandardOrderID = Long.MinValue}, type)

    End Function

    ''' <summary>
    ''' Returns Nothing when TypeToDerive is Generic. Otherwise it returns a copy of the instance
    ''' with a new item of that type, linked both ways to the source.
    ''' </summary>
    Public Shared Function CreateDerivedItemInstance(ByVal instance As ActionItemInstance, ByVal calculateDate As Boolean) As ActionItemInstance

        Dim derivedInstance As ActionItemInstance = Nothing
        If instance.ActionItem.TypeToDerive <> ActionItem.ActionType.Generic Then
            derivedInstance = New ActionItemInstance(instance)

            derivedInstance.ActionItem = CreateSubClass(New ActionItem(instance.ActionItem), instance.ActionItem.TypeToDerive)

            derivedInstance.ActionItem.Pattern = instance.ActionItem.Pattern
            derivedInstance.DerivedFrom = instance

            instance.DerivedInstance = derivedInstance

            derivedInstance.IsDerived = True

            If calculateDate Then
                ' The source date is shifted by DerivedItemOffset minutes. For example, 1440 gives
                ' the same time one day later and -90 gives 90 minutes earlier; with calculateDate
                ' False, the copied source date stays.
                derivedInstance.ActionItemDate = instance.ActionItemDate.AddMinutes(instance.DerivedItemOffset)
            End If
        End If

        Return derivedInstance
    End Function


    Private Shared Function CreateSubClass(actionItem As ActionItem, type As ActionItem.ActionType) As ActionItem
        Dim createdItem As ActionItem

        Select Case type

            Case ActionItem.ActionType.Generic
                actionItem.ActionTypeID = ActionItem.ActionType.Generic
                createdItem = actionItem
            Case ActionItem.ActionType.Order
                createdItem = New OrderActionItem(actionItem)
            Case ActionItem.ActionType.CheckedList
                createdItem = New CheckedListActionItem(actionItem)

            Case ActionItem.ActionType.Delivery
                createdItem = New DeliveryActionItem(actionItem)

            Case ActionItem.ActionType.Report
                createdItem = New ReportActionItem(actionItem)

            Case ActionItem.ActionType.Forecast
                createdItem = New ForecastActionItem(actionItem)

            Case ActionItem.ActionType.Override
                createdItem = New OverrideProjectionActionItem(actionItem)

            Case ActionItem.ActionType.EODOverride
                createdItem = New EodOverrideActionItem(actionItem)

            Case ActionItem.ActionType.VendorPriceUpdate
                createdItem = New VendorPriceUpdateActionItem(actionItem)

            Case ActionItem.ActionType.PayAdjustment
                createdItem = New HolidayActionItem(actionItem)

            Case ActionItem.ActionType.PayCycle
                createdItem = New PayCycleActionItem(actionItem)

            ' Any type without a Case, including a value read from a row, ends here, so each new
            ' ActionType needs a branch above.
            Case Else
                Throw New ArgumentOutOfRangeException("type", type, "Unknown action type")
        End Select

        Return createdItem
    End Function


End Class
