Imports RENVATEC.Utilities
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling

Imports Brinofen.BusinessObjects
Imports Brinofen.Data

''' <summary>
''' Projection Cooker Service
''' </summary>

Public Module ProjectionCookerService

    ''' <summary>
    ''' Runs the cooker query into a table named "table0" and passes on only a result that
    ''' DataSetValid accepts. If the query throws, ExceptionPolicy.HandleException is consulted
    ''' under "Service Policy". When it returns True, the bare Throw rethrows the original exception
    ''' with its stack trace. When it returns False, the error is swallowed and resultSet stays
    ''' Nothing.
    ''' </summary>
    Public Function GetAll() As DataSet

        Dim returnValue As DataSet = Nothing
        Dim resultSet As DataSet = Nothing

        Try

            resultSet = ProjectionCookerData.qryRENVATECProjectionCooker_GetAll("table0", Nothing, Nothing, 0, False)

        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try

        ' Callers get Nothing both for a failed query and for a result DataSetValid rejects.
        If (ServicesUtility.DataSetValid(resultSet)) Then
            returnValue = resultSet
        Else
            returnValue = Nothing
        End If

        Return returnValue

    End Function

    ''' <summary>
    ''' This is pure arithmetic with no data access. Because backOrder defaults to 0, a two-argument
    ''' call is just required minus on-hand. For example, required 4 and on-hand 1.5 give 2.5, which
    ''' is rounded up to 3.
    ''' </summary>
    Public Function GetQuantityToCook(ByVal required As Double, ByVal currentOnHand As Double, Optional ByVal backOrder As Double = 0) As Double

        ' Example: required 10.2, backorder 2 and on-hand 5 give 7.2, rounded up to 8. When
        ' on-hand exceeds demand the result is negative, and Ceiling rounds toward zero (-2.5
        ' becomes -2).
        Return Math.Ceiling(required + backOrder - currentOnHand)

    End Function

    ''' <summary>
    ''' Uses the same query, policy and validity pattern as GetAll, passing the item and both times
    ''' to the query. GetCooker depends on this result: it reads the Capacity, CookerID and TimeSlot
    ''' columns from the first row of the first table.
    ''' </summary>
    Public Function GetAvailableByItem(ByVal itemID As Integer, ByVal requiredTime As Date, ByVal currentTime As Date) As DataSet

        Dim returnValue As DataSet = Nothing
        Dim resultSet As DataSet = Nothing

        Try

            resultSet = ProjectionCookerData.qryRENVATECProjectionCooker_GetAvailableByItem(itemID, requiredTime, currentTime, "table0", Nothing, Nothing, 0, False)

        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try

        If (ServicesUtility.DataSetValid(resultSet)) Then
            returnValue = resultSet
        Else
            returnValue = Nothing
        End If

        Return returnValue

    End Function

    ''' <summary>
    ''' Reads cook time from the item data layer rather than the cooker data layer, passing both the
    ''' item and the quantity to the query. Only the CookTime column of the first row is used.
    ''' </summary>
    Public Function GetCookTime(ByVal itemID As Integer, ByVal quantity As Double) As Double

        Dim returnValue As Double
        Dim resultSet As DataSet = Nothing

        Try

            resultSet = ProjectionItemData.qryRENVATECProjectionItem_GetCookTime(itemID, quantity, "table0", Nothing, Nothing, 0, False)

        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try

        ' 0 is returned both when no row is found and when the query fails and is swallowed.
        If (ServicesUtility.DataSetHasRows(resultSet)) Then
            returnValue = CDbl(resultSet.Tables(0).Rows(0)("CookTime"))
        Else
            returnValue = 0
        End If

        Return returnValue

    End Function

    ''' <summary>
    ''' Turns the first table of the flavour query into a string array. Nothing means the result was
    ''' rejected or the query failed, while an empty array means the query succeeded with no rows.
    ''' </summary>
    Public Function GetFlavours() As String()

        Dim returnValue As String() = Nothing
        Dim resultSet As DataSet = Nothing

        Try

            resultSet = ProjectionCookerData.qryRENVATECProjectionCooker_GetFlavours("table0", Nothing, Nothing, 0, False)

        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try

        If (ServicesUtility.DataSetValid(resultSet)) Then

            ' With zero rows the upper bound is -1, giving an empty array rather than Nothing.
            Dim projectionItemArray(resultSet.Tables(0).Rows.Count - 1) As String

            ' The row index maps directly to the array index, so the array keeps the order in
            ' which the query returned the rows.
            For index As Integer = 0 To resultSet.Tables(0).Rows.Count - 1
                ' Only the first column of each row is read.
                projectionItemArray(index) = resultSet.Tables(0).Rows(index).Item(0).ToString()
            Next

            returnValue = projectionItemArray

        Else
            returnValue = Nothing
        End If

        Return returnValue

    End Function

    ''' <summary>
    ''' The -1 initial value survives only when the policy swallows an exception. Otherwise the data
    ''' layer's return value is passed back unchanged. ResetUseCount, SetInUse and SetStatus follow
    ''' the same rule, so -1 is the service-level failure marker for all four.
    ''' </summary>
    Public Function IncreaseUseCount(ByVal cookerID As Integer) As Integer

        Dim returnValue As Integer = -1

        Try

            returnValue = ProjectionCookerData.qryRENVATECProjectionCooker_IncreaseUseCount(cookerID, Nothing, 0, False)

        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Takes no cooker ID, so at this layer the reset is not limited to a single cooker.
    ''' </summary>
    Public Function ResetUseCount() As Integer

        Dim returnValue As Integer = -1

        Try

            returnValue = ProjectionCookerData.qryRENVATECProjectionCooker_ResetUseCount(Nothing, 0, False)

        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Passes the in-use flag for one cooker to the data layer and returns its result, or -1 if the
    ''' error was swallowed.
    ''' </summary>
    Public Function SetInUse(ByVal cookerID As Integer, ByVal inuse As Boolean) As Integer

        Dim returnValue As Integer = -1

        Try

            returnValue = ProjectionCookerData.qryRENVATECProjectionCooker_SetInUse(cookerID, inuse, Nothing, 0, False)

        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' The status flag and the flavour are written in one data call, so a caller that changes the
    ''' status must also supply a flavour.
    ''' </summary>
    Public Function SetStatus(ByVal cookerID As Integer, ByVal status As Boolean, ByVal flavour As String) As Integer

        Dim returnValue As Integer = -1

        Try

            returnValue = ProjectionCookerData.qryRENVATECProjectionCooker_SetStatus(cookerID, status, flavour, Nothing, 0, False)

        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Picks a cooker by calling GetAvailableByItem and taking the first row. A query failure that
    ''' the policy swallows therefore also ends in -1. Which cooker comes first depends on the order
    ''' the query returns its rows. Capacity and alternateTimeSlot are passed ByRef and are written
    ''' only together with the ID.
    ''' </summary>
    Public Function GetCooker(ByVal itemID As Integer, ByVal requiredTime As Date, ByVal currentTime As Date, ByRef capacity As Double, ByRef alternateTimeSlot As Date) As Integer

        Dim returnValue As Integer = -1

        Dim availableCookers As DataSet = GetAvailableByItem(itemID, requiredTime, currentTime)

        ' With no available cooker this returns -1 and leaves capacity and alternateTimeSlot
        ' unchanged, so callers must test the ID before using them.
        If (Not availableCookers Is Nothing) Then

            With availableCookers.Tables(0)

                If (.Rows.Count() > 0) Then
                    ' The value is converted to Decimal first and then to Double before it is
                    ' stored in the ByRef capacity.
                    capacity = Convert.ToDouble(CDec(.Rows(0)("Capacity")))
                    returnValue = CInt(.Rows(0)("CookerID"))
                    ' A null TimeSlot becomes DATETIME_NULL.
                    alternateTimeSlot = MxDataUtility.DateTimeValue(.Rows(0)("TimeSlot"), MxConstants.DATETIME_NULL)
                End If

            End With

        End If

        Return returnValue

    End Function

    ''' <summary>
    ''' Returns a DataRow that still belongs to its DataTable, so callers read the last-use columns
    ''' from it by name.
    ''' </summary>
    Public Function GetLastUseTime(ByVal cookerID As Integer) As DataRow

        Dim returnValue As DataRow = Nothing
        Dim resultSet As DataSet = Nothing

        Try

            resultSet = ProjectionCookerData.qryRENVATECProjectionCooker_GetLastUseTime(cookerID, "table0", Nothing, Nothing, 0, False)

        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try

        If (ServicesUtility.DataSetHasRows(resultSet)) Then

            ' Only the first row is returned. The result is Nothing when there are no rows.
            returnValue = resultSet.Tables(0).Rows(0)

        Else
            returnValue = Nothing
        End If

        Return returnValue

    End Function

    ''' <summary>
    ''' The reader is opened inside Using and is disposed when the block ends. The
    ''' ProjectionCookerTimeList constructor must therefore read everything it needs before it
    ''' returns. If the policy swallows an exception, the result is Nothing.
    ''' </summary>
    Public Function GetCookerTimes() As Brinofen.BusinessObjects.ProjectionCookerTimeList

        Dim cookerTimeList As Brinofen.BusinessObjects.ProjectionCookerTimeList = Nothing

        Try

            Using reader As IDataReader = ProjectionCookerData.qryRENVATECProjectionCookerTimes_SelectAll_Reader(Nothing)

                cookerTimeList = New Brinofen.BusinessObjects.ProjectionCookerTimeList(reader)

            End Using

        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try

        Return cookerTimeList

    End Function

    Public Function GetCookerTime(ByVal cookerId As Integer, ByVal itemid As Integer) As Brinofen.BusinessObjects.ProjectionCookerTime

        Dim cookerTime As Brinofen.BusinessObjects.ProjectionCookerTime = Nothing

        Try

            ' The argument order differs from this method's signature. The data call takes the
            ' item ID first and then the cooker ID.
            Using reader As IDataReader = ProjectionCookerData.qryRENVATECProjectionCookerTime_Select_Reader(itemid, cookerId, Nothing)

                ' The reader is disposed once the Using block ends. The ProjectionCookerTime
                ' object must therefore take its values from the reader inside its constructor.
                cookerTime = New Brinofen.BusinessObjects.ProjectionCookerTime(reader, True)

            End Using

        Catch ex As Exception

            If (ExceptionPolicy.HandleException(ex, "Service Policy")) Then
                Throw
            End If

        End Try

        ' Nothing is returned when the query fails and the policy swallows the error.
        Return cookerTime

    End Function

End Module
