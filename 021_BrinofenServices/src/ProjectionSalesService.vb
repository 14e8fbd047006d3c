Imports Brinofen.BusinessObjects
Imports System.Data
Imports RENVATEC.Utilities
Imports Brinofen.Data
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling

Public Module ProjectionSalesService

    Public Property Data() As IProjectionItemData
        Get
            ' Created on first read. Assigning Nothing makes the next read build the
            ' database-backed default again.
            If _data Is Nothing Then
                _data = New ProjectionItemService.DatabaseProjectionItemData
            End If
            Return _data
        End Get
        Set(value As IProjectionItemData)
            _data = value
        End Set
    End Property
    Private _data As IProjectionItemData

#Region "Database Interaction"

    ''' <summary>Gets all sales and mapping information.</summary>
    ''' <param name="lastSalesID">Unique Id.</param>
    ''' <param name="startDate">Starting date.</param>
    ''' <param name="endDate">Ending date.</param>
    ''' <returns>Sale information if successful or null (Nothing) otherwise.</returns>
    Public Function GetSalesAndMappings(ByVal lastSalesID As Long, ByVal startDate As DateTime, ByVal endDate As DateTime) As DataSet

        Dim ds As DataSet = Nothing
        Try
            ds = Data.qryRENVATECProjectionItem_GetSalesAndMappings(lastSalesID, startDate, endDate)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
        End Try

        ' An invalid data set becomes Nothing, so callers test for Nothing rather than for an
        ' empty set.
        If ServicesUtility.DataSetValid(ds) Then
            Return ds
        Else
            Return Nothing
        End If

    End Function

#End Region

#Region "Projection Processing"

    ''' <summary>Goes through sales data performing the needed action on the projection item data.</summary>
    ''' <param name="currentProjection">Current projection.</param>
    ''' <param name="items">Collection of items to process.</param>
    ''' <param name="currentTime">Current time.</param>
    ''' <param name="ignoreBackOrders">True to ignore back orders, false otherwise.</param>
    ''' <returns>List of affected items.</returns>
    Public Function ProcessSales(ByVal currentProjection As DmpcProjection, ByVal items As DmpcItemCollection, ByVal currentTime As DateTime, ByVal ignoreBackOrders As Boolean) As List(Of Integer)

        Dim affectedItems As New List(Of Integer)
        Dim sales As DataSet = Nothing

        Try
            ' Passes the stored last sold ID, with the projection start and currentTime as the
            ' range.
            sales = GetSalesAndMappings(currentProjection.LastSoldId, currentProjection.StartTime, currentTime)

            If sales IsNot Nothing Then
                Dim table As DataTable = sales.Tables(0)
                Dim saleDate As DateTime
                Dim itemId As Integer
                Dim quantity As Double

                For Each row As DataRow In table.Rows
                    'flag the place to move off of at next poll
                    currentProjection.LastSoldId = CType(row("SalesMainID"), Integer)
                    saleDate = CType(row("PollDate"), DateTime)
                    itemId = CType(row("ItemID"), Integer)
                    ' Quantity sold is PollCount times Quantity. For example, 3 polls of a recipe
                    ' using 0.5 gives 1.5. A negative product is a substitution.
                    quantity = CType(row("PollCount"), Double) * CType(row("Quantity"), Double)

                    ' Zero quantities and items outside the collection are skipped. And does not
                    ' short-circuit, so Contains runs in both branches. Substituted items are
                    ' never added to the affected list.
                    If quantity > 0 And items.Contains(itemId) Then
                        If Not affectedItems.Contains(itemId) Then affectedItems.Add(itemId)
                        ProcessSale(items(itemId), quantity, saleDate, ignoreBackOrders)
                    ElseIf quantity < 0 And items.Contains(itemId) Then
                        ' handle substitution
                        ProcessSubstitution(itemId, quantity, ignoreBackOrders)
                    End If
                Next row
            End If

            ' save the state of the projection
            ProjectionService.SaveLastSold(currentProjection.LastSoldId, currentProjection.ProjectionId)

        Catch ex As Exception
            ' An exception skips SaveLastSold, so the stored ID stays as before while LastSoldId
            ' in memory may have moved. Tracker entries written for earlier rows are not undone
            ' here.
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
        End Try

        ' If the policy swallows an exception, the items affected before it are still returned.
        Return affectedItems

    End Function

    ''' <summary>Processes a sale.</summary>
    ''' <param name="item">Item being sold.</param>
    ''' <param name="quantity">Quantity on every poll (for recipes).</param>
    ''' <param name="actionTime">Time of the sale.</param>
    ''' <param name="ignoreBackOrders">True to ignore back orders, false otherwise.</param>
    Private Sub ProcessSale(ByVal item As DmpcItem, ByVal quantity As Double, ByVal actionTime As Date, ByVal ignoreBackOrders As Boolean)
        ' do not process zeros
        If quantity <> 0 Then
            ' no time should be given for the duration of any chops
            ProjectionItemTrackerService.Insert(item.ItemId, quantity, MxConstants.DATETIME_NULL, actionTime, "Sold")
            MxClientLogger.LogInfo("Added 'Sold' entry into item tracker. Item: {0}, Quantity: {1}, ActionTime: {2}", item.ItemId, quantity, actionTime)

            ' mark as having sold
            item.HasSold = True

            ' Update reduces on-hand by quantity; amount receives how much it actually took, as
            ' the warning below reports.
            Dim amount As Double = 0
            ProjectionItemTrackerService.Update(item.ItemId, quantity, False, amount)

            ' The shortfall becomes a back order. For example, selling 5 with 3 on hand records a
            ' back order of 2.
            If (ignoreBackOrders = False) AndAlso (amount < quantity) Then
                ' Since number of sales are greater than on-hand amount of the item, insert backorder number
                ProjectionItemTrackerService.Insert(item.ItemId, quantity - amount, MxConstants.DATETIME_NULL, actionTime, "BackOrder")
                MxClientLogger.LogWarning("Backorder created for item {0} and quantity {1}. Sale quantity {2} greater then on-hand level for the item. On-hand was reduced by {3}.", item.ItemId, quantity - amount, quantity, amount)
            End If
        End If

    End Sub

    ''' <summary>Inserts into the tracker subtracting the value of the substituted item.  Also adds the sold value.</summary>
    ''' <param name="itemId">Sold item ID.</param>
    ''' <param name="quantity">Amount sold.</param>
    ''' <param name="ignoreBackOrders">True to ignore back orders, false otherwise.</param>
    ''' <remarks>Substitution cannot handle chopped items.</remarks>
    Private Sub ProcessSubstitution(ByVal itemId As Integer, ByVal quantity As Double, ByVal ignoreBackOrders As Boolean)
        'Insert the sold item
        ProjectionItemTrackerService.Insert(itemId, quantity, Nothing, Date.Now, "Sold")

        ' Quantity is negative here, so both entries carry the negative amount. With back orders
        ' ignored, only the Sold entry is written. Unlike a sale, the time is Date.Now rather than
        ' the sale's PollDate.
        If ignoreBackOrders = False Then
            'Handles substitutions by adding items based on values being negative
            'while subtracts from the back up if necessary
            ProjectionItemTrackerService.Insert(itemId, quantity, Nothing, Date.Now, "OnHand")
            MxClientLogger.LogInfo("Processed substitution: Item: {0}, Quantity: {1}", itemId, quantity)
        End If

    End Sub

#End Region

End Module
