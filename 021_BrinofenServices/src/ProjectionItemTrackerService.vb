' Records and queries tracked item quantities, such as on-hand adjustments, backorders and waste,
' together with the freshness reports built from them. Unlike the other services, it calls
' ProjectionItemTrackerData directly, with no replaceable Data property. Each method passes its
' error to the "Service Policy" exception policy. When the policy does not rethrow, the method
' returns a fallback: -1 for row counts, 0 for quantities, and Nothing for datasets and dates.
Imports Brinofen.Data
Imports Brinofen.BusinessObjects
Imports RENVATEC.Utilities
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling

Public Module ProjectionItemTrackerService
    Public Function InsertOnHandAdjustment(ByVal itemID As Integer, ByVal currentQuanityOnHand As Integer, ByVal adjustedQuantityOnHand As Integer, ByVal holdTime As Integer, ByVal transactionTime As DateTime) As Integer
        Dim response As Integer
        ' A new on-hand count is stored as the difference from the current count, for example 12
        ' counted as 20 stores +8.
        Dim adjustment As Integer = adjustedQuantityOnHand - currentQuanityOnHand
        ' The entry expires a hold time after the transaction, for example 10:00 with a hold time
        ' of 30 gives 10:30.
        Dim expiry As DateTime = transactionTime.AddMinutes(holdTime)
        response = Insert(itemID, adjustment, expiry, transactionTime, "OnHand")
        ' The audit records the same difference and runs even when Insert returned -1 after a
        ' swallowed error.
        ProjectionAuditService.AuditEvent(itemID, ProjectionAuditService.ProjectionAuditEvents.SetOnHand, adjustment)
        Return response
    End Function

    Public Function Insert(ByVal itemID As Integer, ByVal quantity As Double, ByVal expiry As Date, ByVal transactionTime As DateTime, ByVal type As String) As Integer
        ' -1 marks a swallowed failure.
        Dim affectedRows As Integer = -1

        Try
            affectedRows = ProjectionItemTrackerData.qryRENVATECProjectionItemTracker_Insert(itemID, quantity, expiry, transactionTime, type, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
        End Try

        Return affectedRows
    End Function
    Public Function GetTotalByType(ByVal dmpcItemTrackerType As String) As Double
        Dim It As Double = 0
        Try
            It = ProjectionItemTrackerData.qryRENVATECProjectionItemTracker_TotalByType_Scalar(dmpcItemTrackerType, Nothing)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
        End Try
        Return It
    End Function
    Public Function GetOldestBackorder() As DateTime?
        Dim returnVal As DateTime?
        Try
            Using reader As IDataReader = ProjectionItemTrackerData.qryRENVATECProjectionItemTracker_OldestBackorder_Reader(Nothing)
                ' Nothing is returned both when there is no row and when the value is database
                ' null.
                If reader.Read AndAlso reader.IsDBNull(0) = False Then
                    returnVal = reader.GetDateTime(0)
                End If
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
        End Try
        Return returnVal
    End Function
    Public Function Update(ByVal itemID As Integer, ByVal quantity As Double, ByVal isBackorder As Boolean, ByRef numberUpdated As Double) As Integer
        Dim affectedRows As Integer = -1

        Try
            ' NumberUpdated is passed ByRef, so the data layer can return a count through it as
            ' well as through the return value.
            affectedRows = ProjectionItemTrackerData.qryRENVATECProjectionItemTracker_Update(itemID, quantity, isBackorder, numberUpdated, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
        End Try

        Return affectedRows
    End Function

    Public Function GetWasteQuantity(ByVal itemID As Integer, ByVal currentTime As Date) As Double
        Dim returnVal As Double = 0
        Try
            ' Only the quantity written into the ByRef argument is returned; the call's own return
            ' value is discarded. WasteExpired makes the same call with the same flag.
            ProjectionItemTrackerData.qryRENVATECProjectionItemTracker_WasteExpired(itemID, currentTime, False, returnVal, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return returnVal
    End Function

    Public Function WasteExpired(ByVal itemID As Integer, ByVal currentTime As Date, ByRef quantityWasted As Double) As Integer
        Dim returnVal As Integer = -1

        Try
            ' Returns the data layer's result code, while the wasted quantity reaches the caller
            ' through quantityWasted.
            returnVal = ProjectionItemTrackerData.qryRENVATECProjectionItemTracker_WasteExpired(itemID, currentTime, False, quantityWasted, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw

            End If
        End Try

        Return returnVal

    End Function
    Public Function Reset(ByVal keepTypes As String()) As Integer
        Dim returnVal As Integer = -1

        Try
            ' The kept types travel as one comma-separated string, for example {"OnHand", "Waste"}
            ' becomes "OnHand,Waste". A Nothing array makes String.Join throw, and that error goes
            ' to the policy.
            returnVal = ProjectionItemTrackerData.qryRENVATECProjectionItemTracker_Reset(String.Join(",", keepTypes), Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return returnVal
    End Function

    Public Function Reset() As Integer
        Dim returnVal As Integer = -1

        Try
            ' Passes Nothing where the other overload passes the list of kept types.
            returnVal = ProjectionItemTrackerData.qryRENVATECProjectionItemTracker_Reset(Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return returnVal
    End Function
    Public Function GetOnHand(ByVal itemID As Integer) As Double
        Dim data As DataSet = Nothing
        Try
            ' This overload uses its own on-hand query and reads the OnHand column. The overloads
            ' that take an interval read the "OnHand" type through GetByItemAndType instead.
            data = ProjectionItemTrackerData.qryRENVATECProjectionItemTracker_GetOnHand(itemID, "table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If DataSetHasRows(data) Then
            ' Only the first row is read; no rows gives 0.
            Return CDbl(data.Tables(0).Rows(0).Item("OnHand"))
        End If
        Return 0
    End Function
    Public Function GetOnHandDetails(ByVal itemID As Integer) As DataSet
        Dim data As DataSet = Nothing
        Try
            data = ProjectionItemTrackerData.qryRENVATECProjectionItemTracker_GetOnHandDetails(itemID, "table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        ' The whole dataset is returned only when DataSetValid accepts it; otherwise Nothing.
        If DataSetValid(data) Then
            Return data
        End If
        Return Nothing
    End Function
    Public Function ReportFresh() As DataSet

        Dim data As DataSet = Nothing
        Try

            data = ProjectionItemTrackerData.qryRENVATECProjectionItemTracker_ReportFresh("table0", Nothing, Nothing, 0, False)

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If DataSetValid(data) = True Then
            Return data
        End If
        Return Nothing

    End Function
    Public Function GetOnHand(ByVal itemID As Integer, ByVal toInterval As Date) As Double
        ' The date is reduced to its "HH:mm" time, so the day part is ignored.
        Return GetOnHand(itemID, toInterval.ToString("HH:mm"))
    End Function
    Public Function GetOnHand(ByVal itemID As Integer, ByVal toInterval As String) As Double

        Return GetByItemAndType(itemID, "OnHand", toInterval)

    End Function

    Public Function GetByItemAndType(ByVal itemID As Integer, ByVal type As String, ByVal toInterval As String) As Double
        Dim dSet As DataSet = Nothing
        Try
            dSet = ProjectionItemTrackerData.qryRENVATECProjectionItemTracker_GetByItemAndType(itemID, type, toInterval, "table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If DataSetHasRows(dSet) Then
            ' Missing data gives 0 here, while ProjectionDataService.GetProjectionTotalByInterval
            ' returns Double.MinValue for the same case.
            Return CDbl(dSet.Tables(0).Rows(0).Item("Quantity"))
        End If
        Return 0
    End Function

    Public Function ReportFreshAllPercentage() As DataSet
        '
        ' Gets all DayParts (Time of Day) and percentages.
        '
        Dim data As DataSet = Nothing
        Try
            data = ProjectionItemTrackerData.qryRENVATECProjectionItemTracker_ReportFreshAllPercentage("table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        ' Callers get Nothing rather than an invalid dataset.
        If DataSetValid(data) = True Then
            Return data
        End If
        Return Nothing
    End Function

    Public Function ReportFreshPercentage() As DataSet
        '
        ' Gets today's DayParet percentages.
        '
        Dim data As DataSet = Nothing
        Try
            data = ProjectionItemTrackerData.qryRENVATECProjectionItemTracker_ReportFreshPercentage("table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        ' As with the other reports, an invalid or missing result becomes Nothing.
        If DataSetValid(data) = True Then
            Return data
        End If
        Return Nothing
    End Function
End Module
