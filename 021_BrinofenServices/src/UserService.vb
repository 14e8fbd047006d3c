Imports System.Web.Security
Imports System.Web
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Imports RENVATEC.Utilities
Imports Brinofen.BusinessObjects
Imports Brinofen.Data
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling
''' <summary>
''' Static service layer over the user data queries: each public method calls one data-layer query,
''' or a short chain of them, and returns the result as a business object, a list, a DataSet, a
''' first DataRow or a scalar. Nearly every query call sits in a Try block whose exceptions go to
''' the Enterprise Library "Service Policy"; when the policy does not ask for a rethrow, the error
''' is swallowed and the method returns its starting value, such as Nothing, 0, -1 or Long.MinValue.
''' Several writes clear the LabourEmployee reference cache afterwards, and inserts, updates and
''' user-name changes write audit entries. ValidateUser, ChangePassword and AddUserDetailed_Extra
''' run passwords through HashEncrypt after lowercasing and trimming, while the sign-in helpers near
''' the end defer to the ASP.NET Membership provider.
''' </summary>
Public Class UserService

#Region "Business Users"

#Region "Property Methods"

    ''' <summary>
    ''' Loads one user by user name, then fills the permission, culture and web-site host through
    ''' GetExtraProperties; returns Nothing when the query yields no row.
    ''' </summary>
    Public Shared Function GetByUserName(ByVal userName As String) As BusinessUser
        Dim bu As BusinessUser = Nothing
        Try
            Using r As IDataReader = qryRENVATECUser_GetByUserName_Reader(userName, Nothing)
                ' Only the first row is read; any further rows for the same name are discarded
                ' when the Using block disposes the reader.
                If r.Read() Then
                    bu = New BusinessUser(r)
                    'extended property code
                    GetExtraProperties(bu)
                    'extended property code
                End If
            End Using
        Catch ex As Exception
            ' HandleException applies the "Service Policy" configuration and returns True when
            ' that policy wants the original exception rethrown, which the bare Throw does with
            ' its stack trace kept.
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return bu
    End Function
    ''' <summary>
    ''' Same flow as GetByUserName but keyed on the numeric user id; UpdateByUserID and
    ''' UpdateUserName use it to take before and after snapshots for their audit messages.
    ''' </summary>
    Public Shared Function GetByUserID_Reader(ByVal userID As Long) As BusinessUser
        Dim u As BusinessUser = Nothing
        Try
            Using r As IDataReader = qryRENVATECUser_GetByUserID_Reader(userID, Nothing)
                If r.Read Then
                    u = New BusinessUser(r)
                    'extended property code
                    GetExtraProperties(u)
                    'extended property code
                End If
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return u
    End Function
    ''' <summary>
    ''' Reads the same user-id query as GetByUserID_Reader but maps the row to a FullUser and skips
    ''' GetExtraProperties, so no permission, culture or web-site lookups are made.
    ''' </summary>
    Public Shared Function GetFullUserByUserID(ByVal userID As Long) As FullUser
        Dim u As FullUser = Nothing
        Try
            Using r As IDataReader = qryRENVATECUser_GetByUserID_Reader(userID, Nothing)
                If r.Read Then
                    u = New FullUser(r)
                End If
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return u
    End Function

    ''' <summary>
    ''' A third mapping of the user-id query, here into an Employee built with its flag set to True;
    ''' no further lookups follow.
    ''' </summary>
    Public Shared Function GetEmployeeByUserID(ByVal userID As Long) As Employee
        Dim e As Employee = Nothing
        Try
            Using r As IDataReader = qryRENVATECUser_GetByUserID_Reader(userID, Nothing)
                If r.Read() Then
                    e = New Employee(r, True)
                End If
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return e
    End Function
    'qryRENVATECUserCheckUniques
    Public Shared Function CheckUniques(ByVal userName As String) As DataRow
        Dim r As DataRow
        Dim ds As DataSet = Nothing
        Try
            ds = qryRENVATECUser_CheckUniques(userName, "table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If DataSetHasRows(ds) Then
            r = ds.Tables(0).Rows(0)
        Else : r = Nothing
        End If
        Return r
    End Function
#Region "Authentication"
    ''' <summary>
    ''' Resolves an employee number within one entity to its EmployeeID through the first row of
    ''' ListByEmployeeNumber; returns 0 when no row comes back or when LongValue falls back to its
    ''' default of 0.
    ''' </summary>
    Public Shared Function GetEmployeeIDByEmployeeNumber(ByVal employeeNumber As String, ByVal entityId As Long) As Long
        Dim employeeId As Long
        Dim dsUser As DataSet = Nothing
        Try
            dsUser = ListByEmployeeNumber(employeeNumber, entityId)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ' dsUser is already Nothing when ListByEmployeeNumber rejected the result through
        ' DataSetValid, and GetFirstRow receives it as it is.
        Dim dr As DataRow = ServicesUtility.GetFirstRow(dsUser)
        If dr IsNot Nothing Then
            employeeId = MxDataUtility.LongValue(dr("EmployeeID"), 0)
        Else
            employeeId = 0
        End If

        Return employeeId
    End Function

    ''' <summary>
    ''' Creates a new user
    ''' </summary>
    Public Shared Function AddUserDetailed( _
        ByVal nameFirst As String, _
        ByVal nameLast As String, _
        ByVal nameMiddle As String, _
        ByVal status As String, _
        ByVal title As String, _
        ByVal division As Long, _
        ByVal department As Long, _
        ByVal jobTitle As Long, _
        ByVal team As Long, _
        ByVal [Type] As String, _
        ByVal since As String, _
        ByVal birthday As String, _
        ByVal phone As String, _
        ByVal mobile As String, _
        ByVal fax As String, _
        ByVal email As String, _
        ByVal address1 As String, _
        ByVal address2 As String, _
        ByVal city As String, _
        ByVal state As String, _
        ByVal postCode As String, _
        ByVal country As String, _
        ByVal mailAddress1 As String, _
        ByVal mailAddress2 As String, _
        ByVal mailCity As String, _
        ByVal mailState As String, _
        ByVal mailPostCode As String, _
        ByVal mailCountry As String, _
         ByVal entityID As Long, _
        ByVal username As String, _
        ByVal password As String, _
        ByVal employeeNumber As String, _
        ByVal emergencyContact As String, _
        ByVal emergencyRelationship As String, _
        ByVal emergencyPhone As String, _
        ByVal emergencyMobile As String, _
        ByVal badgeNo As String, _
        ByVal driverLicence As String, _
        ByVal cultureId As Long, _
        ByVal currentUser As BusinessUser, _
        Optional ByVal posClockID As String = "", _
        Optional ByVal ownerEmployeeNumber As String = "", _
        Optional ByVal ssn As String = "", _
        Optional ByVal posIdName As String = "" _
        ) As Long

        Dim ds As DataSet = Nothing
        Dim errorMessage As String

        Try
            ' The insert takes every field positionally in parameter order, then the table name
            ' "tbEntity" and four fixed arguments, so adding or moving a field means changing this
            ' call and the query signature together.
            ds = qryRENVATECUser_InsertDetails( _
                nameFirst, _
                nameLast, _
                nameMiddle, _
                status, _
                title, _
                division, _
                department, _
                jobTitle, _
                team, _
                [Type], _
                since, _
                birthday, _
                phone, _
                mobile, _
                fax, _
                email, _
                address1, _
                address2, _
                city, _
                state, _
                postCode, _
                country, _
                mailAddress1, _
                mailAddress2, _
                mailCity, _
                mailState, _
                mailPostCode, _
                mailCountry, _
                entityID, _
                username, _
                password, _
                employeeNumber, _
                emergencyContact, _
                emergencyRelationship, _
                emergencyPhone, _
                emergencyMobile, _
                badgeNo, _
                driverLicence, _
                cultureId, _
                posClockID, _
                ownerEmployeeNumber, _
                ssn, _
                posIdName, _
                "tbEntity", _
                Nothing, _
                Nothing, _
                0, _
                False _
                )
        Catch ex As Exception

            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ' The new user id is read from the "keycolumn" field of the first returned row; with no
        ' row the method returns 0 and writes no audit entry and clears no cache.
        Dim r As DataRow = ServicesUtility.GetFirstRow(ds)
        Dim result As Long
        If r Is Nothing Then
            result = 0
        Else
            ' The cast, audit and cache clear have their own Try, so a swallowed failure here
            ' still returns the id when the cast had already succeeded, and 0 when the cast itself
            ' failed.
            Try
                result = CLng(r.Item("keycolumn"))
                ' errorMessage carries the audit detail text, e.g. "Username=jsmith,
                ' EmployeeNumber=E17, Name=John Smith, UserID=42".
                errorMessage = String.Format("Username={0}, EmployeeNumber={1}, Name={2} {3}, UserID={4}", username, employeeNumber, nameFirst, nameLast, result)
                AuditService.Audit(New AuditableItem(AuditService.GetStandardAuditItem(AuditItem.AuditCategory.SystemAdmin, AuditItem.AuditEvent.SystemEmployeeInserted, "New User Inserted", errorMessage, entityID, Nothing), Nothing), False, Nothing)

                ' The cache is cleared only after the audit call returns, so later reads of
                ' LabourEmployee reference data are rebuilt with the new user included.
                ReferenceDataService.ClearCache(ReferenceDataService.ReferenceCacheKey.LabourEmployee)


            Catch ex As Exception
                If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                    Throw
                End If
            End Try
        End If
        Return result
    End Function


    ''' <summary>
    ''' Inserts a user with typed dates and point-of-sale fields in one call, optionally inside the
    ''' caller's SqlTransaction, then writes a "Security" audit log line and clears the
    ''' LabourEmployee cache.
    ''' </summary>
    Public Shared Function AddUserDetailed_Extra( _
      ByVal nameFirst As String, _
      ByVal nameLast As String, _
      ByVal nameMiddle As String, _
      ByVal status As String, _
      ByVal title As String, _
      ByVal division As Long, _
      ByVal department As Long, _
      ByVal jobTitle As Long, _
      ByVal team As Long, _
      ByVal [Type] As String, _
      ByVal since As Date, _
      ByVal birthday As Date, _
      ByVal phone As String, _
      ByVal mobile As String, _
      ByVal fax As String, _
      ByVal email As String, _
      ByVal address1 As String, _
      ByVal address2 As String, _
      ByVal city As String, _
      ByVal state As String, _
      ByVal postCode As String, _
      ByVal country As String, _
      ByVal mailAddress1 As String, _
      ByVal mailAddress2 As String, _
      ByVal mailCity As String, _
      ByVal mailState As String, _
      ByVal mailPostCode As String, _
      ByVal mailCountry As String, _
    ByVal entityID As Long, _
      ByVal username As String, _
      ByVal password As String, _
      ByVal employeeNumber As String, _
      ByVal emergencyContact As String, _
      ByVal emergencyRelationship As String, _
      ByVal emergencyPhone As String, _
      ByVal emergencyMobile As String, _
      ByVal POSIDName As String, _
      ByVal POSPassword As String, _
      ByVal employeeID As Long, _
      ByVal socialSecurityNumber As String, _
      ByVal POSClockId As String, _
      Optional ByVal currentUser As BusinessUser = Nothing, _
      Optional ByVal transaction As SqlClient.SqlTransaction = Nothing _
      ) As Long
        ' userID stays 0 unless the insert call, which receives it after the point-of-sale fields,
        ' assigns the new id to it; that variable is what the method returns.
        Dim userID As Long = 0
        Dim user As String
        Dim userFullName As String
        Dim details As String
        ' The password is lowercased, then trimmed, then hashed, so "  Secret " and "secret"
        ' produce the same stored value; ValidateUser and ChangePassword apply the same three
        ' steps, which keeps stored and checked values comparable.
        password = HashEncrypt(Trim(password.ToLower))

        Try
            qryRENVATECUser_InsertDetails_Extra( _
               nameFirst, _
                nameLast, _
                nameMiddle, _
                status, _
                title, _
                division, _
                department, _
                jobTitle, _
                team, _
                [Type], _
                since, _
                birthday, _
                phone, _
                mobile, _
                fax, _
                email, _
                address1, _
                address2, _
                city, _
                state, _
                postCode, _
                country, _
                mailAddress1, _
                mailAddress2, _
                mailCity, _
                mailState, _
                mailPostCode, _
                mailCountry, _
                entityID, _
                username, _
                password, _
                employeeNumber, _
                emergencyContact, _
                emergencyRelationship, _
                emergencyPhone, _
                emergencyMobile, _
                POSIDName, _
                POSPassword, _
                employeeID, _
                socialSecurityNumber, _
                POSClockId, _
                userID, _
                transaction, _
                0, _
                False)

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ' This audit step runs whenever the insert did not rethrow; without a currentUser both the
        ' user name and the full name are recorded as "Unknown".
        user = "Unknown"
        userFullName = "Unknown"
        If currentUser IsNot Nothing Then
            user = currentUser.UserName
            userFullName = currentUser.FullName
        End If
        ' The comma-separated name list is written in the same order as the values that follow, so
        ' both must change together; the password and POSPassword slots receive "###" in place of
        ' their values, and socialSecurityNumber and POSClockId are left out of the details.
        details = General.BuildKeyValueString("nameFirst, nameLast, nameMiddle, status, title, division, department, jobTitle, team, Type, since, birthday, phone, mobile, fax, email, address1, address2, city, state, postCode, country, mailAddress1, mailAddress2, mailCity, mailState, mailPostCode, mailCountry, entityID, username, password, employeeNumber, emergencyContact, emergencyRelationship, emergencyPhone, emergencyMobile, POSIDName, POSPassword, employeeID, userID", _
              nameFirst, nameLast, nameMiddle, status, title, division, department, jobTitle, team, [Type], since, birthday, phone, mobile, fax, email, address1, address2, city, state, postCode, country, mailAddress1, mailAddress2, mailCity, mailState, mailPostCode, mailCountry, entityID, username, "###", employeeNumber, emergencyContact, emergencyRelationship, emergencyPhone, emergencyMobile, POSIDName, "###", employeeID, userID)
        ' The entry goes in under category "Security" with action "Insert New User", prefixed with
        ' "Details: ", and names the acting user recorded above.
        AuditLogService.Insert(Date.Now, "Security", "Insert New User", "Details: " & details, 1.0R, 0.0R, user, userFullName, "")
        ReferenceDataService.ClearCache(ReferenceDataService.ReferenceCacheKey.LabourEmployee)

        Return userID
    End Function


    ''' <summary>
    ''' Returns the rows for an employee number within one entity as a "tbUser" DataSet, or Nothing
    ''' when DataSetValid rejects the result.
    ''' </summary>
    Public Shared Function ListByEmployeeNumber(ByVal employeeNumber As String, ByVal entityId As Long) As DataSet
        Dim get_Result As DataSet = Nothing

        Try

            get_Result = qryRENVATECUser_GetByEmployeeNumber(employeeNumber, entityId, "tbUser", Nothing, Nothing, 0, False)

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If DataSetValid(get_Result) Then
            Return get_Result
        Else : Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Same shape as ListByEmployeeNumber but keyed on the employee id alone, with no entity
    ''' argument.
    ''' </summary>
    Public Shared Function ListByEmployeeID(ByVal employeeID As Long) As DataSet
        Dim get_Result As DataSet = Nothing

        Try

            get_Result = qryRENVATECUser_GetByEmployeeID(employeeID, "tbUser", Nothing, Nothing, 0, False)

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If DataSetValid(get_Result) Then
            Return get_Result
        Else : Return Nothing
        End If

    End Function


#End Region

#End Region

#End Region

#Region "Retrieve User"

    'qryRENVATECUserGetByID
    Public Shared Function GetByEmployeeID(ByVal employeeID As Long) As BusinessUser
        ' Maps the first row for an employee id to a BusinessUser; unlike GetByUserName it does
        ' not call GetExtraProperties, so permission, culture and web-site host are left as the
        ' constructor set them.
        Dim u As BusinessUser = Nothing
        Try
            Using r As IDataReader = qryRENVATECUser_GetByEmployeeID_Reader(employeeID, Nothing)
                If r.Read Then
                    u = New BusinessUser(r)
                End If
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return u
    End Function

    'qryRENVATECUserGetByID
    Public Shared Function GetEmployeeByEmployeeID(ByVal employeeID As Long) As Employee
        ' Same employee-id query as GetByEmployeeID, mapped instead to an Employee built with its
        ' flag set to True.
        Dim e As Employee = Nothing
        Try
            Using r As IDataReader = qryRENVATECUser_GetByEmployeeID_Reader(employeeID, Nothing)
                If r.Read Then
                    e = New Employee(r, True)
                End If
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return e
    End Function


    ''' <summary>
    ''' Writes ds back through the employee-id update and returns its result, or -1 when the update
    ''' failed without a rethrow; the cache is cleared only after the update call returns, so a
    ''' failed update leaves the cache as it was.
    ''' </summary>
    Public Shared Function UpdateByEmployeeID(ByVal employeeID As Long, ByVal ds As DataSet) As Integer
        Dim result As Integer = -1
        Try
            result = Update_qryRENVATECUser_GetByEmployeeID(employeeID, ds, "tbUser", Nothing)
            ReferenceDataService.ClearCache(ReferenceDataService.ReferenceCacheKey.LabourEmployee)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Employee-number counterpart of UpdateByEmployeeID that also clears the cache on success;
    ''' being a Sub, it gives callers no row count.
    ''' </summary>
    Public Shared Sub UpdateByEmployeeNumber(ByVal employeeNumber As String, ByVal entityId As Long, ByVal ds As DataSet)

        Try
            Update_qryRENVATECUser_GetByEmployeeNumber(employeeNumber, entityId, ds, "tbUser", Nothing)
            ReferenceDataService.ClearCache(ReferenceDataService.ReferenceCacheKey.LabourEmployee)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Builds "FirstName LastName" from the first row matching the POS id name in the entity;
    ''' StringValue falls back to String.Empty for either part, and the Trim removes the leftover
    ''' space, e.g. only "Ann" gives "Ann" rather than "Ann ". No matching row gives String.Empty.
    ''' </summary>
    Public Shared Function GetClerkNameByPOSIDName( _
     ByVal entityId As Long, _
     ByVal posIdName As String _
    ) As String
        Dim clerkName As String = String.Empty
        Dim ds As DataSet = Nothing

        Try
            ds = qryRENVATECUser_GetByPOSIDName(entityId, posIdName, "tbUser", Nothing, Nothing, 0, False)

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Dim stringValue As String
        Dim r As DataRow = ServicesUtility.GetFirstRow(ds)
        If r IsNot Nothing Then
            stringValue = String.Format("{0} {1}", MxDataUtility.StringValue(r.Item("FirstName"), String.Empty), MxDataUtility.StringValue(r.Item("LastName"), String.Empty))
            clerkName = stringValue.Trim()
        End If

        Return clerkName
    End Function

    ''' <summary>
    ''' Returns the UserID of the first row matching the POS id name, or Long.MinValue when nothing
    ''' matches; Long.MinValue is also the value SendStaffUpdateToIPosByEntityId checks for and
    ''' skips on entity ids.
    ''' </summary>
    Public Shared Function GetUserByPOSIDName(ByVal entityId As Long, ByVal posIDName As String) As Long
        Dim userID As Long = Long.MinValue
        Dim ds As DataSet = Nothing

        Try
            ds = qryRENVATECUser_GetByPOSIDName(entityId, posIDName, "tbUser", Nothing, Nothing, 0, False)

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If DataSetHasRows(ds) Then
            userID = MxDataUtility.LongValue(ds.Tables(0).Rows(0).Item("UserID"))
        End If

        Return userID

    End Function


#End Region

#Region "User Group"

    ''' <summary>
    ''' Adds the GroupName of each row for the user name; the list is created before the query runs,
    ''' so callers get an empty list rather than Nothing when the user has no rows.
    ''' </summary>
    Public Shared Function GetRolesByUserName(ByVal userName As String) As List(Of String)

        Dim rolesList As List(Of String) = New List(Of String)()
        Try
            Using r As IDataReader = qryRENVATECGroupUser_ListByUserName_Reader(userName, Nothing)
                While r.Read
                    rolesList.Add(CType(r("GroupName"), String))
                End While
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return rolesList
    End Function

#End Region

#Region "Users Related To Entity"

    ''' <summary>
    ''' Returns the entity's users from the termination-flag query, built from the whole reader, or
    ''' Nothing only when the query failed and the policy swallowed the error.
    ''' </summary>
    Public Shared Function GetUserList(ByVal entityID As Long, ByVal includeTerminated As Boolean) As BusinessUserList
        Dim bul As BusinessUserList = Nothing
        ' The Boolean is sent to the query as 1 for True and 0 for False.
        Dim iTerminationFlag As Integer = If(includeTerminated = True, 1, 0)
        Try

            Using r As IDataReader = qryRENVATECUser_GetByEntityID_TerminationFlag_Reader(entityID, iTerminationFlag, Nothing)
                bul = New BusinessUserList(r)
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return bul
    End Function

    ''' <summary>
    ''' Overload without the termination flag; it uses a separate query keyed only on the entity id,
    ''' the same one ListAllUsersByEntity reads into a FullUserList.
    ''' </summary>
    Public Shared Function GetUserList(ByVal entityID As Long) As BusinessUserList
        Dim bul As BusinessUserList = Nothing
        Try

            Using r As IDataReader = qryRENVATECUser_GetByEntityID_Reader(entityID, Nothing)
                bul = New BusinessUserList(r)
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return bul
    End Function
    ''' <summary>
    ''' Reads the _LJS variant of the entity query into a BusinessUserList.
    ''' </summary>
    Public Shared Function GetUserList_LJS(ByVal entityID As Long) As BusinessUserList
        Dim bul As BusinessUserList = Nothing
        Try

            Using r As IDataReader = qryRENVATECUser_GetByEntityID_LJS_Reader(entityID, Nothing)
                bul = New BusinessUserList(r)
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return bul
    End Function

    ''' <summary>
    ''' DataSet form of the entity's user list in table "tbUser", or Nothing when DataSetValid
    ''' rejects it.
    ''' </summary>
    Public Shared Function GetDSByEntityID(ByVal entityID As Long) As DataSet
        Dim get_Result As DataSet = Nothing
        Try
            get_Result = qryRENVATECUser_GetByEntityID(entityID, "tbUser", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If DataSetValid(get_Result) Then
            Return get_Result
        Else : Return Nothing
        End If
    End Function

#End Region

#Region "Property Methods By UserID"


    ''' <summary>
    ''' Returns just the first row of GetDSByUserID, or Nothing; GetEmployeeIDByUserID reads
    ''' EmployeeID from this row.
    ''' </summary>
    Public Shared Function GetByUserID(ByVal userID As Long) As DataRow
        Dim r As DataRow
        Dim ds As DataSet = GetDSByUserID(userID)
        If DataSetHasRows(ds) Then
            r = ds.Tables(0).Rows(0)
        Else : r = Nothing
        End If
        Return r
    End Function
    ''' <summary>
    ''' Loads the user-id query into table "table0" and returns it only when DataSetValid accepts
    ''' it.
    ''' </summary>
    Public Shared Function GetDSByUserID(ByVal userID As Long) As DataSet
        Dim get_Result As DataSet = Nothing
        Try

            get_Result = qryRENVATECUser_GetByUserID(userID, "table0", Nothing, Nothing, 0, False)

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If DataSetValid(get_Result) Then
            Return get_Result
        Else : Return Nothing
        End If
    End Function
    ''' <summary>
    ''' The old user is loaded before the update so its UserName can be compared with the reloaded
    ''' one afterwards; audit entries and the cache clear happen only when the update reports more
    ''' than zero rows.
    ''' </summary>
    Public Shared Function UpdateByUserID(ByVal userID As Long, ByVal ds As DataSet) As Integer
        Dim result As Integer = -1
        Try

            Dim bu As BusinessUser = GetByUserID_Reader(userID)
            result = Update_qryRENVATECUser_GetByUserID(userID, ds, "table0", Nothing)

            ' If successful retrieve new user
            If result > 0 Then
                Dim buNew As BusinessUser = GetByUserID_Reader(userID)
                ' Status comes from the first row of the DataSet the caller passed in, not from
                ' the reloaded user, with "" as the fallback.
                Dim status As String = MxDataUtility.TryGetValueFromRow(Of String)(ds.Tables(0).Rows(0), "Status", "")

                With buNew

                    ' Example message: "Username=jsmith, EmployeeNumber=E17, Status=Active,
                    ' Name=John Smith , UserID=42", with the space before the comma coming from
                    ' the format string.
                    Dim message As String = String.Format("Username={0}, EmployeeNumber={1}, Status={2}, Name={3} , UserID={4}", _
                                                           buNew.UserName, _
                                                           buNew.EmployeeNumber, _
                                                           status, _
                                                           buNew.DisplayName, _
                                                           userID _
                                                           )

                    AuditService.Audit(New AuditableItem(AuditService.GetStandardAuditItem(AuditItem.AuditCategory.SystemAdmin, AuditItem.AuditEvent.SystemEmployeeUpdated, "User Updated", message, buNew.EntityID, Nothing), Nothing), False, Nothing)

                    ' A second, separate audit event is written only when the user name differs
                    ' between the before and after snapshots, so a rename produces two entries.
                    If bu.UserName <> buNew.UserName Then

                        message = String.Format("Username for user {0} (ID: {1}) has been changed.  New User Name: {2}", buNew.DisplayName, buNew.UserID, buNew.UserName)

                        AuditService.Audit(New AuditableItem(AuditService.GetStandardAuditItem(AuditItem.AuditCategory.SystemAdmin, AuditItem.AuditEvent.SystemUsernameUpdated, "Username updated", message, buNew.EntityID, Nothing), Nothing), False, Nothing)

                    End If

                End With

                ReferenceDataService.ClearCache(ReferenceDataService.ReferenceCacheKey.LabourEmployee)

            End If

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns the first row of the non-empty-date details query for the user, or Nothing when it
    ''' has none.
    ''' </summary>
    Public Shared Function GetDetailsByUserID_NonEmptyDate(ByVal userID As Long) As DataRow
        Dim r As DataRow
        Dim ds As DataSet = Nothing
        Try
            ds = qryRENVATECUser_GetDetailsByUserID_NonEmptyDate(userID, "table0", Nothing, Nothing, 0, False)

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If DataSetHasRows(ds) Then
            r = ds.Tables(0).Rows(0)
        Else : r = Nothing
        End If

        Return r
    End Function
    ''' <summary>
    ''' Takes the termination flag as a raw Integer and passes it through, unlike GetUserList, which
    ''' converts a Boolean to 1 or 0.
    ''' </summary>
    Public Shared Function GetByEntityID_TerminationFlag(ByVal entityID As Long, ByVal terminationFlag As Integer) As DataSet
        Dim ds As DataSet = Nothing
        Try
            ds = qryRENVATECUser_GetByEntityID_TerminationFlag(entityID, terminationFlag, "table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If DataSetValid(ds) Then
            Return ds
        Else : Return Nothing
        End If
    End Function
    ''' <summary>
    ''' multipleEntityIDs goes to the query as a single string without parsing here, so its id-list
    ''' format is whatever the query expects.
    ''' </summary>
    Public Shared Function GetByMultipleEntityIDs_TerminationFlag(ByVal multipleEntityIDs As String, ByVal terminationFlag As Integer) As BusinessUserList
        Dim bul As BusinessUserList = Nothing

        Try

            Using r As IDataReader = qryRENVATECUser_GetByMultipleEntityIDs_TerminationFlag_Reader(multipleEntityIDs, terminationFlag, Nothing)
                bul = New BusinessUserList(r)
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return bul
    End Function

    ''' <summary>
    ''' Reports the name as unique when the scalar for this user id and name comes back as
    ''' String.Empty; any other string gives False.
    ''' </summary>
    Public Shared Function IsUserNameUnique(ByVal userID As Long, ByVal userName As String) As Boolean
        Dim result As String = String.Empty
        Try
            result = qryRENVATECUser_CheckUniqueByID_Scalar(userID, userName, Nothing)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return (result = String.Empty)
    End Function

    ''' <summary>
    ''' Id-aware version of CheckUniques: the first row returned for the user id and name, or
    ''' Nothing.
    ''' </summary>
    Public Shared Function CheckUniqueByID(ByVal userID As Long, ByVal userName As String) As DataRow
        Dim r As DataRow
        Dim ds As DataSet = Nothing
        Try
            ds = qryRENVATECUser_CheckUniqueByID(userID, userName, "table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If DataSetHasRows(ds) Then
            r = ds.Tables(0).Rows(0)
        Else : r = Nothing
        End If
        Return r
    End Function

    ''' <summary>
    ''' A positive userID routes the check through CheckUniqueByID; 0 or a negative id uses the
    ''' name-only CheckUniques. Any returned row counts as the name existing.
    ''' </summary>
    Public Shared Function CheckUserNameExists(ByVal userName As String, Optional ByVal userID As Long = 0) As Boolean
        Dim exists As Boolean = False

        Dim result As DataRow = Nothing
        Try

            If userID > 0 Then
                result = CheckUniqueByID(userID, userName)
            Else
                result = CheckUniques(userName)
            End If

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If result IsNot Nothing Then
            Return True
        End If
        Return exists

    End Function

    'Employee by POSID service
    Public Shared Function CheckPosIdUnique(ByVal userID As Long, ByVal posID As String, Optional ByVal entityID As Long = 0) As Boolean
        Dim ds As DataSet = Nothing
        Dim result As DataRow

        Try
            ' The check receives the user id, POS id and entity id, where the entity id is 0 when
            ' the caller omits it.
            ds = qryRENVATECUser_CheckUserPOSIDUnique(userID, posID, entityID, "table0", Nothing, Nothing, 0, False)

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        result = GetFirstRow(ds)

        'Get result
        Dim isUnique = True
        ' Unique only when a row comes back and its Result is 0 or less, with a null read as 0; no
        ' row at all counts as not unique, e.g. Result=0 gives True and Result=1 gives False.
        If result Is Nothing OrElse MxDataUtility.IntegerValue(result.Item("Result"), 0) > 0 Then
            isUnique = False
        End If

        Return isUnique
    End Function
    ''' <summary>
    ''' Takes Integer ids where most methods here use Long, and returns the query's result, or -1
    ''' when it failed without a rethrow.
    ''' </summary>
    Public Shared Function UpdateEmployeeID(ByVal userID As Integer, ByVal employeeID As Integer) As Integer
        Dim result As Integer = -1
        Try
            result = qryRENVATECUser_UpdateEmployeeID(userID, employeeID, Nothing, 0, False)

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns 0 when no user row exists or when the EmployeeID text does not parse as a Long; a
    ''' DBNull value, for instance, converts to "" and fails the parse.
    ''' </summary>
    Public Shared Function GetEmployeeIDByUserID(ByVal userID As Integer) As Long
        Dim user As DataRow = Nothing
        Try
            user = GetByUserID(userID)
            If user Is Nothing Then
                Return 0
            End If
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Dim employeeID As Long
        If Long.TryParse(user("EmployeeID").ToString, employeeID) Then
            Return employeeID
        Else
            Return 0
        End If
    End Function

#Region "Tasks"

    ''' <summary>
    ''' Users holding the given task permission bit within an entity, as a "table0" DataSet, or
    ''' Nothing when DataSetValid rejects it.
    ''' </summary>
    Public Shared Function GetUserByTaskPermission(ByVal taskBitNumber As Integer, ByVal entityID As Long) As DataSet

        Dim get_Result As DataSet = Nothing
        Try

            get_Result = qryRENVATECUser_GetByTaskPermission(taskBitNumber, entityID, "table0", Nothing, Nothing, 0, False)

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If DataSetValid(get_Result) Then
            Return get_Result
        Else : Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Reader form of the task-permission query, mapped to a BusinessUserList.
    ''' </summary>
    Public Shared Function GetUserByTaskPermission_Reader(ByVal taskBitNumber As Integer, ByVal entityID As Long) As BusinessUserList
        Dim bul As BusinessUserList = Nothing
        Try

            Using r As IDataReader = qryRENVATECUser_GetByTaskPermission_Reader(taskBitNumber, entityID, Nothing)
                bul = New BusinessUserList(r)
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return bul
    End Function
    ''' <summary>
    ''' Reader form of the _LJS task-permission variant.
    ''' </summary>
    Public Shared Function GetUserByTaskPermission_LJS_Reader(ByVal taskBitNumber As Integer, ByVal entityID As Long) As BusinessUserList
        Dim bul As BusinessUserList = Nothing
        Try

            Using r As IDataReader = qryRENVATECUser_GetByTaskPermission_LJS_Reader(taskBitNumber, entityID, Nothing)
                bul = New BusinessUserList(r)
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return bul
    End Function

    ''' <summary>
    ''' Adds the permission, culture and web-site host to a BusinessUser already built from a row,
    ''' each through its own call; within this class only GetByUserName and GetByUserID_Reader call
    ''' it.
    ''' </summary>
    Private Shared Sub GetExtraProperties(ByVal bu As BusinessUser)

        Dim UserID As Long = bu.UserID


        'set property defaults
        bu.WebSiteHost = String.Empty


        'get remaining property values
        Try


            ' WebSiteHost is set to String.Empty before this Try, so it keeps that default if a
            ' lookup fails and the policy swallows the error; the three calls share one Try, so a
            ' failure also skips every later call.
            bu.Permission = GroupUserService.GetPermissionByUserId(UserID)
            ' Neither call's return value is used; the culture and web-site host are passed in as
            ' the BusinessUser's own property arguments.
            Brinofen.Data.UserData.qryRENVATECUser_GetCultureCode(bu.UserID, bu.Culture, Nothing, 0, False)
            Brinofen.Data.UserData.qryRENVATECUser_GetWebSite(bu.UserID, bu.WebSiteHost, Nothing, 0, False)

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

    End Sub


#End Region

    ''' <summary>
    ''' The entity's users in the import listing form, or Nothing when DataSetValid rejects the
    ''' result.
    ''' </summary>
    Public Shared Function ListForImport(ByVal entityID As Long) As DataSet
        Dim get_Result As DataSet = Nothing
        Try
            get_Result = qryRENVATECUser_ListForImport(entityID, "table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If DataSetValid(get_Result) Then
            Return get_Result
        Else : Return Nothing
        End If
    End Function

#End Region

#Region "User Permissions"

    ''' <summary>
    ''' UserCountries, UserStates and UserTerritories have the same shape: a per-user query into
    ''' table "table0", returned only when DataSetValid accepts it.
    ''' </summary>
    Public Shared Function UserCountries(ByVal userID As Long) As DataSet
        Dim get_Result As DataSet = Nothing
        Try
            get_Result = qryRENVATECUserCountries(userID, "table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If DataSetValid(get_Result) Then
            Return get_Result
        Else : Return Nothing
        End If
    End Function
    Public Shared Function UserStates(ByVal userID As Long) As DataSet
        Dim get_Result As DataSet = Nothing
        Try
            get_Result = qryRENVATECUserStates(userID, "table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If DataSetValid(get_Result) Then
            Return get_Result
        Else : Return Nothing
        End If
    End Function
    Public Shared Function UserTerritories(ByVal userID As Long) As DataSet
        Dim get_Result As DataSet = Nothing
        Try
            get_Result = qryRENVATECUserTerritories(userID, "table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If DataSetValid(get_Result) Then
            Return get_Result
        Else : Return Nothing
        End If
    End Function

#End Region

#Region "User Clerk Name"

    ''' <summary>
    ''' entityID is an Integer here, although entity ids elsewhere in the class are Long; the reader
    ''' is mapped into a UserList.
    ''' </summary>
    Public Shared Function ListClerkName(ByVal entityID As Integer) As UserList
        Dim lstClerks As UserList = Nothing
        Try
            Using r As IDataReader = qryRENVATECUser_SelectClerkName_Reader(entityID, Nothing)
                lstClerks = New UserList(r)
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return lstClerks
    End Function

    Public Shared Function ListAllClerksForMultiSelectorTree(ByVal entityID As Long, ByVal startDate As Date, ByVal endDate As Date) As DataSet
        Dim get_Result As DataSet = Nothing

        ' A Date parameter left at its default compares equal to Nothing, so an unset start
        ' becomes 2000-01-01 and an unset end becomes today's date with no time part, e.g.
        ' (Nothing, Nothing) queries from 2000-01-01 to today.
        startDate = If(startDate = Nothing, Date.Parse("2000-01-01"), startDate)
        endDate = If(endDate = Nothing, Now().Date, endDate)

        Try
            get_Result = qryRENVATECClerk_ListAllForMultiSelectorTree(entityID, startDate, endDate, "table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If DataSetValid(get_Result) Then
            Return get_Result
        Else : Return Nothing
        End If

    End Function

#End Region

#Region "User Email"

    ''' <summary>
    ''' This method has no Try block, so query errors reach the caller directly. The address comes
    ''' from User_Email in the first row, with ConvertDBNull mapping a null to "".
    ''' </summary>
    Public Shared Function GetEmailByUserID(ByVal userID As Long, ByVal defaultEMail As String) As String
        Dim email As String = String.Empty
        Dim ds As DataSet = Nothing

        email = ""
        ds = qryRENVATECUser_GetEmailByUserID(userID, "table0", Nothing, Nothing, 0, False)
        If DataSetValid(ds) Then
            email = ConvertDBNull(ds.Tables(0).Rows(0).Item("User_Email"), "")
        End If

        ' Fallback order: the stored address, then defaultEMail, then a fixed placeholder address.
        ' Because VB string equality treats Nothing as "", a defaultEMail of Nothing also leads to
        ' the placeholder.
        If email = "" Then
            If defaultEMail = "" Then
                email = "NoUserEmail@company.example"
            Else
                email = defaultEMail
            End If
        End If

        Return email

    End Function


#End Region

#Region "User Group"

    ''' <summary>
    ''' Reads every group, with no filter, into a GroupList.
    ''' </summary>
    Public Shared Function ListAllGroups() As GroupList
        Dim lstGroup As GroupList = Nothing
        Try
            Using r As IDataReader = qryRENVATECGroup_ListAll_Reader(Nothing)
                lstGroup = New GroupList(r)
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return lstGroup
    End Function
#End Region

#Region "Import User"
    'Exact same as qryRENVATECUser_GetByEntityID_Resder()
    Public Shared Function ListAllUsersByEntity(ByVal entityID As Long) As FullUserList
        ' Reads the same entity query as GetUserList(entityID) but maps the rows into a
        ' FullUserList.
        Dim users As FullUserList = Nothing

        Try

            Using r As IDataReader = qryRENVATECUser_GetByEntityID_Reader(entityID, Nothing)
                users = New FullUserList(r)
            End Using

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return users
    End Function

    ''' <summary>
    ''' Get all groups joint with a list of all members.
    ''' </summary>
    ''' <param name="entityID">The Entity ID</param>
    ''' <remarks>This is not part of the user service and should perhaps be moved elsewhere.</remarks>
    Public Shared Function ListAllGroupUsersByEntity(ByVal entityID As Long) As GroupUserList
        ' Reads the entity's group-membership rows into a GroupUserList in the order the query
        ' returns them.
        Dim groupUsers As GroupUserList = Nothing

        Try

            Using r As IDataReader = qryRENVATECGroupUser_GetByEntityID_Reader(entityID, Nothing)
                groupUsers = New GroupUserList(r)
            End Using

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return groupUsers
    End Function

#End Region

#Region "Clone User"

    ''' <summary>
    ''' Users returned by the cloned-users query for an employee id, as a FullUserList.
    ''' </summary>
    Public Shared Function ListClonedUsersByEmployeeID(ByVal employeeID As Integer) As FullUserList
        Dim users As FullUserList = Nothing

        Try
            Using r As IDataReader = qryRENVATECUser_GetClonedUsersByEmployeeId_Reader(employeeID, Nothing)
                users = New FullUserList(r)
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return users
    End Function


#End Region

#Region "User Locations"

    ''' <summary>
    ''' Passes both optional flags, which default to False, to the add-if-not-exists query and
    ''' returns its result, or -1 when it failed without a rethrow.
    ''' </summary>
    Public Shared Function AddEntityUserIfNotExists(ByVal userID As Long, ByVal entityID As Long, Optional ByVal isTemporary As Boolean = False, Optional ByVal hasTemporaryAccess As Boolean = False) As Integer

        Dim result As Integer = -1
        Try
            result = qryRENVATECEntityUser_AddIfNotExists(userID, entityID, isTemporary, hasTemporaryAccess, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result

    End Function

    ''' <summary>
    ''' entityIDs is sent as one string in a single call; a Nothing or empty string returns 0
    ''' without running a query, so 0 can mean either no input or nothing added, and -1 remains when
    ''' the call failed without a rethrow.
    ''' </summary>
    Public Shared Function AddMultiStoreAccess(ByVal entityIDs As String, ByVal userID As Long, ByVal isDefault As Boolean) As Integer

        Dim rowCount As Integer = -1

        If String.IsNullOrEmpty(entityIDs) Then

            Return 0

        Else

            Try
                rowCount = qryRENVATECEntityUser_Add(entityIDs.ToString(), userID, isDefault, Nothing, 0, False)
            Catch ex As Exception
                If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                    Throw
                End If
            End Try

            Return rowCount

        End If

    End Function

    ''' <summary>
    ''' Same guard and return values as AddMultiStoreAccess, applied to the delete-by-user query.
    ''' </summary>
    Public Shared Function DeleteMultiStoreAccessByUserID(ByVal entityIDs As String, ByVal userID As Long) As Integer

        Dim rowCount As Integer = -1

        If String.IsNullOrEmpty(entityIDs) Then

            Return 0

        Else

            Try
                rowCount = qryRENVATECEntityUser_DeleteByUserIDExceptBaseEntity(entityIDs.ToString(), userID, Nothing, 0, False)
            Catch ex As Exception
                If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                    Throw
                End If
            End Try

            Return rowCount

        End If

    End Function

#End Region

#Region "User Password Logon Name Validation"

    ''' <summary>
    ''' The password goes to the count query exactly as given, with no HashEncrypt step as in
    ''' ValidateUser, so the caller must supply it in the form the query compares. Any non-zero
    ''' count means valid.
    ''' </summary>
    Public Shared Function IsPasswordValid(ByVal userID As Long, ByVal userPassword As String) As Boolean

        Dim passwordCount As Long

        Try
            passwordCount = qryRENVATECUser_CheckPasswordByUserID_Scalar(userID, userPassword, Nothing)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return (passwordCount <> 0)

    End Function

    ''' <summary>
    ''' True when the count for this user id and name is non-zero; a swallowed failure leaves
    ''' userCount at 0 and gives False.
    ''' </summary>
    Public Shared Function IsUserNameValid(ByVal userID As Long, ByVal userName As String) As Boolean

        Dim userCount As Long

        Try
            userCount = qryRENVATECUser_CheckUserNameByUserID_Scalar(userID, userName, Nothing)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return (userCount <> 0)

    End Function

#End Region

#Region "User Logon Times"

    ''' <summary>
    ''' Persists the LogonsSinceExpiry value the BusinessUser already holds, so callers must set it
    ''' on the object before calling.
    ''' </summary>
    Public Shared Sub UpdateLogonsSinceExpiry(ByVal businessUser As BusinessUser)

        Try
            qryRENVATECUser_UpdateLogonsSinceExpiry(businessUser.UserID, businessUser.LogonsSinceExpiry, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

    End Sub

#End Region


#Region "Update user name"

    ''' <summary>
    ''' The audit entry is written only when the update changes at least one row and the reloaded
    ''' user exists; the new name in the message comes from that reloaded record.
    ''' </summary>
    Public Shared Function UpdateUserName(ByVal userID As Long, ByVal userName As String, Optional ByVal currentUser As BusinessUser = Nothing) As Integer
        Dim result As Integer = -1
        Try
            result = qryRENVATECUser_UpdateUserName(userID, userName, Nothing, 0, False)
            If result > 0 Then
                Dim bu As BusinessUser = GetByUserID_Reader(userID)

                If bu IsNot Nothing Then
                    Dim message As String = String.Format("Username for user {0} (ID: {1}) has been changed. New User Name: {2}", bu.DisplayName, userID, bu.UserName)

                    AuditService.Audit(New AuditableItem(AuditService.GetStandardAuditItem(AuditItem.AuditCategory.SystemAdmin, AuditItem.AuditEvent.SystemUsernameUpdated, "Username updated", message, bu.EntityID, Nothing), Nothing), False, Nothing)
                End If
            End If
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
    End Function

#End Region

#Region "Update user first name and last name"

    ''' <summary>
    ''' DataSet from the not-terminated name query for the entity, or Nothing when DataSetValid
    ''' rejects it.
    ''' </summary>
    Public Shared Function SelectNameUserIdNotTerminated(ByVal entityID As Long) As DataSet
        Dim get_Result As DataSet = Nothing
        Try
            get_Result = qryRENVATECUser_SelectNameUserIDNotTerminated(entityID, "table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If DataSetValid(get_Result) Then
            Return get_Result
        Else : Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Renames the users matching the POS id name in the entity and clears the cache; the result is
    ''' True only when the scalar returns exactly 2, so any other value, including the 0 left by a
    ''' swallowed error, gives False.
    ''' </summary>
    Public Shared Function UpdateUsersNames(ByVal firstName As String,
                                            ByVal lastName As String,
                                            ByVal pOSIdName As String,
                                            ByVal entityId As Long) As Boolean
        Dim iResult As Integer = 0

        Try
            iResult = qryRENVATECUser_UpdateUsersNamesByPosID_Scalar(firstName, lastName, pOSIdName, entityId, Nothing)
            ReferenceDataService.ClearCache(ReferenceDataService.ReferenceCacheKey.LabourEmployee)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return (iResult = 2)
    End Function

#End Region

#Region "Terminate user"

    ''' <summary>
    ''' Terminates by names, POS id name and entity; True only when the query's result is exactly 1,
    ''' so 0, -1 or a larger count all give False.
    ''' </summary>
    Public Shared Function TerminateEmployee(ByVal firstName As String, ByVal lastName As String, ByVal pOSIdName As String, ByVal entityId As Long) As Boolean
        Dim iResult As Integer = -1
        Try
            iResult = qryRENVATECUser_TerminateEmployeeByPosID(firstName, lastName, pOSIdName, entityId, Nothing, 0, False)

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return (iResult = 1)
    End Function

    ''' <summary>
    ''' User-id overload with the same rule: True only when the result is exactly 1.
    ''' </summary>
    Public Shared Function TerminateEmployee(ByVal userID As Long) As Boolean
        Dim iResult As Integer = -1
        Try
            iResult = qryRENVATECUser_TerminateEmployeeByUserID(userID, Nothing, 0, False)

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return (iResult = 1)
    End Function

#End Region

#Region "User Service To Return The Current User"

    ''' <summary>
    ''' Gets the current user for the current HTTP Context.
    ''' </summary>
    <Obsolete("Use MxProfile.CurrentOrSystemUser")> _
    Public Shared Function GetCurrentUser() As BusinessUser

        ' Marked obsolete; it returns MxProfile.CurrentOrSystemUser unchanged.
        Return MxProfile.CurrentOrSystemUser
    End Function

#End Region


#Region "Get Employee Data By Employee Number"

    ''' <summary>
    ''' Each row becomes an Employee built with its flag set to False, and then its EntityUserList
    ''' is loaded by a separate call, so n matches cost n+1 queries, e.g. 3 matches run 4. No match
    ''' gives an empty list, not Nothing.
    ''' </summary>
    Public Shared Function GetEmployeesByEmployeeNumber(ByVal employeeNumber As String, ByVal entityID As Long) As EmployeeList

        Dim employees As New EmployeeList

        Try

            'Pupulate the Employees
            Using r As IDataReader = qryRENVATECUser_GetByEmployeeNumber_Reader(employeeNumber, entityID, Nothing)
                Dim emp As Employee
                Do While r.Read
                    emp = New Employee(r, False)
                    emp.EntityUserList = EntityUserService.GetEntityUsers_ByUserID(emp.UserID)
                    employees.Add(emp)
                Loop
            End Using

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return employees
    End Function

    ''' <summary>
    ''' Sends every Employee field to the full update in the query's positional order, optionally
    ''' inside the caller's transaction; the order here must match the query signature whenever
    ''' fields change.
    ''' </summary>
    Public Shared Function UpdateByEmployee(ByVal employee As Employee, Optional ByVal transaction As SqlClient.SqlTransaction = Nothing) As Integer
        Dim result As Integer = -1
        Try
            ' The cache clear follows the update inside the same Try, so a failed update skips it.
            With employee
                result = qryRENVATECUser_Update( _
                    .UserID, _
                    .UserName, _
                    .UserPassword, _
                    .EntityID, _
                    .EntityTypeID, _
                    .Title, _
                    .FirstName, _
                    .MiddleName, _
                    .LastName, _
                    .Address1, _
                    .Address2, _
                    .City, _
                    .State, _
                    .PostCode, _
                    .Country, _
                    .Telephone, _
                    .Fax, _
                    .MailAddress1, _
                    .MailAddress2, _
                    .MailCity, _
                    .MailState, _
                    .MailPostCode, _
                    .MailCountry, _
                    .JobTitle, _
                    .Rank, _
                    .Status, _
                    .User_Email, _
                    .Mobile, _
                    .DateOfBirth, _
                    .IDNumber, _
                    .EmployeeID, _
                    .POSIDName, _
                    .IsSplashHidden, _
                    .POSPswd, _
                    .Since, _
                    .Type, _
                    .DivisionID, _
                    .DepartmentID, _
                    .JobTitleID, _
                    .TeamID, _
                    .EmployeeNumber, _
                    .LanguageId, _
                    .LongDateFormat, _
                    .ShortDateFormat, _
                    .TimeZoneOffsetHours, _
                    .EmergencyContact, _
                    .EmergencyRelationship, _
                    .EmergencyPhone, _
                    .EmergencyMobile, _
                    .CultureID, _
                    .WebSiteID, _
                    .SkinId, _
                    .PayAllBreaks, _
                    transaction, _
                    0, _
                    False)
                ReferenceDataService.ClearCache(ReferenceDataService.ReferenceCacheKey.LabourEmployee)
            End With
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
    End Function

#End Region

    Public Shared Function GetUniqueUserName(ByVal userName As String) As String

        ' Trims, removes every space, then tries digits from 1 upward against the base name until
        ' CheckUserNameExists returns False, e.g. "J Smith" gives "JSmith", then "JSmith1", then
        ' "JSmith2". Each try costs one query.
        userName = userName.Trim().Replace(" ", "")
        Dim uniqueUserName = userName
        Dim counter = 1

        While UserService.CheckUserNameExists(uniqueUserName, 0)
            ' The counter is appended to the base name each time, not to the previous attempt, so
            ' "JSmith1" is followed by "JSmith2" and not "JSmith12".
            uniqueUserName = String.Format("{0}{1}", userName, counter)
            counter = counter + 1
        End While

        Return uniqueUserName

    End Function

    Public Shared Function GetUniqueUserName(ByVal firstName As String,
                                             ByVal lastName As String,
                                             ByVal posId As String,
                                             ByVal entityId As Long) As String

        ' Delegates to GetUniqueUserNameFromFirstNameLastName with the first and last name.
        Return GetUniqueUserNameFromFirstNameLastName(firstName, lastName)

    End Function

    Public Shared Function GetUniqueUserNameFromFirstNamePosID(ByVal firstName As String,
                                                               ByVal posId As String,
                                                               ByVal entityId As Long) As String

        ' Joins first name and POS id with a hyphen, cuts the result to 8 characters, then removes
        ' spaces, so it can end up shorter than 8: "Ann Marie" and "55" give "Ann Marie-55", then
        ' "Ann Mari", then "AnnMari". If that name exists, "-" and the entity id are appended
        ' once, e.g. "AnnMari-7", and that name is returned without another lookup.
        Dim userName As String = Replace(Left(String.Format("{0}-{1}", firstName.Trim, posId.Trim), 8), " ", "")
        Dim uniqueUserName = userName
        If UserService.CheckUserNameExists(uniqueUserName, 0) Then

            uniqueUserName = String.Format("{0}-{1}", userName, entityId.ToString)

        End If

        Return uniqueUserName

    End Function


    Public Shared Function GetUniqueUserNameFromFirstNameLastName(ByVal firstName As String,
                                                                  ByVal lastName As String) As String

        ' Concatenates first and last name with no separator, cuts the result to 8 characters,
        ' then removes spaces: "Mary Ann" and "Lee" give "Mary AnnLee", then "Mary Ann", then
        ' "MaryAnn". Numeric suffixes follow as in GetUniqueUserName and can push the name past 8
        ' characters, e.g. "MaryAnn1".
        Dim userName As String = Replace(Left(String.Format("{0}{1}", firstName.Trim, lastName.Trim), 8), " ", "")
        Dim uniqueUserName = userName
        Dim counter = 1

        While UserService.CheckUserNameExists(uniqueUserName, 0)
            uniqueUserName = String.Format("{0}{1}", userName, counter)
            counter = counter + 1
        End While

        Return uniqueUserName

    End Function

#Region "User Email"

    Public Shared Function GetUserListByEmail(ByVal email As List(Of String)) As BusinessUserList

        Dim bul As BusinessUserList = Nothing
        Try
            ' The address list goes through General.SplitIds with a comma separator and reaches
            ' the query as one argument.
            Using r As IDataReader = qryRENVATECUser_GetByUserEmail_Reader(General.SplitIds(email, ","), Nothing)
                bul = New BusinessUserList(r)
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return bul

    End Function

#End Region

#Region "Entity User"

    ''' <summary>
    ''' Users found by an Integer POS id through the entity-user query for one entity.
    ''' </summary>
    Public Shared Function GetEntityUserByPosId(ByVal entityId As Long,
                                          ByVal posId As Integer) As BusinessUserList
        Dim bul As BusinessUserList = Nothing

        Try
            Using r As IDataReader = qryRENVATECEntityUser_GetByPosId_Reader(entityId, posId, Nothing)
                bul = New BusinessUserList(r)
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return bul
    End Function

#End Region

#Region "User By POS ID"

    ''' <summary>
    ''' Same inputs as GetEntityUserByPosId but read through the user query instead.
    ''' </summary>
    Public Shared Function GetUserByPosId(ByVal entityId As Long,
                                          ByVal posId As Integer) As BusinessUserList
        Dim bul As BusinessUserList = Nothing

        Try
            Using r As IDataReader = qryRENVATECUser_GetByPosId_Reader(entityId, posId, Nothing)
                bul = New BusinessUserList(r)
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return bul
    End Function

    ''' <summary>
    ''' POS id lookup that takes no entity id and reads the all-entities query.
    ''' </summary>
    Public Shared Function GetAllEntityUserByPosId(ByVal posId As Integer) As BusinessUserList
        Dim bul As BusinessUserList = Nothing

        Try
            Using r As IDataReader = qryRENVATECUser_GetAllEntityByPosId_Reader(posId, Nothing)
                bul = New BusinessUserList(r)
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return bul
    End Function

#End Region

#Region "User By Full Name"

    ''' <summary>
    ''' Takes the first row matching the full name and adds no extra properties; when several users
    ''' share a name, the query's row order decides which one is returned.
    ''' </summary>
    Public Shared Function GetByFullName(fullName As String) As BusinessUser
        Dim bu As BusinessUser = Nothing

        Try
            Using r As IDataReader = qryRENVATECUser_GetByFullName_Reader(fullName, Nothing)
                If r.Read() Then
                    bu = New BusinessUser(r)
                End If
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return bu
    End Function

#End Region

#Region "Iposcommand - Update User"

    ''' <summary>
    ''' Collects the EntityID of each entity ListEntityByZoneID returns for the user, keeping that
    ''' order; the list may be empty.
    ''' </summary>
    Public Shared Function GetAllUserStores(ByVal userId As Long) As List(Of Long)
        Dim userEntityList = New List(Of Long)
        For Each stores In EntityZoneService.ListEntityByZoneID(0, userId, False)
            userEntityList.Add(stores.EntityID)
        Next

        Return userEntityList
    End Function

    ''' <summary>
    ''' Runs SendStaffUpdateToIPosByEntityId for each of the user's stores, so each store gets at
    ''' most one new command per call.
    ''' </summary>
    Public Shared Sub SendStaffUpdateToIPosByUserId(ByVal userId As Long)
        Dim entityIdList = GetAllUserStores(userId)
        For Each entityId In entityIdList
            SendStaffUpdateToIPosByEntityId(entityId)
        Next
    End Sub

    Public Shared Sub SendStaffUpdateToIPosByEntityId(ByVal entityId As Long)
        ' Long.MinValue is treated as no entity and skipped. The id is narrowed to Int32 for the
        ' session service, and a value outside that range makes CType throw OverflowException,
        ' which this method does not catch.
        If entityId <> Long.MinValue Then
            Dim command = SessionService.CheckPosCommand(CType(entityId, Int32), SessionService.IposCommandType.iPOSStaffUpdate.ToString)
            ' A new command is sent only when none exists for the entity or the existing one is
            ' not Pending, so repeated calls while a command waits add no duplicates.
            If (command Is Nothing OrElse command.Status <> SessionService.IposCommandStatus.Pending) Then

                SessionService.SendPosCommand(CType(entityId, Integer), SessionService.IposCommandType.iPOSStaffUpdate.ToString, 0)

            End If

        End If


    End Sub

    ''' <summary>
    ''' Temporary access is removed first, so each call starts from none, and is then granted again
    ''' only for the entity found at the user's current IP address.
    ''' </summary>
    Public Shared Sub HandleTemporaryPermissions(ByVal user As BusinessUser)

        EntityUserService.DeleteTemporaryAccess(user.UserID)

        ' entityId holds the address string FindIpAddress returns for the user's home entity, and
        ' userEntityId is the nullable id of the entity found at user.IpAddress.
        Dim entityId = EntityService.FindIpAddress(user.EntityID)
        Dim userEntityId = EntityService.FindEntityByIpAddress(user.IpAddress)

        ' Access is granted only when the home entity has an address, an entity matches the user's
        ' address, and that address differs from the home entity's.
        If Not String.IsNullOrEmpty(entityId) AndAlso userEntityId IsNot Nothing AndAlso entityId <> user.IpAddress Then
            EntityUserService.GrantTemporaryAccess(user.UserID, userEntityId.Value)
        End If

    End Sub

#End Region

#Region "User By Pos Pswd"

    ''' <summary>
    ''' Users of the entity from the POS password query as a "table0" DataSet, or Nothing when
    ''' DataSetValid rejects it.
    ''' </summary>
    Public Shared Function GetByEntityIDUsingPosPswd(entityID As Long) As DataSet
        Dim get_Result As DataSet = Nothing
        Try
            get_Result = qryRENVATECUser_GetByEntityIDUsingPosPswd(entityID, "table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If DataSetValid(get_Result) Then
            Return get_Result
        Else : Return Nothing
        End If
    End Function

#End Region

#Region "User By Badge No"

    ''' <summary>
    ''' First user row for the badge number, as a FullUser, or Nothing when there is none.
    ''' </summary>
    Public Shared Function GetByBadgeNo(badgeNo As String) As FullUser
        Dim fu As FullUser = Nothing

        Try
            Using r As IDataReader = qryRENVATECUser_GetByBadgeNo_Reader(badgeNo, Nothing)
                If r.Read() Then
                    fu = New FullUser(r)
                End If
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return fu
    End Function

#End Region


#Region "User New PosIdName"

    ''' <summary>
    ''' The query call receives newPosIdName as an argument and whatever it leaves there is
    ''' returned; the initial value comes back when the call fails without a rethrow.
    ''' </summary>
    Public Shared Function GenerateNewPOSIDName(userId As Long, entityId As Long) As String
        Dim newPosIdName As String = ""

        Try
            qryRENVATECUser_GenerateNewPOSIDName(userId, entityId, newPosIdName, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return newPosIdName
    End Function

#End Region


#Region "New Employee Number"

    ''' <summary>
    ''' Same output-argument pattern as GenerateNewPOSIDName, here for a generated employee number.
    ''' </summary>
    Public Shared Function GenerateUniqueEmployeeNumber(userId As Long, entityId As Long) As String
        Dim EmployeeNumber As String = ""

        Try
            qryRENVATECUser_GenerateUniqueEmployeeNumber(userId, entityId, EmployeeNumber, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return EmployeeNumber
    End Function

#End Region

#Region "User Sign In"

    ''' <summary>
    ''' Checks credentials through the configured ASP.NET Membership provider, not through
    ''' HashEncrypt and the logon query that ValidateUser uses.
    ''' </summary>
    Public Shared Function ValidateUserNameAndPassword(ByVal userName As String, ByVal password As String) As Boolean
        Return Membership.ValidateUser(userName, password)
    End Function

    Public Shared Function LogonNonWeb(ByVal userName As String, ByVal password As String) As Boolean
        ' Password overload: validity comes from Membership.ValidateUser.
        Return LogonNonWeb(userName, Membership.ValidateUser(userName, password))
    End Function

    Public Shared Function LogonNonWeb(ByVal userName As String) As Boolean
        ' Password-free overload: validity only requires that Membership.GetUser finds the name,
        ' so no password is checked.
        Return LogonNonWeb(userName, Membership.GetUser(userName) IsNot Nothing)
    End Function

    ''' <summary>
    ''' Thread.CurrentPrincipal is replaced on every call while keeping its current identity; a
    ''' failed check installs an MxPrincipal with a Nothing profile instead of leaving the previous
    ''' profile in place.
    ''' </summary>
    Private Shared Function LogonNonWeb(ByVal userName As String, ByVal isValid As Boolean) As Boolean
        Dim profile As MxProfile
        If isValid Then
            profile = New MxProfile(MxProfile.Create(userName))
        Else
            profile = Nothing
        End If
        System.Threading.Thread.CurrentPrincipal = New MxPrincipal(System.Threading.Thread.CurrentPrincipal.Identity, profile)
        Return isValid
    End Function

    ''' <summary>
    ''' Credentials are checked by the Membership provider first; only on success is the user loaded
    ''' through GetByUserName, which also fills the extra properties.
    ''' </summary>
    Public Shared Function GetBusinessUserByNameAndPassword(ByVal userName As String, ByVal password As String) As BusinessUser
        Dim bu As BusinessUser
        If Not ValidateUserNameAndPassword(userName, password) Then
            bu = Nothing
        Else
            bu = GetByUserName(userName)
        End If
        Return bu
    End Function

    ''' <summary>
    ''' False when the credentials fail or no BusinessUser is found; otherwise
    ''' GroupUserService.IsUserInAGroup decides against the given group ids.
    ''' </summary>
    Public Shared Function VerifyUserInAGroupByNameAndPassword(ByVal userName As String, ByVal password As String, ByVal groupIds As List(Of Long)) As Boolean
        Dim isInGroup As Boolean
        Dim bu As BusinessUser = GetBusinessUserByNameAndPassword(userName, password)
        If bu Is Nothing Then
            isInGroup = False
        Else
            isInGroup = GroupUserService.IsUserInAGroup(bu, groupIds)
        End If
        Return isInGroup
    End Function

    ''' <summary>
    ''' Hashes the ASCII bytes of the input into a 16-byte MD5 digest and returns BitConverter's
    ''' text form, uppercase hex pairs joined by hyphens, 47 characters long; bytes 0A and FF, for
    ''' instance, would appear as "0A-FF".
    ''' </summary>
    Private Shared Function HashEncrypt(ByVal stringToConvert As String) As String

        'The Byte versions of the original and encrypted string
        Dim Original As Byte()
        Dim Encrypted As Byte()

        'The crypto classes
        Dim md5Hash As MD5

        Original = (New ASCIIEncoding).GetBytes(stringToConvert)
        ' The MD5 implementation is created by name through CryptoConfig.
        md5Hash = CType(CryptoConfig.CreateFromName("MD5"), MD5)
        Encrypted = md5Hash.ComputeHash(Original)

        Return BitConverter.ToString(Encrypted)

    End Function

    ''' <summary>
    ''' Applies the same lowercase, trim and hash steps as AddUserDetailed_Extra and ChangePassword,
    ''' then counts any row from the logon query as a match.
    ''' </summary>
    Public Shared Function ValidateUser(ByVal userName As String, ByVal password As String) As Boolean

        Dim encryptedPassword As String = HashEncrypt(Trim(password.ToLower))

        Try

            Using r As IDataReader = qryRENVATECUser_Logon_Reader(userName, encryptedPassword, Nothing)
                If (r.Read()) Then
                    Return True
                Else
                    Return False
                End If
            End Using

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ' Reached only when the query threw and the policy swallowed the error, so the answer is
        ' False.
        Return False

    End Function

    ''' <summary>
    ''' There is no Try here, so query errors reach the caller; the result is True only when the
    ''' set-password query returns exactly 1.
    ''' </summary>
    Public Shared Function ChangePassword(ByVal userName As String, password As String) As Boolean
        Dim encryptedPassword As String = HashEncrypt(Trim(password.ToLower))
        Return qryRENVATECUser_SetPassword(userName, encryptedPassword, Nothing, 0, False) = 1
    End Function
#End Region


End Class
