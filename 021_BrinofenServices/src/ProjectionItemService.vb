' Loads projection items and works out how much of an item is required or on hand at a given time.
' It combines cumulative projections from ProjectionDataService, drop and rack-out actions from
' ProjectionActionService, and tracked on-hand quantities from ProjectionItemTrackerService. The
' calculations turn times into interval keys with the same interval length that callers pass in,
' then net expected demand and waste against the stock that is present or arriving. Item reads and
' waste inserts go through the replaceable Data property, and errors go to the "Service Policy"
' exception policy.
Imports Brinofen.Data
Imports Brinofen.BusinessObjects
Imports RENVATEC.Utilities
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling

Public Module ProjectionItemService

    ''' <summary>
    ''' Shared by every caller in the process; assigning Data replaces the database implementation
    ''' module-wide.
    ''' </summary>
    Private _data As IProjectionItemData

    Public Property Data() As IProjectionItemData
        Get
            If _data Is Nothing Then
                _data = New DatabaseProjectionItemData
            End If
            Return _data
        End Get
        Set(ByVal value As IProjectionItemData)
            _data = value
        End Set
    End Property

    Public Function GetDmpcItems() As DmpcItemCollection

        ' Disabled items are left out by default.
        Return GetDmpcItems(False)

    End Function
    Public Function GetDmpcItems(getDisabledItems As Boolean) As DmpcItemCollection
        Dim response As DmpcItemCollection = Nothing
        Try
            ' Loading the item from a data reader will go through when getting the object version.
            Using reader As IDataReader = Data.qryRENVATECProjectionItem_GetAll_Reader
                ' The collection must be filled completely inside the constructor, because the
                ' Using block closes the reader as soon as it exits.
                response = New DmpcItemCollection(reader)

                If Not getDisabledItems Then
                    ' Disabled items are removed after loading rather than filtered by the query.
                    response.RemoveDisabledItems()

                End If
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return response
    End Function

    Public Function GetAllWithCounters() As DmpcItemStatusCollection
        Dim response As DmpcItemStatusCollection = Nothing
        Try
            ' Loading the item from a data reader will go through when getting the object version.
            Using reader As IDataReader = Data.qryRENVATECProjectionItem_GetAllWithCounters_Reader
                ' A Nothing reader yields a Nothing result instead of an empty collection, so
                ' callers must check for it.
                If reader IsNot Nothing Then
                    response = New DmpcItemStatusCollection(reader)
                End If
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return response
    End Function

    Public Function CalculateRequired(ByVal item As DmpcItem, ByVal currentTime As DateTime, ByVal interval As Short) As Double
        ' The hold time in minutes marks when the next batch will be cooked or checked, and the
        ' required quantity must cover demand up to then.
        Dim comeBackTime As DateTime = currentTime.AddMinutes(item.HoldTime)
        ' Both times are snapped to interval keys, so demand is counted in whole intervals.
        Dim projected As Double = GetProjectedBetweenIntervals(item.ItemId, GetIntervalForTime(currentTime, interval), GetIntervalForTime(comeBackTime, interval))

        Dim drops As DmpcActionCollection = ProjectionActionService.GetByItemAndType(item.ItemId, "DROP", False, comeBackTime)
        ' Drops are filtered at the come-back time but rack-outs at the current time, so each
        ' collection is filtered against a different moment.
        drops.FilterDrops(comeBackTime)
        Dim rackOut As DmpcActionCollection = ProjectionActionService.GetByItemAndType(item.ItemId, "RACK OUT", False, comeBackTime)
        rackOut.FilterRackOuts(currentTime)

        Dim dropQuantities As Double = drops.TotalQuantity + rackOut.TotalQuantity
        ' Only the part of the expiring quantity that projected demand will not consume counts as
        ' extra need, for example waste 35 against projected 30 adds 5, and waste 20 adds nothing.
        Dim wasteQuantities As Double = Math.Max((drops.TotalWaste(comeBackTime, item) + rackOut.TotalWaste(comeBackTime, item)) - projected, 0)

        Dim adjustwaste As Double = item.AdjustedMinimumHoldQuantity

        ' For example projected 30, drops 10 plus rack-outs 5, extra waste 5 and an adjusted hold
        ' of 4 gives 30 - 15 + 5 + 4 = 24. A negative result is clamped to zero.
        Return Math.Max(projected - dropQuantities + wasteQuantities + adjustwaste, 0)

    End Function
    Public Function CalculateOnHand(ByVal item As DmpcItem, ByVal currentTime As DateTime, ByVal calculationTime As DateTime, ByVal interval As Short) As Double
        ' This overload leaves strict drop counting off, so drops are not filtered.
        Return CalculateOnHand(item, currentTime, calculationTime, interval, False)
    End Function

    Public Function CalculateOnHand(ByVal item As DmpcItem, ByVal currentTime As DateTime, ByVal calculationTime As DateTime, ByVal interval As Short, ByVal useStrictDropCounting As Boolean) As Double
        Dim returnVal As Double = 0
        Try
            ' The starting point is the tracked "OnHand" quantity up to the calculation time's
            ' "HH:mm"; the tracker returns 0 when no row exists.
            Dim CurrentOnHand As Double = ProjectionItemTrackerService.GetByItemAndType(item.ItemId, "OnHand", calculationTime.ToString("HH:mm"))
            Dim rackOuts As DmpcActionCollection = ProjectionActionService.GetByItemAndType(item.ItemId, "RACK OUT", False, calculationTime)
            Dim drops As DmpcActionCollection = ProjectionActionService.GetByItemAndType(item.ItemId, "DROP", False, calculationTime)
            If useStrictDropCounting = True Then
                drops.FilterDrops(calculationTime)

            End If
            Dim Projected As Double = 0
            Dim Wasted As Double = 0
            ' Demand and waste are only subtracted when looking ahead. For a calculation time at
            ' or before the current time, the result is on hand plus drops and rack-outs.
            If currentTime < calculationTime Then
                Projected = GetProjectedBetweenIntervals(item.ItemId, GetIntervalForTime(currentTime, interval), GetIntervalForTime(calculationTime, interval))
                Wasted = Math.Max(drops.TotalWaste(calculationTime, item) + rackOuts.TotalWaste(calculationTime, item) - Projected, 0)
            End If
            ' For example on hand 20, rack-outs 6, drops 10, projected 12, and waste of 15 leaving
            ' 3 after projection gives 20 + 6 + 10 - 12 - 3 = 21. The result is clamped to zero,
            ' and stays 0 if the policy swallows an error.
            returnVal = Math.Max(CurrentOnHand + rackOuts.TotalQuantity + drops.TotalQuantity - Projected - Wasted, 0)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return returnVal
    End Function

    Public Function InsertWaste(ByVal itemID As Integer, ByVal pollDate As Date, ByVal quantity As Double) As Integer
        ' Update database and handle exceptions
        Dim affectedRows As Integer = 0
        Try
            ' Stays 0 when the exception policy swallows a failure, so a failed insert looks the
            ' same as one that changed no rows.
            affectedRows = Data.qryRENVATECProjectionItem_InsertWaste(itemID, pollDate, quantity)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return affectedRows

    End Function

    Friend Class DatabaseProjectionItemData
        Implements IProjectionItemData

        Public Function qryRENVATECProjectionItem_GetAll_Reader() As IDataReader Implements BusinessObjects.IProjectionItemData.qryRENVATECProjectionItem_GetAll_Reader
            ' Each method forwards to the static item data-access call with fixed trailing
            ' arguments, and returns its result unchanged.
            Return ProjectionItemData.qryRENVATECProjectionItem_GetAll_Reader(Nothing)
        End Function

        Public Function qryRENVATECProjectionItem_GetAllWithCounters_Reader() As IDataReader Implements BusinessObjects.IProjectionItemData.qryRENVATECProjectionItem_GetAllWithCounters_Reader
            Return ProjectionItemData.qryRENVATECProjectionItem_GetAllWithCounters_Reader(Nothing)
        End Function

        Public Function qryRENVATECProjectionItem_GetByID_Reader(ByVal itemID As Integer) As IDataReader Implements BusinessObjects.IProjectionItemData.qryRENVATECProjectionItem_GetByID_Reader
            Return ProjectionItemData.qryRENVATECProjectionItem_GetByID_Reader(itemID, Nothing)
        End Function

        Public Function qryRENVATECProjectionItem_GetCookTime_Reader(ByVal itemID As Integer, ByVal quantity As Double) As IDataReader Implements BusinessObjects.IProjectionItemData.qryRENVATECProjectionItem_GetCookTime_Reader
            Return ProjectionItemData.qryRENVATECProjectionItem_GetCookTime_Reader(itemID, quantity, Nothing)
        End Function

        Public Function qryRENVATECProjectionItem_GetPLUCodeMappings(ByVal itemID As Integer, ByVal entityID As Long) As DataSet Implements BusinessObjects.IProjectionItemData.qryRENVATECProjectionItem_GetPLUCodeMappings
            Return ProjectionItemData.qryRENVATECProjectionItem_GetPLUCodeMappings(itemID, entityID, "table0", Nothing, Nothing, 0, False)
        End Function

        Public Function qryRENVATECProjectionItem_GetSalesAndMappings(ByVal lastSalesID As Long, ByVal startDate As Date, ByVal endDate As Date) As DataSet Implements BusinessObjects.IProjectionItemData.qryRENVATECProjectionItem_GetSalesAndMappings
            Return ProjectionItemData.qryRENVATECProjectionItem_GetSalesAndMappings(lastSalesID, startDate, endDate, "table0", Nothing, Nothing, 0, False)
        End Function

        Public Function qryRENVATECProjectionItem_InsertWaste(ByVal itemID As Integer, ByVal pollDate As Date, ByVal quantity As Double) As Integer Implements BusinessObjects.IProjectionItemData.qryRENVATECProjectionItem_InsertWaste
            Return ProjectionItemData.qryRENVATECProjectionItem_InsertWaste(itemID, pollDate, quantity, Nothing, 0, False)
        End Function
    End Class

End Module
