' Loads pending employee changes for one entity from the employee_labor_xml action table, joined
' to employee_labor for details, into a DataSet that Helper then uploads. GetData queries through
' Helper.SqlCommand_List, so it must run while Helper's shared connection is open. SaveResult
' afterwards passes the same rows back to Helper.UpdateResult, which deletes or flags them by uid.
Imports System.Text
Imports Brinofen.POS.Common

Namespace MxCompris.Updates
Public Class EmployeeDetail
    Implements IDataUpdate

    Private _entityID As Long
    Private _updateData As DataSet

    Public Sub New(ByVal entityID As Long)
        _entityID = entityID
        _updateData = Nothing
    End Sub

    Public ReadOnly Property Type As Updates.UpdateType
        Get
            Return UpdateType.Employee
        End Get
    End Property

    ''' <summary>
    ''' Counts rows of the first table only, and is zero until GetData has filled the data.
    ''' </summary>
    Public ReadOnly Property ItemCount() As Integer
        Get
            If _updateData Is Nothing Then
                Return 0
            Else
                Return _updateData.Tables(0).Rows.Count
            End If
        End Get
    End Property

    Public ReadOnly Property Data As System.Data.DataSet
        Get
            Return _updateData
        End Get
    End Property

    ''' <summary>
    ''' Builds the query text and fills _updateData; after logging, returns False when the query
    ''' fails or yields no tables. The result table is named after Type, which gives "Employee".
    ''' </summary>
    Public Function GetData() As Boolean Implements Updates.IDataUpdate.GetData
        Dim sb As New StringBuilder(1024)
        Dim sqlError As String = String.Empty
        sb.AppendLine("select ")
        ' The entity id is written into the query as a literal column, so every row carries it.
        sb.AppendFormat("  {0} as [EntityID] {1}", _entityID, vbCrLf)
        sb.AppendLine(",	action.site_id as [StoreNumber]")
        sb.AppendLine(",	action.employee_id as [EmployeeNumber]")
        ' Operation 'D' is reported as Terminated; every other operation, including null, is
        ' reported as Active.
        sb.AppendLine(",	(case action.operation when 'D' then 'Terminated' else 'Active' end) as [Status]")
        sb.AppendLine(",	employee_labor.ssn as [SSN]")
        sb.AppendLine(",	employee_labor.security_code as [PosPswd]")
        ' A sex value of 0 gives Ms here and F below; any other value, including null from an
        ' unmatched join, gives Mr and M.
        sb.AppendLine(",	(case employee_labor.sex when 0 then 'Ms' else 'Mr' end) as Title")
        sb.AppendLine(",	employee_labor.first_name as FirstName")
        sb.AppendLine(",	employee_labor.middle_name as MiddleName")
        sb.AppendLine(",	employee_labor.last_name as LastName")
        sb.AppendLine(",	employee_labor.nickname as NickName")
        sb.AppendLine(",	employee_labor.address as Address1")
        sb.AppendLine(",	employee_labor.city as City")
        sb.AppendLine(",	employee_labor.state as State")
        sb.AppendLine(",	employee_labor.zip as PostCode")
        sb.AppendLine(",	employee_labor.telephone as Telephone")
        ' wage_type_id 1 yields IsSalary 1 and Permanent; every other value, null included, yields
        ' 0 and Casual.
        sb.AppendLine(",   (case employee_labor.wage_type_id when 1 then 1 else 0 end) as IsSalary")
        sb.AppendLine(",   (case employee_labor.wage_type_id when 1 then 'Permanent' else 'Casual' end) as EmployeeType")
        sb.AppendLine(",	(case employee_labor.sex when 0 then 'F' else 'M' end) as Sex")
        sb.AppendLine(",	action.operation as [Operation]")
        sb.AppendLine(",	action.update_status ")
        sb.AppendLine(",	action.uid ")
        sb.AppendLine(",	employee_labor.corporate_id ")
        sb.AppendLine(",	employee_labor.home_site_id ")
        sb.AppendLine(",	employee_labor.ethnic_group_id ")
        sb.AppendLine(",	employee_labor.edit_date ")
        sb.AppendLine(",	employee_labor.edit_time ")

        sb.AppendLine("from ")
        sb.AppendLine("	employee_labor_xml [action] with (nolock) ")
        ' The left join keeps action rows whose employee has no employee_labor row; their detail
        ' columns come back null.
        sb.AppendLine("left join employee_labor with (nolock)  ")
        sb.AppendLine("on	[action].employee_id=employee_labor.employee_id ")
        sb.AppendLine("where ")
        ' Only rows still at update_status 0 are selected, and ordering by uid sends them in uid
        ' order.
        sb.AppendFormat("	action.update_status={0} {1}", 0, vbCrLf)
        sb.AppendLine("order by ")
        sb.AppendLine("	action.uid ")

        If Not Helper.SqlCommand_List(sb.ToString, _
                                      Me.Type.ToString, _
                                      sqlError, _
                                      _updateData) Then
            modLiveLink.LogEvent(EventLogEntryType.Error, "(IXVEVIK) Failed getting EMPLOYEE_LABOR details. Error: {0}", sqlError)
            Return False
        End If

        If _updateData Is Nothing OrElse _updateData.Tables.Count <= 0 Then
            modLiveLink.LogEvent(EventLogEntryType.Error, "(IXVEVIK) Query to EMPLOYEE_LABOR table returned an invalid dataset")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Hands the loaded rows to Helper.UpdateResult keyed on uid; with nothing loaded, it returns
    ''' True without touching the table.
    ''' </summary>
    Public Function SaveResult(ByVal status As UpdateStatus) As Boolean Implements Updates.IDataUpdate.SaveResult
        Return Helper.UpdateResult(_updateData, "employee_labor_xml", "uid", status)
    End Function
End Class
End Namespace
