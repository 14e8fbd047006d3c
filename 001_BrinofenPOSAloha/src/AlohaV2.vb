' Holds the state used to import point-of-sale data from DBF tables and from SQL Server tables.
' Per-table DataSet fields, the query constants that select from those tables, and the
' configuration passed to the constructor all live here. The constructor copies its settings into
' fields and parses the service-type mapping string into a dictionary. Dispose releases whichever
' DataSets have been filled. Two properties choose the day-process keyword strings from a
' configuration flag.
Imports Brinofen.POS.Common
Imports RENVATEC.Utilities
Imports Brinofen.BusinessObjects.LiveLink
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.ComponentModel

Partial Public Class AlohaV2


#Region "Class Variables"

#Region "DBF DataSet"

    Public Event ProcessDateEventChanged As ProcessDateEventChangedEventHandler

    ''' <summary>
    ''' Each DataSet field shares its name with a query constant below, for example GNDITEM with
    ''' GNDITEM_Query, and holds that table's rows once loaded.
    ''' </summary>
    Dim GNDSALE As DataSet
    Dim GNDITEM As DataSet
    Dim GNDTNDR As DataSet
    Dim GNDVOID As DataSet
    Dim GNDTURN As DataSet
    Dim GNDBREAK As DataSet
    Dim TIME As DataSet
    Dim PRO As DataSet
    Dim CMP As DataSet

    Dim MxTransactions As DataSet
    Dim MxTA As DataSet
    Dim MxBreaksTA As DataSet

    Dim MXPETTY As DataSet

    Dim OpenChecks As DataSet
    Dim ClosedChecks As DataSet
    Dim GNDITEMCAT As DataSet

    Dim GNDLINEPRO As DataSet
    Dim GNDLINECMP As DataSet

    Dim GNDDRWR As DataSet
    Dim GCHKINFO As DataSet
    Dim GNDDEPST As DataSet
    Dim GNDREVN As DataSet
    Dim TAX As DataSet
    Dim MODCODE As DataSet
    Dim EMP As DataSet
    Dim PET As DataSet

#End Region 'DBF DataSet

#Region "SQL Variables"

#Region "Historic Order Header Variables"

    Dim HISTORICALORDERHEADER As DataSet
    Dim DRIVER As DataSet
    Dim ADDRESS As DataSet
    Dim GUEST As DataSet
    Dim DELIVERYRUNORDERASSIGNMENT As DataSet

#End Region 'Historic Order Header Variables

#Region "Online Order Header Variables"

    Dim ORDERHEADER As DataSet
    Dim DELIVERYRUN As DataSet
    Dim ORDERADDRESS As DataSet

#End Region 'Online Order Header Variables

    Dim ODR As DataSet

#End Region 'SQL Variables

#Region "SQL Queries"

    ''' <summary>
    ''' Returns one row with one MINDATE column. SQL MIN over zero rows yields NULL, so an empty
    ''' table gives a null MINDATE rather than no row.
    ''' </summary>
    Private Const MINDATE_Query As String = _
        "SELECT MIN(DOB) As MINDATE FROM GNDITEM.DBF WHERE DOB IS NOT NULL"

    Private Const GNDSALE_Query As String = "SELECT * FROM GNDSALE.DBF"

    ''' <summary>
    ''' The left outer join keeps item rows that have no ITM match, with LONGNAME and REVITEM null.
    ''' Ordering by QCID and then ENTRYID keeps rows that share a QCID together, in entry order.
    ''' </summary>
    Private Const GNDITEM_Query As String = _
        "SELECT G.*, I.LONGNAME, I.REVITEM FROM GNDITEM G LEFT OUTER JOIN ITM.DBF I ON G.ITEM = I.ID ORDER BY G.QCID, G.ENTRYID"

    ''' <summary>
    ''' T.NAME is aliased to Name1 so the tender name cannot collide with a same-named column
    ''' brought in by GT.*.
    ''' </summary>
    Private Const GNDTNDR_Query As String = _
        "SELECT GT.*, T.CASH, T.NAME AS Name1 FROM GNDTNDR.DBF GT LEFT OUTER JOIN TDR.DBF T ON GT.TYPEID = T.ID"

    ''' <summary>
    ''' The joined reason text comes first under the alias REASON. V.* follows and still carries the
    ''' void row's own REASON id, which is the value used in the join.
    ''' </summary>
    Private Const GNDVOID_Query As String =
        "SELECT R.NAME AS REASON, V.* FROM GNDVOID.DBF V LEFT OUTER JOIN RSN.DBF R ON V.REASON = R.ID"
    Private Const GNDTURN_Query As String = "SELECT * FROM GNDTURN.DBF"

    Private Const PRO_Query As String = "SELECT ID, NAME FROM PRO.DBF"

    Private Const CMP_Query As String = "SELECT ID, NAME FROM CMP.DBF"

    ''' <summary>
    ''' OpenChecks and ClosedChecks split GNDSALE on OCCASION equal to zero or not zero, so a check
    ''' number can fall in both lists when its sale rows carry both kinds of OCCASION.
    ''' </summary>
    Private Const OpenChecks_Query As String = _
        "SELECT DISTINCT CHECK FROM GNDSALE.DBF WHERE OCCASION = 0 ORDER BY CHECK"

    Private Const ClosedChecks_Query As String = "SELECT DISTINCT CHECK FROM GNDSALE.DBF WHERE OCCASION <> 0 ORDER BY CHECK"


    Private Const GndTurnClosedChecks_Query As String =
        "SELECT DISTINCT CHECK FROM GNDTurn.dbf ORDER BY CHECK"

    Private Const GNDITEMCAT_Query As String = "SELECT G.*, C.NAME As CATEGORYNAME FROM GNDITEM G LEFT OUTER JOIN CAT.DBF C ON G.CATEGORY = C.ID"

    ''' <summary>
    ''' Only GNDLINE rows whose TYPE is in this list are kept, and their TYPEID is joined to PRO.
    ''' GNDLINECMP_Query takes TYPE 3 against CMP instead, so the two result sets share no rows.
    ''' </summary>
    Private Const GNDLINEPRO_Query As String =
       "SELECT G.*, P.NAME FROM GNDLINE.DBF G LEFT OUTER JOIN PRO.DBF P ON G.TYPEID = P.ID WHERE G.TYPE IN (2, 14, 15, 16, 17)"

    Private Const GNDLINECMP_Query As String =
        "SELECT G.*, C.NAME, C.MGRNEEDED FROM GNDLINE.DBF G LEFT OUTER JOIN CMP.DBF C ON G.TYPEID = C.ID WHERE G.TYPE = 3"

    Private Const GNDREVN_Query As String =
        "SELECT * FROM GNDREVN.DBF"

    Private Const GCHKINFO_Query As String =
        "SELECT * FROM GCHKINFO.DBF"


    ''' <summary>
    ''' These SQL table queries carry no .DBF suffix and no WHERE clause, so each one returns the
    ''' whole table.
    ''' </summary>
    Private Const HISTORICALORDERHEADER_Query As String =
        "SELECT * FROM HistoricalOrderHeader"

    Private Const DRIVER_Query As String =
        "SELECT * FROM Driver"

    Private Const ADDRESS_Query As String =
        "SELECT * FROM Address"

    Private Const GUEST_Query As String =
        "SELECT * FROM Guest"

    Private Const DELIVERYRUNORDERASSIGNMENT_Query As String =
        "SELECT * FROM DeliveryRunOrderAssignment"

    Private Const ORDERHEADER_Query As String =
        "SELECT * FROM OrderHeader"

    Private Const DELIVERYRUN_Query As String =
        "SELECT * FROM DeliveryRun"

    Private Const ORDERADDRESS_Query As String =
        "SELECT * FROM OrderAddress"

    Private Const ODR_Query As String = "SELECT ID, NAME FROM ODR.DBF"

    ''' <summary>
    ''' The {0} and {1} placeholders are filled by String.Format with DateTime values, rendered as
    ''' two-digit day, culture-dependent month abbreviation, four-digit year and 24-hour time. The
    ''' range is half-open: a BusinessDay equal to {1} is excluded, so back-to-back ranges never
    ''' count a row twice. The Synced test keeps only the values 0 and 1 and drops NULL.
    ''' </summary>
    Private Const MxQuery_Format As String = "SELECT DISTINCT TransactionId FROM tbSalesMain" & _
        " WHERE BusinessDay >= '{0:dd-MMM-yyyy HH:mm:ss}'" & _
        " AND BusinessDay < '{1:dd-MMM-yyyy HH:mm:ss}'" & _
        " AND ((Synced = 0) Or (Synced = 1))"

    ''' <summary>
    ''' Constant PAY, RATE and JOBCODE columns, together with SHIFT aliased as SHIFT_ID, give break
    ''' rows the same core columns as GNDTIME_Query. The comma join works as an inner join, so break
    ''' rows with no matching EMP.ID are dropped.
    ''' </summary>
    Private Const GNDBREAK_Query As String = "SELECT G.EMPLOYEE, G.DATE, G.INHOUR, G.INMINUTE," & _
        " G.OUTHOUR, G.OUTMINUTE, G.INVALID, G.SHIFT AS SHIFT_ID," & _
        " E.FIRSTNAME, E.LASTNAME, E.NICKNAME," & _
        " G.SYSDATEBEG AS SYSDATEIN, G.SYSDATEEND AS SYSDATEOUT, 0.0 AS PAY, 0.0 AS RATE," & _
        " '' AS JOBCODE" & _
        " FROM GNDBREAK.DBF G, EMP.DBF E" & _
        " WHERE G.EMPLOYEE = E.ID"

    ''' <summary>
    ''' SHIFT_ID is a constant 0 here, so time rows line up with the break query's SHIFT_ID column.
    ''' Rows whose EMPLOYEE has no EMP match are dropped, as with breaks.
    ''' </summary>
    Private Const GNDTIME_Query As String = "SELECT G.EMPLOYEE, G.DATE, G.INHOUR, G.INMINUTE," & _
        " G.OUTHOUR, G.OUTMINUTE, G.JOBCODE, G.RATE, G.PAY," & _
        " G.CCTIPS, G.DECTIPS, 0 AS SHIFT_ID," & _
        " E.FIRSTNAME, E.LASTNAME, E.NICKNAME" & _
        " FROM GNDTIME.DBF G, EMP.DBF E" & _
        " WHERE G.EMPLOYEE = E.ID"

    Private Const ADJTIME_Query As String = "SELECT G.*, E.FIRSTNAME, E.LASTNAME, E.NICKNAME" & _
        " FROM ADJTIME.DBF G, EMP.DBF E" & _
        " WHERE G.EMPLOYEE = E.ID"

    ''' <summary>
    ''' DATE is bracketed because it is a reserved word. Each min/max query returns one row, with
    ''' nulls when its table is empty.
    ''' </summary>
    Private Const GNDBREAK_MinMax_Query As String =
        "SELECT MAX([DATE]) AS MAXDATE, MIN([DATE]) AS MINDATE FROM GNDBREAK.DBF"

    Private Const GNDTIME_MinMax_Query As String =
        "SELECT MAX([DATE]) AS MAXDATE, MIN([DATE]) AS MINDATE FROM GNDTIME.DBF"

    Private Const ADJTIME_MinMax_Query As String =
        "SELECT MAX([DATE]) AS MAXDATE, MIN([DATE]) AS MINDATE FROM ADJTIME.DBF"

    ''' <summary>
    ''' ACCTIME DESC puts the most recent drawer events first.
    ''' </summary>
    Private Const GNDDRWR_Query As String = "SELECT DOB, SYSDATE, EMPLOYEE, DRAWER, STATE, ACCTIME, HOUR, MINUTE, SECOND, OCCASION" & _
                                            " FROM GNDDRWR.DBF" & _
                                            " ORDER BY ACCTIME DESC"

    ''' <summary>
    ''' CONVERT(DATETIME, ...) is SQL Server syntax, so this query runs against tbSalesMain, not a
    ''' DBF source. It takes only RecordType 'T' rows and uses the same half-open BusinessDay range
    ''' as MxQuery_Format.
    ''' </summary>
    Private Const MxQuery_TA_Format As String =
        "SELECT SalesMainID, RecordType, RecordSubType, ClerkId, CONVERT(DATETIME,PollDate) AS PollDate FROM tbSalesMain" & _
        " WHERE RecordType='T'" & _
        " AND BusinessDay >= '{0:dd-MMM-yyyy HH:mm:ss}'" & _
        " AND BusinessDay < '{1:dd-MMM-yyyy HH:mm:ss}'"

    Private Const GNDDEPST_Query As String = "SELECT * FROM GNDDEPST.DBF"

    Private Const TAX_Query As String = "SELECT * FROM TAX.DBF"

    Private Const MODCODE_Query As String = "SELECT * FROM MODCODE.DBF"

    Private Const EMP_Query As String = "SELECT * FROM EMP.DBF"

    Private Const PET_Query As String = "SELECT * FROM PET.DBF"

    Private Const MXPETTY_Query As String = "SELECT * FROM MXPETTY.dbf"

#End Region 'SQL Queries

#Region "Params"

    Dim Cancel As Boolean = False

    'Instance Params
    Dim DBFConnection As String
    Dim EntityID As Integer

    Dim InsertFieldList As String

    Dim _serviceType As String
    Dim _useEmployeeThatClosedCheck As Boolean

    Dim QuickServiceSOS As Boolean
    Dim TimeAttendanceEnabled As Boolean

    Dim _importFilePath As String

    Dim _grindFolder As String

#End Region 'Params

#Region "Variables"

    'Pass from Build DBFS to Build Sales
    'variables that should be held throughout entire run

    Dim CurrentCheck As String
    Dim CurrentDOB As String
    Dim CurrentTransactionTime As String
    Dim CurrentEmployee As Integer
    Dim CurrentEmployeeName As String
    Dim CurrentType As Integer
    Dim CurrentRegisterID As Integer
    Dim CurrentApplyTax As Integer
    Dim CurrentTransactionVersion As Integer


    Dim GndMinDate As DateTime = DateTime.MinValue

    Dim TAMinDate As String = String.Empty
    Dim TAMaxDate As String = String.Empty

    Dim BreakMinDate As String = String.Empty
    Dim BreakMaxDate As String = String.Empty

    Dim ReplacedPOSTransactionID As Long

    ''' <summary>
    ''' Maps upper-cased text from the configuration string to a SalesServiceType value. It is built
    ''' once by PrepareServiceTypeMappings.
    ''' </summary>
    Private _serviceMappings As Dictionary(Of String, SalesServiceType)

    Private _gndTndrSysDateColumnExists As Boolean = False
    Private _gndItemSysDateColumnExists As Boolean = False

#End Region 'Variables
#End Region 'Class Variables

#Region "INI Settings"
    ''' <summary>
    ''' Win32 API that reads one key from an INI file. The function writes into lpReturnedString, so
    ''' the caller must pass a string of at least nSize characters. The return value is the count of
    ''' characters copied.
    ''' </summary>
    Private Declare Unicode Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringW" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

#End Region 'INI Settings

#Region "Constructor"

    ''' <summary>
    ''' Every argument is stored as given, and the mapping string is parsed last. A null
    ''' serviceTypeMappings makes the constructor throw, because Split is called on it.
    ''' </summary>
    Public Sub New(ByVal DBFConnection As String, ByVal EntityID As Integer, ByVal InsertFieldList As String, ByVal serviceType As String, ByVal QuickServiceSOS As Boolean, ByVal TimeAttendanceEnabled As Boolean, ByVal serviceTypeMappings As String, ByVal importFilePath As String, ByVal GrindFolder As String, ByVal useEmployeeThatClosedCheck As Boolean)
        Me.DBFConnection = DBFConnection
        Me.EntityID = EntityID
        Me.InsertFieldList = InsertFieldList
        _serviceType = serviceType
        _useEmployeeThatClosedCheck = useEmployeeThatClosedCheck
        Me.QuickServiceSOS = QuickServiceSOS
        Me.TimeAttendanceEnabled = TimeAttendanceEnabled
        _importFilePath = importFilePath
        _grindFolder = GrindFolder
        PrepareServiceTypeMappings(serviceTypeMappings)
    End Sub

    ''' <summary>
    ''' Expects entries such as "X=abc;Y=def", which give the keys "ABC" and "DEF" mapped to the
    ''' parsed X and Y. The enum name is on the left and is matched without regard to case. An entry
    ''' that does not split into exactly two parts is skipped without a log entry, for example the
    ''' empty piece after a trailing ";" or "a=b=c". A repeated key keeps the last value. An unknown
    ''' enum name makes Enum.Parse throw ArgumentException, which is logged as a warning, and the
    ''' loop goes on to the next entry.
    ''' </summary>
    Private Sub PrepareServiceTypeMappings(ByVal serviceTypeMappings As String)
        If _serviceMappings Is Nothing Then
            _serviceMappings = New Dictionary(Of String, SalesServiceType)
            For Each mapping As String In serviceTypeMappings.Split(";"c)
                Dim parts As String() = mapping.Split("="c)
                If parts.Length = 2 Then
                    Try
                        _serviceMappings(parts(1).ToUpper()) = CType(CShort([Enum].Parse(GetType(SalesServiceType), parts(0), True)), SalesServiceType)
                    Catch ex As ArgumentException
                        LogEvent(EventLogEntryType.Warning, "Aloha service mappings in configuration file are invalid.{0} is not a valid key, (value is {1}), Error: {2}", parts(0), parts(1), ex)
                    End Try
                End If
            Next
        End If
    End Sub

#End Region 'Constructor

#Region "Dispose"

    ''' <summary>
    ''' Each DataSet is null-checked because only the ones that were filled are non-null. One Try
    ''' covers every call, so an exception from one Dispose skips the ones after it and is logged.
    ''' Fields are not set back to Nothing.
    ''' </summary>
    Public Sub Dispose()
        Try
            If GNDSALE IsNot Nothing Then
                GNDSALE.Dispose()
            End If
            If GNDITEM IsNot Nothing Then
                GNDITEM.Dispose()
            End If
            If GNDTNDR IsNot Nothing Then
                GNDTNDR.Dispose()
            End If
            If GNDBREAK IsNot Nothing Then
                GNDBREAK.Dispose()
            End If
            If TIME IsNot Nothing Then
                TIME.Dispose()
            End If
            If GNDVOID IsNot Nothing Then
                GNDVOID.Dispose()
            End If
            If GNDTURN IsNot Nothing Then
                GNDTURN.Dispose()
            End If
            If PRO IsNot Nothing Then
                PRO.Dispose()
            End If
            If CMP IsNot Nothing Then
                CMP.Dispose()
            End If
            If GNDDEPST IsNot Nothing Then
                GNDDEPST.Dispose()
            End If
            If MxTransactions IsNot Nothing Then
                MxTransactions.Dispose()
            End If
            If MxTA IsNot Nothing Then
                MxTA.Dispose()
            End If
            If MxBreaksTA IsNot Nothing Then
                MxBreaksTA.Dispose()
            End If
            If TAX IsNot Nothing Then
                TAX.Dispose()
            End If
            If MODCODE IsNot Nothing Then
                MODCODE.Dispose()
            End If
            If EMP IsNot Nothing Then
                EMP.Dispose()
            End If
            If GNDDRWR IsNot Nothing Then
                GNDDRWR.Dispose()
            End If
            If GNDREVN IsNot Nothing Then
                GNDREVN.Dispose()
            End If
            If PET IsNot Nothing Then
                PET.Dispose()
            End If
            If MXPETTY IsNot Nothing Then
                MXPETTY.Dispose()
            End If
            If ODR IsNot Nothing Then
                ODR.Dispose()
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Dispose Exception: {0}", ex.ToString())
        End Try
    End Sub

#End Region 'Dispose

#Region "Day Process Keywords"

    ''' <summary>
    ''' Returns "CashierClose" when the configuration flag is False and "TillBalance" when it is
    ''' True. IIf evaluates both branches before it chooses one.
    ''' </summary>
    Private ReadOnly Property CashierCloseString() As String
        Get
            Return CStr(IIf(Not LiveLinkConfiguration.AlohaUseComprisDayProcessKeywords, "CashierClose", "TillBalance"))
        End Get
    End Property

    Private ReadOnly Property DayCloseString() As String
        Get
            ' Because IIf evaluates both arguments, GetClassName runs even when the flag is True
            ' and "EndOfBusiness" is returned.
            Return CStr(IIf(Not LiveLinkConfiguration.AlohaUseComprisDayProcessKeywords, EnumUtils(Of ControlRecordSubType).GetClassName(ControlRecordSubType.DayClose), "EndOfBusiness"))
        End Get
    End Property

#End Region 'Day Process Keywords

End Class
