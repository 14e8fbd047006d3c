' Loads and saves alarm action settings through generated query wrappers, parsing each loaded
' setting's alarms after the read and unparsing them before each write. SaveAll opens one
' read-committed transaction and hands it to Save for every setting, so the batch is either
' committed as a whole or rolled back at the first failure. Errors pass to the "Service Policy"
' exception policy, which decides whether to rethrow.
Imports Brinofen.Data
Imports Brinofen.BusinessObjects
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling


Public Module AlarmActionSettingService
    Public Function ListAll() As AlarmActionSettingCollection
        Dim c As AlarmActionSettingCollection = Nothing

        Try
            Using reader As IDataReader = qryRENVATECProjectionAlarmActions_List_Reader(Nothing)
                c = New AlarmActionSettingCollection(reader)
                For Each setting As AlarmActionSetting In c
                    setting.ParseAlarms()
                Next
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ' Returns Nothing if the query fails and the policy swallows the error; if a ParseAlarms
        ' call fails, the partly parsed collection is returned.
        Return c
    End Function


    Public Sub SaveAll(alarmSettings As AlarmActionSettingCollection)
        Dim tran As System.Data.SqlClient.SqlTransaction
        tran = DataUtility.BeginTransaction("", IsolationLevel.ReadCommitted)
        Try
            For Each aa As AlarmActionSetting In alarmSettings
                Save(aa, tran)
            Next
            tran.Commit()
        Catch ex As Exception
            ' After the rollback, a swallowed error lets SaveAll return normally with nothing
            ' saved.
            tran.Rollback()
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The caller owns tran, so this method never commits or rolls it back, and a failure is
    ''' rethrown for the caller to roll back. Without tran, returns 0 when the policy handles a
    ''' failure without rethrowing.
    ''' </summary>
    Public Function Save(aa As AlarmActionSetting, tran As System.Data.SqlClient.SqlTransaction) As Integer
        ' Runs before the write, which sends AlarmsDelimited rather than the parsed alarms.
        aa.UnParseAlarms()
        Dim ret As Integer = 0
        With aa
            Try
                ret = qryRENVATECProjectionAlarmAction_InsertUpdate(.Action, .AlarmsDelimited, tran, 0, False)
                RENVATEC.Utilities.MxClientLogger.LogInfo("Saved alarm action settings to database.")
            Catch ex As Exception
                If tran IsNot Nothing OrElse ExceptionPolicy.HandleException(ex, "Service Policy") Then
                    Throw
                End If
            End Try
        End With
        Return ret
    End Function

End Module
