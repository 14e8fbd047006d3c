Imports Brinofen.BusinessObjects
Imports System.Data
Imports RENVATEC.Utilities
Imports Brinofen.Data
Imports Brinofen.Data.ProjectionData
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling

Public Module ProjectionService

#Region "Database Interaction"

    ''' <summary>This method gets everything about the current projection.  Exception to the rule of passing the key items used in table but
    ''' in this case we are only trying to get it by projection date or projectionID, which ever comes first.</summary>
    ''' <param name="projectionDate">Projection date.</param>
    ''' <returns>Projection object on success, null (Nothing) otherwise.</returns>
    Public Function GetByProjectionDate(ByVal projectionDate As Date) As DmpcProjection

        Dim ds As DataSet = Nothing
        Dim projection As DmpcProjection = Nothing

        Try
            ds = qryRENVATECProjection_GetByProjectionDate(projectionDate, "table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
        End Try

        ' An empty result throws NoDmpcProjectionException instead of returning Nothing. If the
        ' policy swallows a query failure, ds stays Nothing and this throw happens too.
        If ServicesUtility.DataSetHasRows(ds) Then
            ' Only the first row is used if several match.
            projection = New DmpcProjection(ds.Tables(0).Rows(0))
        Else
            Throw New NoDmpcProjectionException
        End If

        Return projection

    End Function

    ''' <summary>This methods saves the last time the projection was updated.</summary>
    ''' <param name="lastUpdate">Last update date.</param>
    ''' <param name="projectionID">Unique projection ID.</param>
    ''' <returns>The number of rows that are affected.</returns>
    Public Function SaveLastUpdate(ByVal lastUpdate As Date, ByVal projectionID As Integer) As Integer

        ' Stays -1 when the policy swallows a failure, so failure differs from zero rows updated.
        Dim updated As Integer = -1

        Try
            updated = qryRENVATECProjection_SaveLastUpdate(lastUpdate, projectionID, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
        End Try

        Return updated

    End Function

    ''' <summary>This method saves the last sold item.</summary>
    ''' <param name="lastSoldID">Unique identifier of the last sold item.</param>
    ''' <param name="projectionID">Unique projection ID.</param>
    ''' <returns>The number of rows that are affected.</returns>
    Public Function SaveLastSold(ByVal lastSoldID As Long, ByVal projectionID As Integer) As Integer

        ' Stays -1 if saving fails without a rethrow.
        Dim saved As Integer = -1

        Try
            saved = qryRENVATECProjection_SaveLastSold(lastSoldID, projectionID, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
        End Try

        Return saved

    End Function

    ''' <summary>Updates the "IsNew" property.</summary>
    ''' <param name="projectionID">Unique projection ID.</param>
    ''' <param name="isNew">Is new?</param>
    ''' <returns>Number of affected rows.</returns>
    Public Function UpdateIsNew(ByVal projectionID As Integer, ByVal isNew As Byte) As Integer

        ' Stays -1 if the update fails without a rethrow.
        Dim updated As Integer = -1

        Try
            updated = qryRENVATECProjection_UpdateIsNew(projectionID, isNew, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
        End Try

        Return updated

    End Function

#End Region

End Module
