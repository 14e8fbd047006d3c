' Checks for, creates and fills the LiveLink database that a point-of-sale integration writes to.
' It builds or upgrades the tables, indexes, columns and stored procedures that the chosen POS
' type needs. Connection details come once from LiveLinkConfiguration and are cached in module
' fields; a master-database connection string is made by rewriting the Database entry. A caller
' runs CheckDatabase, then CreateDatabase when the database is missing, then
' SetupTablesAndStoredProcedures, which branches on the trimmed, upper-cased POS type. Most
' branches queue SQL strings and run them in order, so statements that index or constrain a table
' must be queued after the statement that creates it.
#Region "Imports statements"

Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Data
Imports RENVATEC.Utilities
Imports Brinofen.POS.Common
Imports Brinofen.POS.ICG
Imports Brinofen.POS.Octane
Imports Brinofen.POS.Panasonic
Imports Brinofen.POS.Aloha
Imports Brinofen.POS.Compris
Imports Brinofen.POS.Micros
Imports System.Collections.Generic

#End Region

''' <summary>
''' All members are shared module-wide. The three cached strings below are filled on first read and
''' never reset, so a configuration change after that first read is not seen by later calls in the
''' same process.
''' </summary>
Module modSetup

    ''' <summary>
    ''' What CheckDatabase found, as SetupDatabase reads it: 0 present, 1 unavailable, 2 missing.
    ''' </summary>
    Public Enum SetupResults
        ''' <summary>
        ''' CheckDatabase returns these values as a plain Integer, so callers compare raw numbers.
        ''' Any exception inside the check is turned into FAILED_TO_CHECK_DATABASE rather than being
        ''' thrown to the caller.
        ''' </summary>
        VERSION_PRESENT = 0
        FAILED_TO_CHECK_DATABASE = 1
        DATABASE_NOT_PRESENT = 2
    End Enum


    ''' <summary>
    ''' Appended to statements sent to the MICROS-branch database so that each batch ends with a
    ''' commit. The semicolon on each side lets it follow a statement directly and still be followed
    ''' by more text, as the grant in GenerateLocalUsersTableSybase shows.
    ''' </summary>
    Public Const SybaseCommitWork As String = "; commit work; "
    ''' <summary>
    ''' The lookbehind needs a word boundary, the key Database and an equals sign with optional
    ''' spaces; the match is the run of letters, digits and underscores after it, and callers pass
    ''' IgnoreCase. For "Server=db1;Database=LiveLink_01;Trusted_Connection=True" the match is
    ''' LiveLink_01. A name such as Live-Link yields only Live, and a string that names the database
    ''' with Initial Catalog has no match at all.
    ''' </summary>
    Private Const ConnectionStringMatchPattern As String = "(?<=(\b)Database[ ]*=[ ]*)[\w]*(?=(\b))"
    ''' <summary>
    ''' Cache for MasterConnectionString; an empty string means it has not been computed yet.
    ''' </summary>
    Private _masterConnectionString As String = String.Empty
    ''' <summary>
    ''' Cache for ConnectionString, filled from LiveLinkConfiguration on first use.
    ''' </summary>
    Private _connectionString As String = String.Empty
    ''' <summary>
    ''' Cache for DatabaseName, taken from the connection string on first use.
    ''' </summary>
    Private _databaseName As String = String.Empty

    ''' <summary>
    ''' Reads the configured connection string once and keeps it. If the configuration returns an
    ''' empty string, the emptiness test repeats the read on every access, so an empty value is
    ''' never treated as cached.
    ''' </summary>
    Private ReadOnly Property ConnectionString As String
        Get
            If (_connectionString = String.Empty) Then _connectionString = LiveLinkConfiguration.ConnectionString
            Return _connectionString
        End Get
    End Property

    ''' <summary>
    ''' Uses the first match of the pattern. When the connection string has no Database entry,
    ''' Matches returns an empty collection and the (0) index throws ArgumentOutOfRangeException.
    ''' CheckDatabase and CreateDatabase catch that and report failure instead of a name.
    ''' </summary>
    Private ReadOnly Property DatabaseName As String
        Get
            If (_databaseName = String.Empty) Then _databaseName = Regex.Matches(ConnectionString, ConnectionStringMatchPattern, RegexOptions.IgnoreCase)(0).ToString()
            Return _databaseName
        End Get
    End Property

    ''' <summary>
    ''' Replaces the database name with Master and keeps the server and credentials. The session
    ''' therefore opens in the master database, where the sysdatabases query, CREATE DATABASE and
    ''' ALTER DATABASE in this module run. Example: "Database = LiveLink" becomes "Database =
    ''' Master"; the spacing around the equals sign is kept because only the name itself is matched.
    ''' </summary>
    Private ReadOnly Property MasterConnectionString As String
        Get
            If (_masterConnectionString = String.Empty) Then _masterConnectionString = Regex.Replace(ConnectionString, ConnectionStringMatchPattern, "Master", RegexOptions.IgnoreCase)
            Return _masterConnectionString
        End Get
    End Property

#Region "LiveLink Database"

    ''' <summary>
    ''' Asks the server, over the master connection, whether a database with the target name exists,
    ''' and returns the outcome as a SetupResults code. Use_ODBC has no effect here. Every POS type
    ''' takes the same path because the Select has only a Case Else.
    ''' </summary>
    Public Function CheckDatabase(ByVal Use_ODBC As Boolean,
                                  ByVal POSType As String,
                                  Optional ByVal dbName As String = Nothing) As Integer

        Dim ExecuteReturn As Boolean
        Dim sSQL As String

        Dim oResults As DataSet = Nothing
        Dim sError As String = String.Empty
        ' This normalising runs before the Try, so a Nothing POSType throws to the caller instead
        ' of producing a result code.
        POSType = POSType.Trim.ToUpper

        Select Case POSType
            Case Else
                'now do the MX Server / LiveLink version

                Try
                    Dim oServer As New MXServer.MXServer
                    ' dbName takes precedence over the configured name, but the query still goes
                    ' through the master connection built from the configuration.
                    Dim targetDatabaseName As String = IIf(dbName Is Nothing, DatabaseName, dbName)

                    ' Single quotes in the name are doubled so the value stays inside the N'...'
                    ' literal; O'Hare becomes O''Hare. IIf evaluates both arguments, so
                    ' DatabaseName is read, and can throw, even when dbName is supplied. A
                    ' connection string with no Database entry therefore makes this check fail
                    ' even for an explicit dbName.
                    sSQL = String.Format("SELECT name FROM master.dbo.sysdatabases WHERE name = N'{0}'", targetDatabaseName.Replace("'", "''"))
                    ' On success svrMX_ListAll fills oResults with a table named Databases. On
                    ' failure it returns False and leaves the reason in sError, which is logged
                    ' together with the query text.
                    ExecuteReturn = oServer.svrMX_ListAll(MasterConnectionString, sSQL, "Databases", oResults, sError)
                    If Not ExecuteReturn Then
                        modLiveLink.LogEvent("LiveLink - CheckDatabase() - Query=" & sSQL & vbCrLf &
                                 "Error=" & sError, EventLogEntryType.Error)
                        Return SetupResults.FAILED_TO_CHECK_DATABASE
                    Else
                        ' The filter compares the exact name, so any row at all means the database
                        ' exists. Zero rows is the only case reported as missing.
                        If oResults.Tables("Databases").Rows.Count = 0 Then
                            'No Database present
                            Return SetupResults.DATABASE_NOT_PRESENT
                        Else
                            'V3 is present, so do nothing yet
                            Return SetupResults.VERSION_PRESENT
                        End If
                    End If

                Catch ex As Exception
                    ' The exception is logged with its stack trace and turned into a result code.
                    ' Once inside the Try, CheckDatabase returns one of the three codes and never
                    ' throws.
                    modLiveLink.LogEvent("LiveLink - CheckDatabase() - Exception - " & vbCrLf & _
                          ex.StackTrace, EventLogEntryType.Error)
                    Return SetupResults.FAILED_TO_CHECK_DATABASE
                End Try

        End Select


    End Function

    ''' <summary>
    ''' Returns the server's major version number, or 0 when it cannot be read. POSType is compared
    ''' exactly as passed, without trimming or case folding, so only the exact string MICROS skips
    ''' the query. CreateDatabase normalises the value before calling.
    ''' </summary>
    Public Function GetSQLVersion(ByVal POSType As String) As Integer
        Dim ExecuteReturn As Boolean
        Dim sSQL As String
        Dim oResults As DataSet = Nothing
        Dim sError As String = String.Empty
        Dim iVersion As Integer = 0

        Select Case POSType
            Case "MICROS"
                Return iVersion

            Case Else
                'LiveLink Versions
                Try
                    Dim oServer As New MXServer.MXServer
                    ' @@microsoftversion keeps the major version in its top byte, so dividing by
                    ' 2^24 drops the minor and build parts. For example, 0x0B000BB8 divided by
                    ' 16777216 gives 11.
                    sSQL = "select @@microsoftversion / power(2, 24) as SqlVersion"
                    ExecuteReturn = oServer.svrMX_ListAll(MasterConnectionString, sSQL, "Databases", oResults, sError)
                    If Not ExecuteReturn Then
                        modLiveLink.LogEvent("LiveLink - GetDataBaseVersion() - Query=" & sSQL & vbCrLf &
                                 "Error=" & sError, EventLogEntryType.Error)
                    Else
                        If oResults.Tables("Databases").Rows.Count > 0 Then
                            ' TryParse leaves iVersion at 0 when the value is not an integer. A
                            ' failed query, an empty result and an unparsable value all return 0.
                            Integer.TryParse(oResults.Tables("Databases").Rows(0)("SqlVersion").ToString(), iVersion)
                        End If

                    End If
                Catch ex As Exception
                    modLiveLink.LogEvent("LiveLink - GetDataBaseVersion() - Exception - " & vbCrLf & _
                          ex.StackTrace, EventLogEntryType.Error)
                End Try
                Return iVersion
        End Select

    End Function

    ''' <summary>
    ''' Queues CREATE DATABASE followed by option settings chosen by server version, then runs them
    ''' in order on the master connection and stops at the first failure. It returns True only when
    ''' every queued statement succeeded. Any exception, including one thrown by DatabaseName, gives
    ''' False.
    ''' </summary>
    Public Function CreateDatabase(ByVal Use_ODBC As Boolean,
                                   ByVal POSType As String,
                                   Optional ByVal dbName As String = Nothing) As Boolean

        Dim result As Boolean = False
        Dim coll As ArrayList = New ArrayList()
        Dim sql As String
        Dim sError As String = String.Empty
        POSType = POSType.Trim.ToUpper
        ' The version is read before the Try. GetSQLVersion catches its own errors, so a failed
        ' lookup gives 0, and 0 selects the sp_dboption path below.
        Dim version As Integer = GetSQLVersion(POSType)

        'Create Database
        Try
            ' Creates a fixed directory on the local machine and ignores any error. No statement
            ' below refers to that path, so CREATE DATABASE places its files wherever the server's
            ' defaults put them.
            Try
                System.IO.Directory.CreateDirectory("C:\Program Files\ObleTia\Database")
            Catch ex As Exception
            End Try

            'Create new
            Dim targetDatabaseName As String = IIf(dbName Is Nothing, DatabaseName, dbName)
            ' A bracketed identifier escapes a closing bracket by doubling it, so a]b is written
            ' [a]]b]. The N'...' literal used by sp_dboption doubles single quotes instead, which
            ' is why both escaped forms are kept.
            Dim databaseIdentifier As String = targetDatabaseName.Replace("]", "]]")
            Dim databaseLiteral As String = targetDatabaseName.Replace("'", "''")
            ' The collation is fixed when the database is created: case-insensitive and
            ' accent-sensitive. Columns that do not state their own collation default to it; the
            ' tbSalesMain text columns state theirs.
            sql = String.Format("CREATE DATABASE [{0}] COLLATE Latin1_General_CI_AS ", databaseIdentifier)
            coll.Add(sql)

            ' sp_dboption is not available from major version 11 onward. Older servers therefore
            ' set options through it, and newer ones through ALTER DATABASE SET. A version of 0
            ' from a failed lookup also takes this older path.
            If version < 11 Then
                sql = String.Format("exec sp_dboption N'{0}', N'autoclose', N'false' ", databaseLiteral)
                coll.Add(sql)
                sql = String.Format("exec sp_dboption N'{0}', N'bulkcopy', N'false' ", databaseLiteral)
                coll.Add(sql)
                sql = String.Format("exec sp_dboption N'{0}', N'trunc. log', N'true' ", databaseLiteral)
                coll.Add(sql)
                sql = String.Format("exec sp_dboption N'{0}', N'torn page detection', N'true' ", databaseLiteral)
                coll.Add(sql)
                sql = String.Format("exec sp_dboption N'{0}', N'read only', N'false' ", databaseLiteral)
                coll.Add(sql)
                sql = String.Format("exec sp_dboption N'{0}', N'dbo use', N'false' ", databaseLiteral)
                coll.Add(sql)
                sql = String.Format("exec sp_dboption N'{0}', N'single', N'false' ", databaseLiteral)
                coll.Add(sql)
                sql = String.Format("exec sp_dboption N'{0}', N'autoshrink', N'true' ", databaseLiteral)
                coll.Add(sql)
                sql = String.Format("exec sp_dboption N'{0}', N'ANSI null default', N'false' ", databaseLiteral)
                coll.Add(sql)
                sql = String.Format("exec sp_dboption N'{0}', N'recursive triggers', N'false' ", databaseLiteral)
                coll.Add(sql)
                sql = String.Format("exec sp_dboption N'{0}', N'ANSI nulls', N'false' ", databaseLiteral)
                coll.Add(sql)
                sql = String.Format("exec sp_dboption N'{0}', N'concat null yields null', N'false' ", databaseLiteral)
                coll.Add(sql)
                sql = String.Format("exec sp_dboption N'{0}', N'cursor close on commit', N'false' ", databaseLiteral)
                coll.Add(sql)
                sql += String.Format("exec sp_dboption N'{0}', N'default to local cursor', N'false' ", databaseLiteral)
                coll.Add(sql)
                sql = String.Format("exec sp_dboption N'{0}', N'quoted identifier', N'false' ", databaseLiteral)
                coll.Add(sql)
                sql = String.Format("exec sp_dboption N'{0}', N'ANSI warnings', N'false' ", databaseLiteral)
                coll.Add(sql)
                sql = String.Format("exec sp_dboption N'{0}', N'auto create statistics', N'true' ", databaseLiteral)
                coll.Add(sql)
                sql = String.Format("exec sp_dboption N'{0}', N'auto update statistics', N'true' ", databaseLiteral)
                coll.Add(sql)
                ' The SQL rechecks the version itself. The top byte must be 8 and the low 16 bits,
                ' the build number, must be at least 724, because & binds tighter than >=. Only
                ' then is db chaining set, so a build of 760 gets the setting and a build of 194
                ' does not.
                sql = "if( (@@microsoftversion / power(2, 24) = 8) and (@@microsoftversion & 0xffff >= 724) ) "
                sql += String.Format("	exec sp_dboption N'{0}', N'db chaining', N'false' ", databaseLiteral)
                coll.Add(sql)
            Else
                ' Each ALTER DATABASE SET changes one option, so each is queued separately and a
                ' failure stops at that option, which is then traced under DebugLogging. The
                ' settings mirror the sp_dboption list above. For example, RECOVERY SIMPLE stands
                ' where trunc. log true is, and CURSOR_DEFAULT GLOBAL where default to local
                ' cursor false is.
                sql = "ALTER DATABASE [" + databaseIdentifier + "] SET AUTO_CLOSE OFF"
                coll.Add(sql)
                sql = "ALTER DATABASE [" + databaseIdentifier + "] SET RECOVERY SIMPLE"
                coll.Add(sql)
                sql = "ALTER DATABASE [" + databaseIdentifier + "] SET TORN_PAGE_DETECTION ON"
                coll.Add(sql)
                sql = "ALTER DATABASE [" + databaseIdentifier + "] SET READ_WRITE"
                coll.Add(sql)
                sql = "ALTER DATABASE [" + databaseIdentifier + "] SET MULTI_USER"
                coll.Add(sql)
                sql = "ALTER DATABASE [" + databaseIdentifier + "] SET AUTO_SHRINK ON"
                coll.Add(sql)
                sql = "ALTER DATABASE [" + databaseIdentifier + "] SET ANSI_NULL_DEFAULT OFF"
                coll.Add(sql)
                sql = "ALTER DATABASE [" + databaseIdentifier + "] SET ANSI_NULLS OFF"
                coll.Add(sql)
                sql = "ALTER DATABASE [" + databaseIdentifier + "] SET CURSOR_CLOSE_ON_COMMIT OFF"
                coll.Add(sql)
                sql = "ALTER DATABASE [" + databaseIdentifier + "] SET CURSOR_DEFAULT GLOBAL"
                coll.Add(sql)
                sql = "ALTER DATABASE [" + databaseIdentifier + "] SET QUOTED_IDENTIFIER OFF"
                coll.Add(sql)
                sql = "ALTER DATABASE [" + databaseIdentifier + "] SET ANSI_WARNINGS OFF"
                coll.Add(sql)
                sql = "ALTER DATABASE [" + databaseIdentifier + "] SET AUTO_CREATE_STATISTICS ON"
                coll.Add(sql)
                sql = "ALTER DATABASE [" + databaseIdentifier + "] SET AUTO_UPDATE_STATISTICS ON"
                coll.Add(sql)
            End If

            ' Each statement runs as its own call on the master connection. result is overwritten
            ' on every success, so it is True only when the loop finishes. The first failure sets
            ' it False and Exit For skips the rest. Steps that already ran are not undone, so the
            ' database can be left with only some options applied.
            Dim server As New MXServer.MXServer
            Dim command As String
            For Each command In coll
                If server.svrMX_Execute(MasterConnectionString, command, sError) Then
                    result = True
                Else
                    ' Failure details go to the trace only when DebugLogging is on; otherwise the
                    ' caller sees just False.
                    If LiveLinkConfiguration.DebugLogging Then
                        MxLogger.LogErrorToTrace("LiveLink - CreateDatabase() - SQL: {0}", command)
                        MxLogger.LogErrorToTrace("LiveLink - CreateDatabase() - Error: {0}", sError)
                    End If
                    result = False
                    Exit For
                End If
            Next
            server = Nothing

        Catch ex As Exception
            If LiveLinkConfiguration.DebugLogging Then MxLogger.LogErrorToTrace("LiveLink - CreateDatabase() - Exception - {0}", ex.StackTrace)
            result = False
        End Try

        Return result
    End Function

#End Region

#Region "DataLayer"
    ''' <summary>
    ''' Returns one CREATE TABLE statement with no existence check. Each caller queues
    ''' AlterLocalUsersTableSQL right after it. On a database where tbLocalUsers already exists, the
    ''' CREATE fails and only the guarded column additions take effect, which still marks that run
    ''' as failed in the calling loop.
    ''' </summary>
    Public Function GenerateLocalUsersTableSQL() As String
        Dim result As New StringBuilder(256)

        result.AppendLine("CREATE TABLE tbLocalUsers (")
        result.AppendLine("UserId bigint NOT NULL ,")
        result.AppendLine("UserName nvarchar (50) NOT NULL ,")
        result.AppendLine("UserPassword nvarchar (150) NULL ,")
        result.AppendLine("EntityID bigint NULL ,")
        result.AppendLine("FirstName nvarchar (35) NOT NULL ,")
        result.AppendLine("LastName nvarchar (35) NOT NULL ,")
        result.AppendLine("POSIDName nvarchar (50) NOT NULL ,")
        result.AppendLine("EmployeeId bigint NULL, ")
        result.AppendLine("EmployeeNumber nvarchar(50) NULL, ")
        result.AppendLine("Fingerprint varchar(MAX) NULL, ")
        ' IsManager has a default of 0 but no NOT NULL. Rows inserted without the column get 0,
        ' and an explicit NULL is still accepted.
        result.AppendLine("IsManager BIT DEFAULT 0 ")
        result.AppendLine(")")

        Return result.ToString()
    End Function

    ''' <summary>
    ''' Builds the commands table with an identity key starting at 1 and a clustered primary key on
    ''' that key. It is queued only when LiveLinkConfiguration.TimeClockAvailable is set. It has no
    ''' existence check, so on later runs it fails because the table exists and counts as a failed
    ''' statement in the calling loop.
    ''' </summary>
    Public Function GenerateCommandsTableSQL() As String
        Dim result As New StringBuilder(256)
        result.AppendLine("CREATE TABLE [dbo].[tbCommands](")
        result.AppendLine("[CommandID] BIGINT IDENTITY(1,1) NOT NULL,")
        result.AppendLine("[Application] INT NOT NULL,")
        result.AppendLine("[Command] INT NOT NULL,")
        result.AppendLine("[CommandDate] DATETIME NOT NULL,")
        result.AppendLine("[Executed] BIT NOT NULL")
        result.AppendLine("CONSTRAINT [PK_tbCommands] PRIMARY KEY CLUSTERED ")
        result.AppendLine("(")
        result.AppendLine("[CommandID] ASC ")
        result.AppendLine(")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]")
        result.AppendLine(") ON [PRIMARY]")

        Return result.ToString()
    End Function

    ''' <summary>
    ''' Appends one guarded ALTER per column to the caller's list. The server skips each one when
    ''' syscolumns already lists that column for tbLocalUsers, so the list can run any number of
    ''' times. New columns are nullable, with IsManager defaulting to 0, so existing rows need no
    ''' values.
    ''' </summary>
    Private Sub AlterLocalUsersTableSQL(ByVal sqlArray As ArrayList)
        Dim result As New StringBuilder(256)

        result.Append("if not exists (select 1 from syscolumns where name='UserId' and id = object_id(N'tbLocalUsers'))")
        result.Append(" ALTER TABLE tbLocalUsers ADD UserId BIGINT NULL")

        sqlArray.Add(result.ToString())

        ' A fresh builder for each statement keeps each ALTER a separate list entry. In the
        ' calling loops, which continue past errors, one failing column therefore does not stop
        ' the others.
        result = New StringBuilder(256)

        result.Append("if not exists (select 1 from syscolumns where name='EmployeeId' and id = object_id(N'tbLocalUsers'))")
        result.Append(" ALTER TABLE tbLocalUsers ADD EmployeeId BIGINT NULL")

        sqlArray.Add(result.ToString())

        result = New StringBuilder(256)

        result.Append("if not exists (select 1 from syscolumns where name='UserPassword' and id = object_id(N'tbLocalUsers'))")
        result.Append(" ALTER TABLE tbLocalUsers ADD UserPassword NVARCHAR(150) NULL")

        sqlArray.Add(result.ToString())

        result = New StringBuilder(256)

        result.Append("if not exists (select 1 from syscolumns where name='EmployeeNumber' and id = object_id(N'tbLocalUsers'))")
        result.Append(" ALTER TABLE tbLocalUsers ADD EmployeeNumber NVARCHAR(50) NULL")

        sqlArray.Add(result.ToString())

        result = New StringBuilder(256)
        result.Append("if not exists (select 1 from syscolumns where name='Fingerprint' and id = object_id(N'tbLocalUsers'))")
        result.Append(" ALTER TABLE tbLocalUsers ADD Fingerprint VARCHAR(MAX) NULL")
        sqlArray.Add(result.ToString())

        result = New StringBuilder(256)
        result.Append("if not exists (select 1 from syscolumns where name='IsManager' and id = object_id(N'tbLocalUsers'))")
        result.Append(" ALTER TABLE tbLocalUsers ADD IsManager BIT DEFAULT 0")
        sqlArray.Add(result.ToString())
    End Sub

    ''' <summary>
    ''' Creates the local-users table under the custom owner in the MICROS-branch database, using
    ''' real for numeric ids and varchar for text. The same batch grants all privileges to public
    ''' and commits. The caller runs it only when object_id('tbLocalUsers') is null.
    ''' </summary>
    Public Function GenerateLocalUsersTableSybase() As String
        Dim result As New StringBuilder(256)

        result.AppendLine("create table custom.tbLocalUsers (")
        result.AppendLine("UserId real NOT NULL ,")
        result.AppendLine("UserName varchar (50) NOT NULL ,")
        result.AppendLine("UserPassword varchar (150) NULL ,")
        result.AppendLine("EntityID real NULL ,")
        result.AppendLine("FirstName varchar (35) NOT NULL ,")
        result.AppendLine("LastName varchar (35) NOT NULL ,")
        result.AppendLine("POSIDName varchar (50) NOT NULL ,")
        result.AppendLine("EmployeeId real NOT NULL ")
        result.AppendLine(");")
        result.AppendFormat("   grant all privileges on custom.tbLocalUsers to public {0}", SybaseCommitWork)

        Return result.ToString()
    End Function

    ''' <summary>
    ''' Builds guarded column additions in the dialect of the MICROS-branch database. IF NOT EXISTS
    ''' probes systable joined to syscolumn by their key, and each block ends with END IF plus
    ''' SybaseCommitWork, so every addition is committed before the next entry runs. EmployeeId is
    ''' NOT NULL in the CREATE above but is added as nullable here, so a table upgraded this way
    ''' ends up with a nullable EmployeeId.
    ''' </summary>
    Private Sub AlterLocalUsersTableSybase(ByVal sqlArray As ArrayList)
        Dim result As New StringBuilder(256)

        result.Append("IF NOT EXISTS (SELECT column_name FROM systable T KEY JOIN syscolumn C ")
        result.AppendLine("WHERE table_name = 'tbLocalUsers' AND column_name = 'UserId') THEN ")
        result.AppendLine("ALTER TABLE custom.tbLocalUsers ")
        result.AppendLine("ADD UserId real NULL ")
        result.AppendFormat("END IF {0}", SybaseCommitWork)
        sqlArray.Add(result.ToString())

        result = New StringBuilder(256)

        result.Append("IF NOT EXISTS (SELECT column_name FROM systable T KEY JOIN syscolumn C ")
        result.AppendLine("WHERE table_name = 'tbLocalUsers' AND column_name = 'UserPassword') THEN ")
        result.AppendLine("ALTER TABLE custom.tbLocalUsers ")
        result.AppendLine("ADD UserPassword varchar (150) NULL ")
        result.AppendFormat("END IF {0}", SybaseCommitWork)
        sqlArray.Add(result.ToString())

        result = New StringBuilder(256)

        result.Append("IF NOT EXISTS (SELECT column_name FROM systable T KEY JOIN syscolumn C ")
        result.AppendLine("WHERE table_name = 'tbLocalUsers' AND column_name = 'EmployeeId') THEN ")
        result.AppendLine("ALTER TABLE custom.tbLocalUsers ")
        result.AppendLine("ADD EmployeeId real NULL ")
        result.AppendFormat("END IF {0}", SybaseCommitWork)
        sqlArray.Add(result.ToString())

        result = New StringBuilder(256)

        result.Append("IF NOT EXISTS (SELECT column_name FROM systable T KEY JOIN syscolumn C ")
        result.AppendLine("WHERE table_name = 'tbLocalUsers' AND column_name = 'EmployeeNumber') THEN ")
        result.AppendLine("ALTER TABLE custom.tbLocalUsers ")
        result.AppendLine("ADD EmployeeNumber varchar(50) NULL ")
        result.AppendFormat("END IF {0}", SybaseCommitWork)
        sqlArray.Add(result.ToString())
    End Sub

    ''' <summary>
    ''' Appends guarded schema upgrades for tbSalesMain and tbStoreInfo, shared by the PARJOURNAL,
    ''' ALOHA and generic branches. Each statement checks the catalog first, so a table that already
    ''' has the change is left untouched. The caller must queue it after the tables exist, because
    ''' object_id on a missing table gives null and the guards would then try to alter a table that
    ''' is not there.
    ''' </summary>
    Private Sub AddNewColumns(ByVal sqlArray As ArrayList)
        Dim result As New StringBuilder(256)

        result.Append("if not exists (select 1 from syscolumns where name='ParentId' and id = object_id(N'tbSalesMain'))")
        result.Append(" ALTER TABLE tbSalesMain ADD ParentId BIGINT NULL")

        sqlArray.Add(result.ToString())

        result = New StringBuilder(256)

        result.Append("if not exists (select 1 from syscolumns where name='BusinessDay' and id = object_id(N'tbSalesMain'))")
        result.Append(" ALTER TABLE tbSalesMain ADD BusinessDay [smalldatetime] NULL")

        sqlArray.Add(result.ToString())

        result = New StringBuilder(256)

        result.Append("if not exists (select 1 from syscolumns where name='ItemTax' and id = object_id(N'tbSalesMain'))")
        result.Append(" ALTER TABLE tbSalesMain ADD ItemTax [money] NULL")

        sqlArray.Add(result.ToString())

        result = New StringBuilder(256)

        result.Append("if not exists (select 1 from syscolumns where name='ItemDiscount' and id = object_id(N'tbSalesMain'))")
        result.Append(" ALTER TABLE tbSalesMain ADD ItemDiscount [money] NULL")

        sqlArray.Add(result.ToString())

        result = New StringBuilder(256)

        result.Append("if not exists (select 1 from syscolumns where name='Status' and id = object_id(N'tbStoreInfo'))")
        result.Append(" ALTER TABLE tbStoreInfo ADD [Status] [tinyint] NULL")

        sqlArray.Add(result.ToString())

        result = New StringBuilder(256)

        result.Append("if not exists (select 1 from syscolumns where name='AdditionalInfo' and id = object_id(N'tbSalesMain'))")
        result.Append(" ALTER TABLE tbSalesMain ADD [AdditionalInfo] [xml] NULL")

        sqlArray.Add(result.ToString())

        result = New StringBuilder(256)
        ' Adding a NOT NULL column to a table that may already hold rows needs a default. The
        ' named DEFAULT 0 constraint fills existing rows with 0, and naming it fixes the
        ' constraint name instead of letting the server generate one.
        result.Append("if not exists (select 1 from syscolumns where name='SyncUsersRequested' and id = object_id(N'tbStoreInfo'))")
        result.Append(" ALTER TABLE dbo.tbStoreInfo ADD SyncUsersRequested BIT NOT NULL")
        result.Append(" Constraint tbStoreInfo_SyncUsersRequested_Default DEFAULT 0")

        sqlArray.Add(result.ToString())

        'If the DB column is already migrated ignore
        result = New StringBuilder(256)
        ' Only a PriceLevel column that is still exactly 20 characters long is widened to 255, so
        ' the statement does nothing once migrated and leaves other lengths alone. The two entries
        ' cover the Unicode and non-Unicode types separately so each column keeps its kind:
        ' NVARCHAR(20) becomes NVARCHAR(255), and VARCHAR(20) becomes VARCHAR(255).
        result.Append("IF EXISTS(SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = N'dbo' AND TABLE_NAME = N'tbSalesMain' AND COLUMN_NAME = N'PriceLevel' AND DATA_TYPE = 'NVARCHAR' AND CHARACTER_MAXIMUM_LENGTH = 20)")
        result.Append(vbTab & "ALTER TABLE tbSalesMain ALTER COLUMN PriceLevel NVARCHAR(255) NULL")

        sqlArray.Add(result.ToString())
        result = New StringBuilder(256)
        result.Append("IF EXISTS(SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = N'dbo' AND TABLE_NAME = N'tbSalesMain' AND COLUMN_NAME = N'PriceLevel' AND DATA_TYPE = 'VARCHAR' AND CHARACTER_MAXIMUM_LENGTH = 20)")
        result.Append(vbTab & "ALTER TABLE tbSalesMain ALTER COLUMN PriceLevel VARCHAR(255) NULL")

        sqlArray.Add(result.ToString())
    End Sub

    ''' <summary>
    ''' Checks that every named column exists on the named table in the MICROS-branch database
    ''' catalog. The names are quoted and joined into an IN list; {"a","b"} becomes 'a','b'. The
    ''' result is True only when the returned row count equals the number of names. A missing
    ''' column, a name listed twice in columnList, or a failed query all give False.
    ''' </summary>
    Public Function ColumnsExistInSybase(ByVal Use_ODBC As Boolean,
                                         ByVal bNoMSA_Flag As Boolean,
                                         ByVal tableName As String,
                                         ByVal columnList As String()) As Boolean
        Dim returnValue As Boolean
        Dim oDataset As DataSet = Nothing
        Dim sError As String = String.Empty
        ' Only the name under which the query result is stored in oDataset.
        Dim tempName = "tempName"
        Dim columnName As String = ""
        For Each column As String In columnList
            ' String.IsNullOrEmpty tells the first name from later ones, so commas go only between
            ' entries.
            columnName += $"{If(String.IsNullOrEmpty(columnName), "", ",")}'{column}'"
        Next

        Dim sql = $"select column_name FROM systable T KEY JOIN syscolumn C WHERE table_name='{tableName}' and column_name in ({columnName})"

        ' Use_ODBC and bNoMSA_Flag are passed straight through to the query helper. When it
        ' returns False, returnValue keeps its default of False.
        If RENVATECGeneric_ListAll(Use_ODBC, sql, tempName, oDataset, sError, bNoMSA_Flag) Then
            If oDataset.Tables(tempName).Rows.Count() = columnList.Length() Then
                returnValue = True
            Else
                returnValue = False
            End If
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' Sets up Tables and Stored Procedures
    ''' </summary>
    ''' <param name="Use_ODBC"></param>
    ''' <param name="POSType"></param>
    ''' <param name="sVersion">If the Stored Procedures should be the old version, then pass "VER2" for this parameter</param>
    ''' <returns></returns>
    Public Function SetupTablesAndStoredProcedures(ByVal Use_ODBC As Boolean,
                                                   ByVal POSType As String,
                                                   Optional ByVal sVersion As String = "") As Boolean
        Dim coll As ArrayList = New ArrayList()
        Dim sql As String
        Dim sError As String = String.Empty
        Dim oData As DataSet = Nothing
        ' This normalising runs before the Try, so a Nothing POSType throws to the caller instead
        ' of returning False.
        POSType = POSType.Trim.ToUpper

        Try
            ' PARJOURNAL and ALOHA create existence-guarded tables in the configured database.
            ' MICROS works against its own database through the ODBC overloads, step by step with
            ' logging. Every other type gets the generic schema plus type-specific objects. An
            ' exception from any branch is caught below and returns False, so statements already
            ' run stay applied.
            Select Case POSType

                Case "PARJOURNAL"
                    'POSType = PARJOURNAL
                    sql = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[tbSalesMain]') AND type in (N'U'))"
                    sql += "CREATE TABLE [dbo].[tbSalesMain] ( "
                    sql += "   [SalesMainID] [bigint] IDENTITY (1, 1) NOT NULL , "
                    sql += "   [RecordType] [varchar] (255) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [TransactionID] [bigint] NULL , "
                    sql += "   [RecordSubType] [varchar] (255) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [EntityID] [float] NULL , "
                    sql += "	[RegisterID] [float] NULL , "
                    sql += "	[PollDate] [varchar] (20) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [PollCount] [float] NULL , "
                    sql += "   [PollAmount] [money] NULL , "
                    sql += "   [ClerkID] [float] NULL , "
                    sql += "   [ClerkName] [varchar] (255) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [CustomerID] [varchar] (255) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [Synced] [int] NULL , "
                    sql += "   [PLUCodeID] [bigint] NULL , "
                    sql += "   [PLUCode] [varchar] (255) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [SequenceNo] [int] NULL , "
                    sql += "   [Flag] [int] NULL , "
                    sql += "   [ApplyTax] [int] NULL , "
                    sql += "   [DateAdded] [datetime] NULL , "
                    sql += "   [SubTypeDescription] [varchar] (255) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [POSTransactionID] [float] NULL, "
                    sql += "   [SyncToken] [varchar] (36) NULL, "
                    sql += "   [ParentId] [bigint] NULL "
                    sql += ") ON [PRIMARY] "
                    ' The IF NOT EXISTS on sys.objects makes the CREATE a no-op when the table is
                    ' already there. Columns missing from this definition, such as BusinessDay,
                    ' ItemTax, ItemDiscount and AdditionalInfo, come from AddNewColumns below.
                    coll.Add(sql)

                    sql = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[tbStoreInfo]') AND type in (N'U'))"
                    sql += "CREATE TABLE [dbo].[tbStoreInfo] ( "
                    sql += "    [StoreID] [smallint] NULL , "
                    sql += "    [RegisterID] [smallint] NULL , "
                    sql += "    [UniqueIDCount] [bigint] NOT NULL, "
                    sql += "    [LastAwake] [datetime] NULL, "
                    sql += "    [Status] [tinyint] NULL "
                    sql += ") ON [PRIMARY] "
                    coll.Add(sql)


                    ' The primary key, the indexes below and the UniqueIDCount default have no
                    ' existence checks. Once they exist, later runs fail on these entries, which
                    ' sets bReturn False while the loop carries on with the rest.
                    sql = "ALTER TABLE [dbo].[tbSalesMain] WITH NOCHECK ADD "
                    sql += "CONSTRAINT [PK_tbSalesMain_1] PRIMARY KEY  CLUSTERED "
                    sql += "([SalesMainID]) ON [PRIMARY] "
                    coll.Add(sql)

                    ' These single-column indexes are created by name. The ALOHA and generic
                    ' branches drop the same names and use composite indexes instead.
                    sql = "CREATE  INDEX [RecordType] ON [dbo].[tbSalesMain]([RecordType]) ON [PRIMARY]"
                    coll.Add(sql)
                    sql = "CREATE  INDEX [Synced] ON [dbo].[tbSalesMain]([Synced]) ON [PRIMARY]"
                    coll.Add(sql)
                    sql = "CREATE  INDEX [TransactionID] ON [dbo].[tbSalesMain]([TransactionID]) ON [PRIMARY]"
                    coll.Add(sql)
                    sql = "CREATE  INDEX [SequenceNo] ON [dbo].[tbSalesMain]([SequenceNo]) ON [PRIMARY]"
                    coll.Add(sql)
                    sql = "CREATE  INDEX [RecordSubType] ON [dbo].[tbSalesMain]([RecordSubType]) ON [PRIMARY]"
                    coll.Add(sql)
                    sql = "CREATE  INDEX [PLUCodeID] ON [dbo].[tbSalesMain]([PLUCodeID]) ON [PRIMARY]"
                    coll.Add(sql)
                    sql = "CREATE  INDEX [Flag] ON [dbo].[tbSalesMain]([Flag]) ON [PRIMARY]"
                    coll.Add(sql)
                    sql = "CREATE  INDEX [PollDate] ON [dbo].[tbSalesMain]([PollDate]) ON [PRIMARY]"
                    coll.Add(sql)

                    ' Runs after the CREATE TABLEs so its catalog guards see the tables. On a
                    ' fresh PARJOURNAL table it adds the newer tbSalesMain columns and the
                    ' tbStoreInfo flag. The PriceLevel widening finds no such column here and does
                    ' nothing.
                    AddNewColumns(coll)

                    sql = "ALTER TABLE [dbo].[tbStoreInfo] ADD "
                    sql += "CONSTRAINT [DF_tbStoreInfo_UniqueIDCount] DEFAULT (0) FOR [UniqueIDCount]"
                    coll.Add(sql)

                    ' Whether sysobjects already lists the procedure decides between CREATE and
                    ' ALTER. If the lookup itself fails, CREATE is tried.
                    sql = "SELECT * FROM [dbo].[sysobjects] WHERE id = object_id(N'[dbo].[qryRENVATECStoreInfo_GetUniqueID]') AND OBJECTPROPERTY(id, N'IsProcedure') = 1"
                    If RENVATECGeneric_ListAll(sql, "Objects", oData, sError) Then
                        If oData.Tables("Objects").Rows.Count <= 0 Then
                            sql = "CREATE PROCEDURE [dbo].[qryRENVATECStoreInfo_GetUniqueID] AS " & vbNewLine
                        Else
                            sql = "ALTER PROCEDURE [dbo].[qryRENVATECStoreInfo_GetUniqueID] AS " & vbNewLine
                        End If
                    Else
                        sql = "CREATE PROCEDURE [dbo].[qryRENVATECStoreInfo_GetUniqueID] AS " & vbNewLine
                    End If
                    ' Increments the counter and reads it back inside one transaction. The
                    ' update's lock lasts until commit, so a concurrent caller waits rather than
                    ' reading the same value. The update and select cover every row of
                    ' tbStoreInfo, so the procedure returns one value per row, and nothing when
                    ' the table is empty.
                    sql += "BEGIN TRANSACTION " & vbNewLine
                    sql += "    Update tbStoreInfo Set UniqueIDCount = UniqueIDCount + 1 " & vbNewLine
                    sql += "    Select UniqueIDCount from tbStoreInfo " & vbNewLine
                    sql += "COMMIT TRANSACTION "
                    coll.Add(sql)

                    ' The local-users CREATE is followed by its guarded ALTERs, so the pair brings
                    ' the table up to date whether or not it already existed.
                    coll.Add(GenerateLocalUsersTableSQL())
                    AlterLocalUsersTableSQL(coll)
                    'Ensure LiveLinkServices is configured before processing
                    If LiveLinkConfiguration.TimeClockAvailable Then
                        coll.Add(GenerateCommandsTableSQL())
                    End If

                    'Execute all instructions in Microsoft SQL

                    Dim bReturn As Boolean = True
                    ' Every statement runs even after a failure. bReturn records that at least one
                    ' failed, and sError holds only the last error.
                    For Each entry As String In coll
                        If Not RENVATECGeneric_Execute(entry, sError) Then
                            bReturn = False
                        End If
                    Next
                    Return bReturn

                Case "ALOHA"

                    ' ALOHA's tbSalesMain differs from PARJOURNAL's by declaring PriceLevel and
                    ' BusinessDay in the CREATE itself. Its tbStoreInfo also carries the NOT NULL
                    ' columns LastDate and LastTransaction, whose defaults are added further down.
                    sql = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[tbSalesMain]') AND type in (N'U'))"
                    sql += "CREATE TABLE [dbo].[tbSalesMain] ( "
                    sql += "   [SalesMainID] [bigint] IDENTITY (1, 1) NOT NULL , "
                    sql += "   [RecordType] [varchar] (255) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [TransactionID] [bigint] NULL , "
                    sql += "   [RecordSubType] [varchar] (255) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [EntityID] [float] NULL , "
                    sql += "	[RegisterID] [float] NULL , "
                    sql += "	[PollDate] [varchar] (20) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [PollCount] [float] NULL , "
                    sql += "   [PollAmount] [money] NULL , "
                    sql += "   [ClerkID] [float] NULL , "
                    sql += "   [ClerkName] [varchar] (255) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [CustomerID] [varchar] (255) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [Synced] [int] NULL , "
                    sql += "   [PLUCodeID] [bigint] NULL , "
                    sql += "   [PLUCode] [varchar] (255) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [SequenceNo] [int] NULL , "
                    sql += "   [Flag] [int] NULL , "
                    sql += "   [ApplyTax] [int] NULL , "
                    sql += "   [PriceLevel] [varchar] (255) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [DateAdded] [datetime] NULL , "
                    sql += "   [SubTypeDescription] [varchar] (255) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [POSTransactionID] [float] NULL, "
                    sql += "   [SyncToken] [varchar] (36) NULL, "
                    sql += "   [ParentId] [bigint] NULL, "
                    sql += "   [BusinessDay] [smalldatetime] NULL "
                    sql += ") ON [PRIMARY] "
                    coll.Add(sql)

                    sql = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[tbStoreInfo]') AND type in (N'U'))"
                    sql += "CREATE TABLE [dbo].[tbStoreInfo] ( "
                    sql += "    [StoreID] [smallint] NULL , "
                    sql += "    [RegisterID] [smallint] NULL , "
                    sql += "    [UniqueIDCount] [bigint] NOT NULL , "
                    sql += "    [LastDate] [varchar] (20) COLLATE SQL_Latin1_General_CP1_CI_AS NOT NULL , "
                    sql += "    [LastTransaction] [bigint] NOT NULL, "
                    sql += "    [LastAwake] [datetime] NULL, "
                    sql += "    [Status] [tinyint] NULL "
                    sql += ") ON [PRIMARY] "
                    coll.Add(sql)

                    ' Guarded like the other tables. Its primary key and two indexes are added
                    ' later with their own catalog checks, so a rerun skips them when they are
                    ' present.
                    sql = "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[tbExtendedPOSData]') AND type in (N'U'))"
                    sql += "CREATE TABLE [dbo].[tbExtendedPOSData]( "
                    sql += "   [ExtendedPOSId] [bigint] IDENTITY(1,1) NOT NULL, "
                    sql += "   [ActionTypeId] [int] NOT NULL, "
                    sql += "   [EntityId] [int] NOT NULL, "
                    sql += "   [POSTransactionId] [bigint] NOT NULL, "
                    sql += "   [BusinessDay] [datetime] NOT NULL, "
                    sql += "   [TransactionDate] [datetime] NOT NULL,"
                    sql += "   [DateAdded] [datetime] NOT NULL, "
                    sql += "   [POSData] [varchar](max) NOT NULL, "
                    sql += "   [Synced] [int] NULL, "
                    sql += "   [SyncToken] [nvarchar](36) NULL "
                    sql += ") ON [PRIMARY] "
                    coll.Add(sql)

                    sql = "ALTER TABLE [dbo].[tbSalesMain] WITH NOCHECK ADD "
                    sql += "CONSTRAINT [PK_tbSalesMain_1] PRIMARY KEY  CLUSTERED "
                    sql += "([SalesMainID]) ON [PRIMARY] "
                    coll.Add(sql)

                    ' WITH VALUES makes the server write 0 into existing rows, not only into
                    ' future inserts. There is no guard, so once the column exists this ALTER
                    ' fails and sets bReturn False while the loop continues.
                    sql = "ALTER TABLE [dbo].[tbSalesMain] ADD "
                    sql += "[TransactionVersion] [int] null DEFAULT 0 WITH VALUES"
                    coll.Add(sql)

                    ' New rows that give no Synced value get 100.
                    sql = "ALTER TABLE [dbo].[tbSalesMain] ADD "
                    sql += "CONSTRAINT	[DF_tbSalesMain_Synced] DEFAULT 100 FOR Synced "
                    coll.Add(sql)
                    sql = "if not exists (select 1 from sysindexes where name='Synced' and id = object_id(N'tbSalesMain'))"
                    sql += " CREATE  INDEX [Synced] ON [dbo].[tbSalesMain]([Synced]) ON [PRIMARY]"
                    coll.Add(sql)

                    ' The composite indexes are created only when sysindexes has no index of the
                    ' same name on tbSalesMain. They are queued before the older single-column
                    ' indexes are dropped, and the single-column Synced index is kept.
                    sql = "if not exists (select 1 from sysindexes where name='IX_tbSalesMain_RecordTypeSynced' and id = object_id(N'tbSalesMain')) "
                    sql += " CREATE INDEX IX_tbSalesMain_RecordTypeSynced ON dbo.tbSalesMain(RecordType,Synced) "
                    coll.Add(sql)

                    sql = "if not exists (select 1 from sysindexes where name='IX_tbSalesMain_TransactionIDPollDateTransactionVersionRecordType' and id = object_id(N'tbSalesMain')) "
                    sql += " CREATE INDEX IX_tbSalesMain_TransactionIDPollDateTransactionVersionRecordType ON dbo.tbSalesMain(TransactionID,PollDate,TransactionVersion,RecordType) INCLUDE (Synced, SyncToken) "
                    coll.Add(sql)

                    sql = "if not exists (select 1 from sysindexes where name='IX_tbSalesMain_BusinessDayRecordTypeSubType' and id = object_id(N'tbSalesMain')) "
                    sql += " CREATE INDEX IX_tbSalesMain_BusinessDayRecordTypeSubType ON dbo.tbSalesMain(BusinessDay,RecordType,RecordSubType) "
                    coll.Add(sql)

                    sql = "if not exists (select 1 from sysindexes where name='IX_tbSalesMain_BusinessDaySynced' and id = object_id(N'tbSalesMain')) "
                    sql += " CREATE INDEX IX_tbSalesMain_BusinessDaySynced ON dbo.tbSalesMain(BusinessDay,Synced) "
                    coll.Add(sql)

                    sql = "if not exists (select 1 from sysindexes where name='IX_tbSalesMain_EntityIDBusinessDayRegisterIDTransactionID' and id = object_id(N'tbSalesMain')) "
                    sql += " CREATE INDEX IX_tbSalesMain_EntityIDBusinessDayRegisterIDTransactionID ON dbo.tbSalesMain(EntityID, BusinessDay, RegisterID, TransactionID) INCLUDE (TransactionVersion, Synced) "
                    coll.Add(sql)

                    sql = "if not exists (select 1 from sysindexes where name='IX_tbSalesMain_PLUCode_RecordType_Synced_TransactionVersion' and id = object_id(N'tbSalesMain')) "
                    sql += " CREATE INDEX IX_tbSalesMain_PLUCode_RecordType_Synced_TransactionVersion ON dbo.tbSalesMain(PLUCode, RecordType, Synced, TransactionVersion) "
                    coll.Add(sql)

                    ' Removes the older single-column indexes by name if they exist; each drop is
                    ' guarded, so reruns do nothing.
                    sql = "if exists (select 1 from sysindexes where name='RecordType' and id = object_id(N'tbSalesMain'))"
                    sql += " DROP INDEX RecordType ON dbo.tbSalesMain"
                    coll.Add(sql)

                    sql = "if exists (select 1 from sysindexes where name='TransactionID' and id = object_id(N'tbSalesMain'))"
                    sql += " DROP INDEX TransactionID ON dbo.tbSalesMain"
                    coll.Add(sql)

                    sql = "if exists (select 1 from sysindexes where name='SequenceNo' and id = object_id(N'tbSalesMain'))"
                    sql += " DROP INDEX SequenceNo ON dbo.tbSalesMain"
                    coll.Add(sql)

                    sql = "if exists (select 1 from sysindexes where name='RecordSubType' and id = object_id(N'tbSalesMain'))"
                    sql += " DROP INDEX RecordSubType ON dbo.tbSalesMain"
                    coll.Add(sql)

                    sql = "if exists (select 1 from sysindexes where name='PLUCodeID' and id = object_id(N'tbSalesMain'))"
                    sql += " DROP INDEX PLUCodeID ON dbo.tbSalesMain"
                    coll.Add(sql)

                    sql = "if exists (select 1 from sysindexes where name='PLUCode' and id = object_id(N'tbSalesMain'))"
                    sql += " DROP INDEX PLUCode ON dbo.tbSalesMain"
                    coll.Add(sql)

                    sql = "if exists (select 1 from sysindexes where name='Flag' and id = object_id(N'tbSalesMain'))"
                    sql += " DROP INDEX Flag ON dbo.tbSalesMain"
                    coll.Add(sql)

                    sql = "ALTER TABLE [dbo].[tbStoreInfo] ADD "
                    sql += "CONSTRAINT [DF_tbStoreInfo_UniqueIDCount] DEFAULT (0) FOR [UniqueIDCount]"
                    coll.Add(sql)

                    ' LastDate is a NOT NULL text column, so it gets a fixed text default rather
                    ' than a date.
                    sql = "ALTER TABLE [dbo].[tbStoreInfo] ADD "
                    sql += "CONSTRAINT [DF_tbStoreInfo_LastDate] DEFAULT ('01-Jan-1900 00:00:00') FOR [LastDate]"
                    coll.Add(sql)

                    sql = "ALTER TABLE [dbo].[tbStoreInfo] ADD "
                    sql += "CONSTRAINT [DF_tbStoreInfo_LastTransaction] DEFAULT (0) FOR [LastTransaction]"
                    coll.Add(sql)

                    sql = "IF NOT EXISTS (select 1 from sysobjects where name='PK_tbExtendedPOSData' and parent_obj = object_id(N'tbExtendedPOSData'))"
                    sql += "ALTER TABLE [dbo].[tbExtendedPOSData] WITH NOCHECK ADD "
                    sql += "CONSTRAINT [PK_tbExtendedPOSData] PRIMARY KEY  CLUSTERED "
                    sql += "([ExtendedPOSId]) ON [PRIMARY] "
                    coll.Add(sql)

                    sql = "if not exists (select 1 from sysindexes where name='tbExtendedPOSData_EntityBusinessDay' and id = object_id(N'tbExtendedPOSData')) "
                    sql += " CREATE INDEX tbExtendedPOSData_EntityBusinessDay ON dbo.tbExtendedPOSData(EntityId, BusinessDay) INCLUDE (ActionTypeId) "
                    coll.Add(sql)

                    sql = "if not exists (select 1 from sysindexes where name='tbExtendedPOSData_BusinessDaySynced' and id = object_id(N'tbExtendedPOSData')) "
                    sql += " CREATE INDEX tbExtendedPOSData_BusinessDaySynced ON dbo.tbExtendedPOSData(BusinessDay, Synced) "
                    coll.Add(sql)

                    ' SP must be the latest version because V2 doesn't supported Aloha. (is not commonly used)
                    sql = "CREATE PROCEDURE qryRENVATECStoreInfo_GetUniqueID AS " & vbNewLine
                    ' This body has no transaction, and the CREATE has no existence check. It
                    ' updates and then selects every row of tbStoreInfo. When the procedure
                    ' already exists, the CREATE fails and counts as a failed statement.
                    sql += "    Update tbStoreInfo Set UniqueIDCount = UniqueIDCount + 1 " & vbNewLine
                    sql += "    Select UniqueIDCount from tbStoreInfo"
                    coll.Add(sql)

                    ' Runs after the tables exist. For a fresh ALOHA table it adds ItemTax,
                    ' ItemDiscount, AdditionalInfo and the tbStoreInfo flag. It widens PriceLevel
                    ' only where that column is still 20 characters long.
                    AddNewColumns(coll)

                    coll.Add(GenerateLocalUsersTableSQL())
                    AlterLocalUsersTableSQL(coll)

                    'Ensure LiveLinkServices is configured before processing
                    If LiveLinkConfiguration.TimeClockAvailable Then
                        coll.Add(GenerateCommandsTableSQL())
                    End If

                    'Execute all instructions in Microsoft SQL
                    Dim bReturn As Boolean = True
                    For Each entry As String In coll
                        If Not RENVATECGeneric_Execute(entry, sError) Then
                            bReturn = False
                        End If
                    Next
                    Return bReturn

                Case "MICROS"
                    'Check for Micros 8.x requirements (tbSalesMain)
                    SetupTableSalesMainForMicros(Use_ODBC)

                    ' The MICROS branch returns this flag. Every failing step below sets it False
                    ' and logs the error, and later steps still run. Errors inside
                    ' SetupTableSalesMainForMicros are only logged and do not affect it.
                    Dim bActionCompleted As Boolean = True
                    ' Chooses between the created and altered log messages. It starts True and is
                    ' set False when an existing procedure is found.
                    Dim bCreateProcedure As Boolean = True

                    '''''''''''''''''''''''''''''''
                    ' Setup tbStoreInfo table
                    '''''''''''''''''''''''''''''''
                    ' Check for SAP3.x requirements (tbStoreInfo)
                    sql = "SELECT object_id('tbStoreInfo') As ObjectId;"
                    ' object_id returns one row whose value is null when the object is missing.
                    ' Rows(0) is therefore present whenever the query succeeds, and the null test
                    ' decides whether to create the table. When the query fails, nothing is
                    ' created or logged.
                    If RENVATECGeneric_ListAll(Use_ODBC, sql, "Objects", oData, sError, True) Then
                        If oData.Tables("Objects").Rows(0).Item("ObjectId") Is System.DBNull.Value Then
                            ' Create table if it doesn't already exist
                            sql = "    create table custom.tbStoreInfo("
                            ' This dialect uses integer ids and a column default of 0 for the
                            ' counter. The grant and commit are part of the same batch.
                            sql += "      StoreID integer NULL , "
                            sql += "      RegisterID integer NULL , "
                            sql += "      UniqueIDCount integer NOT NULL DEFAULT(0), "
                            sql += "      LastAwake DATETIME NULL "
                            sql += "      );"
                            sql += "    grant all privileges on custom.tbStoreinfo to public; commit work; "

                            ' coll is empty before this Add, so the loop below runs just this one
                            ' statement.
                            coll.Add(sql)

                            For Each entry As String In coll
                                If Not RENVATECGeneric_Execute(Use_ODBC, entry, sError) Then
                                    bActionCompleted = False
                                    LogEvent("Table setup error (tbStoreInfo): " & sError & vbCrLf & vbCrLf & _
                                        "Sql: " & entry, EventLogEntryType.Error)
                                End If
                            Next

                            If bActionCompleted Then
                                LogEvent("tbStoreInfo table created", EventLogEntryType.Information)

                                ' The store id is copied from the POS location setting only once,
                                ' right after the table is created. The query turns a null field
                                ' into -1, which is numeric and so is inserted as -1. A value is
                                ' inserted only when exactly one row comes back and it is numeric:
                                ' '1234' is inserted, 'Main St' is skipped.
                                coll.Clear()
                                sql = "SELECT Top 1 IsNull(location_name_2, -1) AS EntityId From micros.rest_def"
                                If RENVATECGeneric_ListAll(Use_ODBC, sql, "StoreInfo", oData, sError, True) Then
                                    If oData.Tables("StoreInfo").Rows.Count = 1 AndAlso IsNumeric(oData.Tables("StoreInfo").Rows(0)("EntityId")) Then
                                        ' The value is pasted into the SQL text, so the IsNumeric
                                        ' check above is what keeps it a number.
                                        sql = String.Format("INSERT INTO custom.tbStoreInfo (StoreId) VALUES ({0}){1}", oData.Tables("StoreInfo").Rows(0)("EntityId"), SybaseCommitWork)
                                        coll.Add(sql)

                                        For Each entry As String In coll
                                            If Not RENVATECGeneric_Execute(Use_ODBC, entry, sError) Then
                                                bActionCompleted = False
                                                LogEvent("Table setup error (tbStoreInfo - StoreId): " & sError & vbCrLf & vbCrLf & _
                                                    "Sql: " & entry, EventLogEntryType.Error)
                                            End If
                                        Next

                                        If bActionCompleted Then
                                            LogEvent("StoreId migrated to tbStoreInfo from micros.rest_def", EventLogEntryType.Information)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Only VER2 drops the two export procedures and rebuilds the GetCheck
                    ' procedure. Any other sVersion, including the default empty string, leaves
                    ' those procedures as they are.
                    If sVersion = "VER2" Then
                        ' For version 2 of the LiveLink Interface, we need to drop the newer stored procedures to allow customers to roll back.

                        sql = "if NOT (select object_id('custom.spObleTia_SalesExport')) IS NULL Then "
                        ' The drop sits inside an IF on object_id, so it succeeds whether or not
                        ' the procedure exists. That is why the success message says "if it
                        ' existed".
                        sql &= "   DROP PROCEDURE custom.spObleTia_SalesExport "
                        sql &= "end if ; commit work; "

                        If Not RENVATECGeneric_Execute(Use_ODBC, sql, sError) Then
                            bActionCompleted = False
                            LogEvent("Table setup error (Dropping SalesExport stored procedure): " & sError, EventLogEntryType.Error)
                        Else
                            LogEvent("Procedure spObleTia_SalesExport dropped if it existed.", EventLogEntryType.Information)
                        End If

                        sql = "if NOT (select object_id('custom.spObletia_TA_Export')) IS NULL Then "
                        sql &= "   DROP PROCEDURE custom.spObletia_TA_Export "
                        sql &= "end if ; commit work; "

                        If Not RENVATECGeneric_Execute(Use_ODBC, sql, sError) Then
                            bActionCompleted = False
                            LogEvent("Table setup error (Dropping TAExport stored procedure): " & sError, EventLogEntryType.Error)
                        Else
                            LogEvent("Procedure spObletia_TA_Export dropped if it existed.", EventLogEntryType.Information)
                        End If

                        ' Three catalog probes decide which optional parts of the GetCheck query
                        ' are emitted. Each flag stays False when its probe fails, so a lookup
                        ' error simply leaves those columns and joins out.
                        Dim bParentDtlColumnExist As Boolean = False
                        Dim parentDtlColumnSQL = "select column_name FROM systable T KEY JOIN syscolumn C" & vbCrLf
                        parentDtlColumnSQL &= "WHERE table_name='mi_dtl' and column_name='parent_dtl_seq'"

                        Dim bVoidChkSeqColumnExist As Boolean = False
                        Dim voidChkSeqColumnExistSQL = "select column_name FROM systable T KEY JOIN syscolumn C" & vbCrLf
                        voidChkSeqColumnExistSQL &= "WHERE table_name='chk_dtl' and column_name='void_chk_seq'"


                        Dim bPrefixOverrideLvlColumnExist As Boolean = False
                        Dim prefixOverrideLvlColumnExistSQL = "select column_name FROM systable T KEY JOIN syscolumn C" & vbCrLf
                        prefixOverrideLvlColumnExistSQL &= "WHERE table_name='mi_dtl' and column_name='prefix_override_level'"

                        Dim bResult As Boolean = RENVATECGeneric_ListAll(Use_ODBC, parentDtlColumnSQL, "ParentDtlColumnExist", oData, sError, True)
                        If (bResult) Then
                            If oData.Tables("ParentDtlColumnExist").Rows.Count = 0 Then
                                bParentDtlColumnExist = False
                            Else
                                bParentDtlColumnExist = True
                            End If
                        End If

                        bResult = RENVATECGeneric_ListAll(Use_ODBC, voidChkSeqColumnExistSQL, "VoidChkSeqColumnExist", oData, sError, True)
                        If (bResult) Then
                            If oData.Tables("VoidChkSeqColumnExist").Rows.Count = 0 Then
                                bVoidChkSeqColumnExist = False
                            Else
                                bVoidChkSeqColumnExist = True
                            End If
                        End If

                        bResult = RENVATECGeneric_ListAll(Use_ODBC, prefixOverrideLvlColumnExistSQL, "PrefixOverrideLvlColumnExist", oData, sError, True)
                        If (bResult) Then
                            If oData.Tables("PrefixOverrideLvlColumnExist").Rows.Count = 0 Then
                                bPrefixOverrideLvlColumnExist = False
                            Else
                                bPrefixOverrideLvlColumnExist = True
                            End If
                        End If

                        ' object_id decides CREATE or ALTER. The body that follows is identical
                        ' either way.
                        sql = "SELECT object_id('custom.spObleTia_GetCheck') As ObjectId;"
                        If RENVATECGeneric_ListAll(Use_ODBC, sql, "Objects", oData, sError, True) Then
                            If oData.Tables("Objects").Rows(0).Item("ObjectId") Is System.DBNull.Value Then
                                sql = "CREATE PROCEDURE custom.spObleTia_GetCheck(@chk_seq SEQ_NUM) " & vbCrLf
                            Else
                                sql = "ALTER PROCEDURE custom.spObleTia_GetCheck(@chk_seq SEQ_NUM) " & vbCrLf
                                bCreateProcedure = False
                            End If
                            sql &= "/*" & vbCrLf
                            sql &= "    -- Procedure written by Alex Sample, ObleTia Pty Ltd, 28/Sep/2005 " & vbCrLf
                            sql &= "    -- Altered by Alex Sample 7 Dec 2005 to deal with Reopened Checks. " & vbCrLf
                            sql &= "*/" & vbCrLf
                            sql &= "    AS " & vbCrLf
                            sql &= "BEGIN " & vbCrLf
                            ' DISTINCT drops rows that the outer joins below produce more than
                            ' once with identical values in every column.
                            sql &= "       SELECT DISTINCT " & vbCrLf
                            sql &= "        TransactionId=C.chk_seq, " & vbCrLf
                            sql &= "        CheckNumber=C.chk_num, " & vbCrLf
                            sql &= "        RevenueCentre=C.rvc_seq, " & vbCrLf
                            ' The register id comes either from the workstation object number or
                            ' from the check's last workstation sequence. The object-number form
                            ' needs the uws_def join added near the end under the same setting, so
                            ' the two places must stay paired.
                            If LiveLinkConfiguration.MicrosRegisterIdUseObjectNumber Then
                                sql &= "        RegisterId=UWS.obj_num, " & vbCrLf
                            Else
                                sql &= "        RegisterId=C.last_uws_seq, " & vbCrLf
                            End If
                            ' With this option, PollDate falls back to the latest end time among
                            ' the check's transactions when the check has no closed time. That
                            ' value comes from the ACC subquery appended later under the same
                            ' flag.
                            If LiveLinkConfiguration.MicrosAlternateCheckClosedTimeEnabled Then
                                sql &= "        PollDate= coalesce(C.chk_clsd_date_time,ACC.closed_time), " & vbCrLf
                            Else
                                sql &= "        PollDate=C.chk_clsd_date_time, " & vbCrLf
                            End If
                            sql &= "        CheckTotal=C.sub_ttl, " & vbCrLf
                            sql &= "        AmountDueTotal=C.amt_due_ttl, " & vbCrLf
                            sql &= "        CoverCount=C.cov_cnt, " & vbCrLf
                            sql &= "        CheckAdded=C.ob_ccs04_chk_added, " & vbCrLf
                            sql &= "        CheckReopened=C.ob_chk_reopened, " & vbCrLf
                            sql &= "        CheckEdited=C.ob_ccs11_chk_edited, " & vbCrLf
                            sql &= "        CheckNumDetail=C.num_dtl, " & vbCrLf
                            sql &= "        PosServiceType=C.order_type_seq, " & vbCrLf

                            ' Set Pos Order Channel based on the POS value
                            If LiveLinkConfiguration.MicrosOrderChannelEnabled Then

                                ' The order-channel column refers to C.ob_is_api_chk, so it is
                                ' added only when the option is on and that column exists on
                                ' chk_dtl. The WHEN tests run top to bottom, so an employee match
                                ' wins before the API flag is read. A check rung by employee 50
                                ' with ob_is_api_chk 'F' gets 1, not 4.
                                If ColumnsExistInSybase(Use_ODBC, True, "chk_dtl", {"ob_is_api_chk"}) Then

                                    sql &= "	     PosOrderChannel = case " & vbCrLf
                                    sql &= "		  when C.emp_seq = 50 then 1 " & vbCrLf         '  Mobile
                                    sql &= "	      when C.emp_seq = 48 then 3 " & vbCrLf         '  Online
                                    sql &= "	      when C.ob_is_api_chk = 'F' then 4 -- In store - person" & vbCrLf
                                    sql &= "		  when D.dtl_name = 'CLI Order Marker' then 2 -- In store - phone " & vbCrLf
                                    sql &= "		 else " & vbCrLf
                                    sql &= "	 		 0 -- UNKNOWN	" & vbCrLf
                                    sql &= "	     end, " & vbCrLf

                                End If
                            End If

                            ' The void columns exist only when chk_dtl has void_chk_seq. They come
                            ' from the VD subquery joined further down under the same flag, so
                            ' both places must change together.
                            If bVoidChkSeqColumnExist Then
                                sql &= "        VD.VoidCheckNumDetail, " & vbCrLf
                                sql &= "        VD.VoidLastDetailNum, " & vbCrLf
                                sql &= "        VD.VoidCheckSeq, " & vbCrLf
                                sql &= "        VD.VoidCheckNum, " & vbCrLf
                                sql &= "        VD.ReasonSeq, " & vbCrLf
                            End If
                            sql &= "        BusinessDay=T.business_date, " & vbCrLf
                            sql &= "        MTC.tax_class_seq, " & vbCrLf
                            ' The sixteen check information lines come from chk_info_dtl through
                            ' an outer join, so they are null for a check with no info row.
                            sql &= "        CI.line_01, " & vbCrLf
                            sql &= "        CI.line_02, " & vbCrLf
                            sql &= "        CI.line_03, " & vbCrLf
                            sql &= "        CI.line_04, " & vbCrLf
                            sql &= "        CI.line_05, " & vbCrLf
                            sql &= "        CI.line_06, " & vbCrLf
                            sql &= "        CI.line_07, " & vbCrLf
                            sql &= "        CI.line_08, " & vbCrLf
                            sql &= "        CI.line_09, " & vbCrLf
                            sql &= "        CI.line_10, " & vbCrLf
                            sql &= "        CI.line_11, " & vbCrLf
                            sql &= "        CI.line_12, " & vbCrLf
                            sql &= "        CI.line_13, " & vbCrLf
                            sql &= "        CI.line_14, " & vbCrLf
                            sql &= "        CI.line_15, " & vbCrLf
                            sql &= "        CI.line_16, " & vbCrLf

                            ' Get ref field
                            sql &= "        ref=MRD.ref, " & vbCrLf
                            ' ref, ref2 and ref3 come from three groupings of ref_dtl joined by
                            ' different rules. MRD uses the menu item detail, MRD2 a discount's
                            ' parent detail or a tender's ref type 1, and MRD3 a tender with ref
                            ' type 0. Each takes max(ref) per group, so one group contributes one
                            ' value.
                            sql &= "        ref2=MRD2.ref, " & vbCrLf
                            sql &= "        ref3=MRD3.ref, " & vbCrLf

                            sql &= "        ObjectNumber = M.obj_num + 0, " & vbCrLf
                            sql &= "        C.num_chk_info_lines, " & vbCrLf
                            sql &= "        C.num_mi_dtl, " & vbCrLf
                            sql &= "        C.tax_ttl, " & vbCrLf
                            ' For a shared item the count is the share fraction: a 1-of-3 share
                            ' gives 0.333. When the line total is negative, the fraction is forced
                            ' negative with -abs, so a voided 1-of-3 share gives -0.333 whatever
                            ' the numerator's sign. Unshared items use chk_cnt directly.
                            sql &= "        PollCount= " & vbCrLf
                            sql &= "            case when D.ob_item_shared = 'T' then " & vbCrLf
                            sql &= "                case when D.chk_ttl < 0 then " & vbCrLf
                            sql &= "/*" & vbCrLf
                            sql &= "                        -- With split checks only, the fraction component does not get the -ve sign on a voided transaction " & vbCrLf
                            sql &= "                        -- This workaround should work now and when this gets resolved " & vbCrLf
                            sql &= "*/" & vbCrLf
                            sql &= "                        -abs(convert(real,D.shared_numerator)/D.shared_denominator)  " & vbCrLf
                            sql &= "                else " & vbCrLf
                            sql &= "                    convert(real,D.shared_numerator)/D.shared_denominator " & vbCrLf
                            sql &= "                end " & vbCrLf
                            sql &= "            else " & vbCrLf
                            sql &= "                D.chk_cnt " & vbCrLf
                            sql &= "            end, " & vbCrLf
                            ' PollAmount removes inclusive tax from the line total: 11.00 with
                            ' 1.00 inclusive tax gives 10.00. ItemDiscount subtracts in the same
                            ' way from the IDD sums and is null when no discount row joins.
                            sql &= "        PollAmount=D.chk_ttl-D.inclusive_tax_ttl, " & vbCrLf
                            sql &= "        ItemDiscount=IDD.ItemDiscount-IDD.ItemDiscountTax, " & vbCrLf
                            sql &= "        ItemDiscountTax=IDD.ItemDiscountTax, " & vbCrLf
                            sql &= "        Tax=d.inclusive_tax_ttl, " & vbCrLf
                            ' A voided line gets E when it is also an error correction and V
                            ' otherwise. Lines that are not voided get null.
                            sql &= "        VoidFlag= " & vbCrLf
                            sql &= "            case  " & vbCrLf
                            sql &= "                when D.ob_dtl05_void_flag = 'T' and D.ob_error_correct = 'T' then  " & vbCrLf
                            sql &= "                    'E' " & vbCrLf
                            sql &= "                when D.ob_dtl05_void_flag = 'T' and D.ob_error_correct = 'F' then  " & vbCrLf
                            sql &= "                    'V'  " & vbCrLf
                            sql &= "                else " & vbCrLf
                            sql &= "                    null " & vbCrLf
                            sql &= "            end, " & vbCrLf
                            ' ApplyTax is 1 whenever the line carries any inclusive tax, negative
                            ' amounts included, because the test is <> 0.
                            sql &= "        ApplyTax= " & vbCrLf
                            sql &= "            case when D.inclusive_tax_ttl <> 0 then  " & vbCrLf
                            sql &= "                1  " & vbCrLf
                            sql &= "            else  " & vbCrLf
                            sql &= "                0  " & vbCrLf
                            sql &= "            end, " & vbCrLf
                            sql &= "        ClerkId=C.emp_seq, " & vbCrLf
                            sql &= "        ClerkId2=E.obj_num, " & vbCrLf
                            ' The first- and last-name column names are read from configuration
                            ' and pasted in as column references. They must name real columns of
                            ' emp_def, or the procedure fails to compile and the error is logged
                            ' below.
                            sql &= "        ClerkName=TRIM(E." & LiveLinkConfiguration.MicrosFirstNameField & "+' '+E." & LiveLinkConfiguration.MicrosLastNameField & "), " & vbCrLf 'stored as Sup 1 Name
                            sql &= "        SequenceNo=D.dtl_id, " & vbCrLf
                            ' Add Dtl Keys
                            sql &= "        D.trans_seq, " & vbCrLf
                            sql &= "        D.dtl_seq, " & vbCrLf
                            sql &= "        D.dtl_index, " & vbCrLf
                            sql &= "        D.record_type, " & vbCrLf
                            sql &= "        D.dtl_type, " & vbCrLf
                            sql &= "        DD.parent_dtl_seq, " & vbCrLf
                            sql &= "        DD.parent_dtl_id, " & vbCrLf
                            sql &= "        ServiceType=DM.type, " & vbCrLf
                            ' PluCodeId picks its key by detail type: the discount sequence for D,
                            ' the item object number or sequence for M depending on configuration,
                            ' and the tender sequence for T. Any other detail type gets null
                            ' because the CASE has no ELSE.
                            sql &= "        PluCodeId= " & vbCrLf
                            sql &= "            case D.dtl_type when 'D' then " & vbCrLf
                            sql &= "                DM.dsvc_seq " & vbCrLf
                            sql &= "            when 'M' then  " & vbCrLf
                            If LiveLinkConfiguration.MicrosItemUseObjectNumber Then
                                sql &= "                M.obj_num " & vbCrLf
                            Else
                                sql &= "                M.mi_seq " & vbCrLf
                            End If

                            sql &= "            when 'T' then  " & vbCrLf
                            sql &= "                TM.tmed_seq " & vbCrLf
                            sql &= "            end, " & vbCrLf
                            sql &= "        PluCode= " & vbCrLf
                            sql &= "            case  " & vbCrLf
                            sql &= "                when D.dtl_type = 'D' then  " & vbCrLf
                            sql &= "                    convert(varchar(50),DM.name) " & vbCrLf
                            sql &= "                when D.dtl_type = 'M' then  " & vbCrLf
                            sql &= "                    M.name_1 " & vbCrLf
                            sql &= "                when D.dtl_type = 'T' then  " & vbCrLf
                            sql &= "                    TM.name " & vbCrLf
                            sql &= "            end, " & vbCrLf
                            ' PriceLevel is the letter L followed by the menu item's level, so
                            ' level 2 gives L2. It is null for any line that is not a menu item.
                            sql &= "        PriceLevel= " & vbCrLf
                            sql &= "            case  " & vbCrLf
                            sql &= "                when D.dtl_type = 'M' then  " & vbCrLf
                            sql &= "                    'L'+convert(varchar(3),MI.price_lvl)  " & vbCrLf
                            sql &= "                else null " & vbCrLf
                            sql &= "            end, " & vbCrLf
                            ' Uses the same L-prefix rule for the modifier prefix override level,
                            ' and is emitted only when mi_dtl has that column.
                            If bPrefixOverrideLvlColumnExist Then
                                sql &= "        ModifierPrefixOverrideLevel= " & vbCrLf
                                sql &= "            case  " & vbCrLf
                                sql &= "                when MI.prefix_override_level is not null then  " & vbCrLf
                                sql &= "                    'L'+convert(varchar(3),MI.prefix_override_level)  " & vbCrLf
                                sql &= "                else null " & vbCrLf
                                sql &= "            end, " & vbCrLf
                            End If
                            sql &= "        ComboMealNumber=MI.combo_meal_num, " & vbCrLf
                            sql &= "        ComboGroupSeq=MI.combo_grp_seq, " & vbCrLf
                            sql &= "        ModifierDetailSeq=MI.dtl_seq, " & vbCrLf

                            ' ModifierParentDetailSeq is always in the result set. When mi_dtl
                            ' lacks parent_dtl_seq, its value is a literal null.
                            If bParentDtlColumnExist Then
                                sql &= "        ModifierParentDetailSeq=MI.parent_dtl_seq, " & vbCrLf
                            Else
                                sql &= "        ModifierParentDetailSeq=null, " & vbCrLf
                            End If

                            ' The section columns refer to OS and M, so they need the two
                            ' om_section joins added later under the same test.
                            ' UseCombineItemWithPizzaSections runs a catalog query on each call,
                            ' and both calls here must agree for the procedure to compile.
                            If UseCombineItemWithPizzaSections() Then
                                sql &= "        NumberOfSections = OS.num_sections, " & vbCrLf
                                sql &= "        FamilyGroupSeq = M.fam_grp_seq, " & vbCrLf
                            End If
                            ' uws_seq is the last column and has no trailing comma, so every
                            ' optional column emitted above must end with its own comma.
                            sql &= "       C.uws_seq " & vbCrLf

                            sql &= "    FROM " & vbCrLf
                            ' Check, transaction and detail rows are inner-joined, so a check with
                            ' no transaction or detail rows returns nothing. Every later join is
                            ' an outer join that yields nulls when nothing matches, except the ACC
                            ' and UWS joins added under their settings.
                            sql &= "        micros.chk_dtl as C join " & vbCrLf
                            sql &= "        micros.trans_dtl as T on C.chk_seq = T.chk_seq join " & vbCrLf
                            sql &= "        micros.dtl as D on T.trans_seq = D.trans_seq left outer join " & vbCrLf

                            ' For the voiding check, the VD subquery counts the voided check's
                            ' details and takes their highest detail id, along with the voided
                            ' check's number and the reason. It is grouped so each check yields at
                            ' most one row for the join.
                            If bVoidChkSeqColumnExist Then
                                sql &= "        ( " & vbCrLf
                                sql &= "		    select " & vbCrLf
                                sql &= "	    		C.chk_seq, " & vbCrLf
                                sql &= "			    count(*) as VoidCheckNumDetail, " & vbCrLf
                                sql &= "			    max(VD.dtl_id) as VoidLastDetailNum, " & vbCrLf
                                sql &= "               C.void_chk_seq as VoidCheckSeq, " & vbCrLf
                                sql &= "               VC.chk_num as VoidCheckNum, " & vbCrLf
                                sql &= "               C.reason_seq as ReasonSeq " & vbCrLf
                                sql &= "	    	from " & vbCrLf
                                sql &= "   			micros.chk_dtl C " & vbCrLf
                                sql &= "		    join micros.trans_dtl VTD " & vbCrLf
                                sql &= "	    	on VTD.chk_seq = C.void_chk_seq " & vbCrLf
                                sql &= "		    join micros.dtl VD " & vbCrLf
                                sql &= "	    	on VD.trans_seq = VTD.trans_seq " & vbCrLf
                                sql &= "           join micros.chk_dtl VC on VC.chk_seq=C.void_chk_seq " & vbCrLf
                                sql &= "   		where " & vbCrLf
                                sql &= "	    		C.chk_seq = @chk_seq " & vbCrLf
                                sql &= "   		group by " & vbCrLf
                                sql &= "		    	C.chk_seq,C.void_chk_seq,VC.chk_num,C.reason_seq " & vbCrLf
                                sql &= "        ) as VD on C.chk_seq=VD.chk_seq left outer join " & vbCrLf
                            End If

                            sql &= "        micros.emp_def as E on C.emp_seq = E.emp_seq left outer join " & vbCrLf
                            sql &= "        micros.chk_info_dtl as CI on C.chk_seq = CI.chk_seq left outer join " & vbCrLf
                            ' Menu item details join on both trans_seq and dtl_seq, the pair that
                            ' identifies one detail line. The same pair joins tender and discount
                            ' details below.
                            sql &= "        micros.mi_dtl as MI on d.trans_seq = MI.trans_seq and d.dtl_seq = MI.dtl_seq left outer join " & vbCrLf
                            If UseCombineItemWithPizzaSections() Then
                                sql &= "        micros.om_section_info_def as OSI on MI.om_section_info_seq = OSI.section_info_seq left outer join " & vbCrLf
                                sql &= "        micros.om_section_def as OS on OSI.section_seq = OS.section_seq left outer join " & vbCrLf
                            End If
                            sql &= "        micros.mi_def as M on MI.mi_seq = M.mi_seq left outer join " & vbCrLf
                            sql &= "        micros.mi_type_class_def as MTC on MTC.mi_type_seq = M.mi_type_seq left outer join " & vbCrLf
                            sql &= "       (" & vbCrLf
                            sql &= "         select trans_seq,parent_dtl_seq, max(ref) as ref" & vbCrLf
                            sql &= "         from(micros.ref_dtl)" & vbCrLf
                            ' MRD matches on the menu item's detail sequence within the same
                            ' transaction.
                            sql &= "         group by  trans_seq,parent_dtl_seq) as MRD on MI.dtl_seq = MRD.parent_dtl_seq and T.trans_seq = MRD.trans_seq left outer join " & vbCrLf
                            sql &= "       (" & vbCrLf
                            sql &= "         select trans_seq, parent_trans_seq, parent_dtl_seq, ref_type, max(ref) as ref" & vbCrLf
                            sql &= "         from micros.ref_dtl" & vbCrLf
                            sql &= "         group by trans_seq, parent_trans_seq, parent_dtl_seq, ref_type" & vbCrLf
                            ' MRD2 matches either a discount, through its parent detail and parent
                            ' transaction, or a tender in the same transaction with ref type 1.
                            ' Because ref_type is part of the grouping, one detail can match more
                            ' than one group here.
                            sql &= "       ) as MRD2 on (D.dtl_type = 'D' and D.dtl_seq = MRD2.parent_dtl_seq and D.trans_seq = MRD2.parent_trans_seq)" & vbCrLf
                            sql &= "                 or (D.dtl_type = 'T' and MRD2.ref_type = 1 and D.trans_seq = MRD2.trans_seq)" & vbCrLf
                            sql &= "        left outer join" & vbCrLf
                            sql &= "       (" & vbCrLf
                            sql &= "         select trans_seq, parent_dtl_seq, max(ref) as ref" & vbCrLf
                            sql &= "         from micros.ref_dtl where ref_type = 0 " & vbCrLf
                            sql &= "         group by  trans_seq,parent_dtl_seq) as MRD3 on (D.dtl_type = 'T' and D.dtl_seq = MRD3.parent_dtl_seq and D.trans_seq = MRD3.trans_seq) left outer join " & vbCrLf
                            sql &= "        micros.tmed_dtl as TD on d.trans_seq = TD.trans_seq and d.dtl_seq = TD.dtl_seq left outer join " & vbCrLf
                            sql &= "        micros.tmed_def as TM on TD.tmed_seq = TM.tmed_seq left outer join " & vbCrLf
                            sql &= "        micros.dsvc_dtl as DD on d.trans_seq = DD.trans_seq and d.dtl_seq = DD.dtl_seq left outer join " & vbCrLf
                            sql &= "        micros.dsvc_def as DM on DD.dsvc_seq = DM.dsvc_seq left outer join " & vbCrLf
                            ' The two IDD variants total discounts per discounted item in
                            ' different ways. With this option they sum the reporting totals
                            ' grouped by check and parent detail id, and join on D.dtl_id.
                            ' Otherwise they sum check totals grouped by parent transaction and
                            ' parent detail sequence, and join on D.trans_seq and D.dtl_seq.
                            If LiveLinkConfiguration.MicrosApplyTransactionDiscountToItems Then
                                sql &= "       ( " & vbCrLf
                                sql &= "		    select " & vbCrLf
                                sql &= "	    		C.chk_seq, " & vbCrLf
                                sql &= "   			DD.parent_dtl_id, " & vbCrLf
                                sql &= "			    sum(D.rpt_ttl) as ItemDiscount, " & vbCrLf
                                sql &= "		    	sum(D.rpt_inclusive_tax_ttl) as ItemDiscountTax " & vbCrLf
                                sql &= "	    	from " & vbCrLf
                                sql &= "   			micros.chk_dtl C " & vbCrLf
                                sql &= "		    join micros.trans_dtl T " & vbCrLf
                                sql &= "	    	on C.chk_seq = T.chk_seq " & vbCrLf
                                sql &= "   		join " & vbCrLf
                                sql &= "		    	micros.dsvc_dtl DD " & vbCrLf
                                sql &= "	    	on T.trans_seq = DD.trans_seq " & vbCrLf
                                sql &= "   		join " & vbCrLf
                                sql &= "		    	micros.dtl D " & vbCrLf
                                sql &= "	    	on D.trans_seq = DD.trans_seq " & vbCrLf
                                sql &= "   		and D.dtl_seq = DD.dtl_seq " & vbCrLf
                                sql &= "   		where " & vbCrLf
                                ' Each subquery filters on @chk_seq itself, so it aggregates one
                                ' check rather than the whole table.
                                sql &= "	    		C.chk_seq = @chk_seq " & vbCrLf
                                sql &= "   		group by " & vbCrLf
                                sql &= "		    	C.chk_seq, " & vbCrLf
                                sql &= "	    		DD.parent_dtl_id " & vbCrLf
                                sql &= "        ) as IDD on C.chk_seq = IDD.Chk_seq AND D.dtl_id=IDD.parent_dtl_id " & vbCrLf

                            Else
                                sql &= "       ( " & vbCrLf
                                sql &= "		    select " & vbCrLf
                                sql &= "	    		DD.parent_trans_seq, " & vbCrLf
                                sql &= "   			DD.parent_dtl_seq, " & vbCrLf
                                sql &= "			    sum(D.chk_ttl) as ItemDiscount, " & vbCrLf
                                sql &= "		    	sum(D.inclusive_tax_ttl) as ItemDiscountTax " & vbCrLf
                                sql &= "	    	from " & vbCrLf
                                sql &= "   			micros.chk_dtl C " & vbCrLf
                                sql &= "		    join micros.trans_dtl T " & vbCrLf
                                sql &= "	    	on C.chk_seq = T.chk_seq " & vbCrLf
                                sql &= "   		join " & vbCrLf
                                sql &= "		    	micros.dsvc_dtl DD " & vbCrLf
                                sql &= "	    	on T.trans_seq = DD.trans_seq " & vbCrLf
                                sql &= "   		join " & vbCrLf
                                sql &= "		    	micros.dtl D " & vbCrLf
                                sql &= "	    	on D.trans_seq = DD.trans_seq " & vbCrLf
                                sql &= "   		and D.dtl_seq = DD.dtl_seq " & vbCrLf
                                sql &= "   		where " & vbCrLf
                                sql &= "	    		C.chk_seq = @chk_seq " & vbCrLf
                                sql &= "   		group by " & vbCrLf
                                sql &= "		    	DD.parent_trans_seq, " & vbCrLf
                                sql &= "	    		DD.parent_dtl_seq " & vbCrLf
                                sql &= "        ) as IDD on D.trans_seq = IDD.parent_trans_seq AND D.dtl_seq=IDD.parent_dtl_seq " & vbCrLf

                            End If

                            ' This is an inner join, yet it always finds a row, because the same
                            ' check already has transaction rows through T.
                            If LiveLinkConfiguration.MicrosAlternateCheckClosedTimeEnabled Then
                                sql &= "	join " & vbCrLf
                                sql &= "       ( " & vbCrLf
                                sql &= "		    select " & vbCrLf
                                sql &= "	    		chk_seq, " & vbCrLf
                                sql &= "			    max(end_date_tm) as closed_time " & vbCrLf
                                sql &= "	    	from " & vbCrLf
                                sql &= "   			micros.trans_dtl " & vbCrLf
                                sql &= "   		where " & vbCrLf
                                sql &= "	    		chk_seq = @chk_seq " & vbCrLf
                                sql &= "   		group by " & vbCrLf
                                sql &= "	    		chk_seq " & vbCrLf
                                sql &= "        ) as ACC on C.chk_seq = ACC.chk_seq " & vbCrLf
                            End If

                            ' Inner join, so when this setting is on, a check whose last
                            ' workstation has no uws_def row is left out of the result.
                            If LiveLinkConfiguration.MicrosRegisterIdUseObjectNumber Then
                                sql &= "    JOIN micros.uws_def UWS on C.last_uws_seq = UWS.uws_seq" & vbCrLf
                            End If
                            sql &= "    WHERE " & vbCrLf
                            sql &= "        C.chk_seq = @chk_seq  " & vbCrLf
                            ' training_status 0 keeps only non-training transactions.
                            sql &= "        AND    T.training_status = 0 " & vbCrLf

                            ' Lines with record_type S are excluded only when this option is
                            ' configured.
                            If LiveLinkConfiguration.MicrosIgnoreSkipItems Then
                                sql &= "    AND    D.record_type <> 'S'  " & vbCrLf
                            End If

                            ' Rows come back grouped by check, then in transaction and detail
                            ' sequence order.
                            sql &= "    ORDER BY " & vbCrLf
                            sql &= "        C.chk_seq asc, D.trans_seq asc, D.dtl_seq asc " & vbCrLf
                            sql &= "END " & vbCrLf
                            ' The whole procedure text goes to the server as one statement. On
                            ' failure, both the error and the full SQL are logged.
                            If Not RENVATECGeneric_Execute(Use_ODBC, sql, sError) Then
                                bActionCompleted = False
                                LogEvent("Table setup error (GetCheck stored procedure): " & sError & vbCrLf & vbCrLf & _
                                    "Sql: " & sql, EventLogEntryType.Error)
                            Else
                                If bCreateProcedure Then
                                    LogEvent("Procedure spObleTia_GetCheck created.", EventLogEntryType.Information)
                                Else
                                    LogEvent("Procedure spObleTia_GetCheck altered.", EventLogEntryType.Information)
                                End If
                            End If
                        Else
                            bActionCompleted = False
                            LogEvent("Table setup error (Checking GetCheck stored procedure): " & sError, EventLogEntryType.Error)
                        End If
                    End If

                    '''''''''''''''''''''''''''''''
                    ' Create a duplicate of fields in the Micros System that we can manipulate
                    '''''''''''''''''''''''''''''''
                    sql = "SELECT object_id('tbLocalUsers') As ObjectId;"
                    ' In the MICROS-branch database, the local-users table is created when missing
                    ' or, when present, brought up to date with the guarded column additions.
                    If RENVATECGeneric_ListAll(Use_ODBC, sql, "Objects", oData, sError, True) Then
                        If oData.Tables("Objects").Rows(0).Item("ObjectId") Is System.DBNull.Value Then

                            sql = GenerateLocalUsersTableSybase()

                            If Not RENVATECGeneric_Execute(Use_ODBC, sql, sError) Then
                                bActionCompleted = False
                                LogEvent("Table setup error (tbLocalUsers): " & sError & vbCrLf & vbCrLf & _
                                    "Sql: " & sql, EventLogEntryType.Error)
                            Else
                                LogEvent("Table setup complete (tbLocalUsers)", EventLogEntryType.Information)
                            End If
                        Else

                            ' coll still holds the tbStoreInfo statements, so it is cleared before
                            ' the ALTERs are queued.
                            coll.Clear()

                            AlterLocalUsersTableSybase(coll)

                            For Each command As String In coll
                                If Not RENVATECGeneric_Execute(Use_ODBC, command, sError) Then
                                    bActionCompleted = False
                                    LogEvent("Table alter complete (tbLocalUsers): " & sError & vbCrLf & vbCrLf & _
                                        "Sql: " & command, EventLogEntryType.Error)
                                End If
                            Next

                        End If
                    End If

                    ' ''''''''''''''''''''''''''''
                    ' ' ** Implement Micros Stored Value Transactions
                    ' '
                    ' ''''''''''''''''''''''''''''

                    If LiveLinkConfiguration.MicrosStoredValueValidationEnabled Then
                        ' The GetSV_Ref_dtl procedure is created or altered only when the
                        ' MX_ref_dtl object exists. A failed lookup for MX_ref_dtl is neither
                        ' logged nor counted as a failure.
                        sql = "SELECT object_id('MX_ref_dtl') As ObjectId;"
                        If RENVATECGeneric_ListAll(Use_ODBC, sql, "Objects", oData, sError, True) Then
                            If Not oData.Tables("Objects").Rows(0).Item("ObjectId") Is System.DBNull.Value Then
                                ' This second lookup decides CREATE or ALTER and sets
                                ' bCreateProcedure False when the procedure already exists.
                                sql = "SELECT object_id('custom.spObleTia_GetSV_Ref_dtl') As ObjectId;"
                                If RENVATECGeneric_ListAll(Use_ODBC, sql, "Objects", oData, sError, True) Then
                                    If oData.Tables("Objects").Rows(0).Item("ObjectId") Is System.DBNull.Value Then
                                        sql = "CREATE PROCEDURE custom.spObleTia_GetSV_Ref_dtl(@chk_seq SEQ_NUM) " & vbCrLf
                                    Else
                                        sql = "ALTER PROCEDURE custom.spObleTia_GetSV_Ref_dtl(@chk_seq SEQ_NUM) " & vbCrLf
                                        bCreateProcedure = False
                                    End If

                                    sql &= "    AS " & vbCrLf
                                    sql &= "BEGIN " & vbCrLf
                                    sql &= "       SELECT " & vbCrLf
                                    sql &= "        M.Chk_Seq, " & vbCrLf
                                    sql &= "        C.Chk_Num, " & vbCrLf
                                    sql &= "        M.Auth_Code, " & vbCrLf
                                    sql &= "        M.CN_Clear, " & vbCrLf
                                    sql &= "        M.CN_Masked, " & vbCrLf
                                    sql &= "        M.CN_Hash, " & vbCrLf
                                    sql &= "        M.Ex_Rate, " & vbCrLf
                                    sql &= "        M.Currency, " & vbCrLf
                                    sql &= "        M.Balance, " & vbCrLf
                                    sql &= "        M.Ext_Auth_Code, " & vbCrLf
                                    sql &= "        M.Activity, " & vbCrLf
                                    sql &= "        M.OfflineFlag, " & vbCrLf
                                    sql &= "        M.Amount " & vbCrLf
                                    sql &= "	     FROM " & vbCrLf
                                    sql &= "   			custom.MX_ref_dtl as M" & vbCrLf
                                    sql &= "               JOIN micros.chk_dtl as C ON C.Chk_Seq=M.Chk_Seq " & vbCrLf
                                    sql &= "    WHERE " & vbCrLf
                                    sql &= "        M.chk_seq = @chk_seq  " & vbCrLf
                                    sql &= "    ORDER BY " & vbCrLf
                                    sql &= "        M.chk_seq asc " & vbCrLf
                                    sql &= "END " & vbCrLf
                                    If Not RENVATECGeneric_Execute(Use_ODBC, sql, sError) Then
                                        bActionCompleted = False
                                        LogEvent("Table setup error (GetSV_Ref_dtl stored procedure): " & sError & vbCrLf & vbCrLf & _
                                            "Sql: " & sql, EventLogEntryType.Error)
                                    Else
                                        If bCreateProcedure Then
                                            LogEvent("Procedure spObleTia_GetSV_Ref_dtl created.", EventLogEntryType.Information)
                                        Else
                                            LogEvent("Procedure spObleTia_GetSV_Ref_dtl altered.", EventLogEntryType.Information)
                                        End If
                                    End If
                                Else
                                    bActionCompleted = False
                                    LogEvent("Table setup error (Checking GetSV_Ref_dtl stored procedure): " & sError, EventLogEntryType.Error)
                                End If
                            End If
                        End If
                    End If

                    ' A failure anywhere in the MICROS steps above shows up here only as False;
                    ' the details are in the event log.
                    Return bActionCompleted

                Case Else
                    'Create new
                    sql = "CREATE TABLE [dbo].[tbSalesMain] ( "
                    ' Unlike the other branches, these CREATE TABLEs have no existence check. On a
                    ' database where the tables exist, each fails and marks bReturn False, while
                    ' the guarded statements that follow still run. Text columns here are nvarchar
                    ' rather than varchar.
                    sql += "   [SalesMainID] [bigint] IDENTITY (1, 1) NOT NULL , "
                    sql += "   [RecordType] [nvarchar] (255) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [TransactionID] [bigint] NULL , "
                    sql += "   [RecordSubType] [nvarchar] (255) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [EntityID] [int] NULL , "
                    sql += "	[RegisterID] [int] NULL , "
                    sql += "	[PollDate] [nvarchar] (20) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [PollCount] [float] NULL , "
                    sql += "   [PollAmount] [money] NULL , "
                    sql += "   [ClerkID] [int] NULL , "
                    sql += "   [ClerkName] [nvarchar] (255) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [CustomerID] [nvarchar] (255) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [Synced] [int] NULL , "
                    sql += "   [PLUCodeID] [bigint] NULL , "
                    sql += "   [PLUCode] [nvarchar] (255) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [SequenceNo] [int] NULL , "
                    sql += "   [Flag] [int] NULL , "
                    sql += "   [ApplyTax] [int] NULL , "
                    sql += "   [ItemTax] [money] NULL , "
                    sql += "   [ItemDiscount] [money] NULL , "
                    sql += "   [PriceLevel] [nvarchar] (255) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [DateAdded] [datetime] NULL , "
                    sql += "   [SubTypeDescription] [nvarchar] (255) COLLATE SQL_Latin1_General_CP1_CI_AS NULL , "
                    sql += "   [POSTransactionID] [bigint] NULL, "
                    sql += "   [TransactionVersion] [int] null DEFAULT 0,"
                    sql += "   [SyncToken] [nvarchar] (36) NULL, "
                    sql += "   [ParentId] [bigint] NULL, "
                    sql += "   [BusinessDay] [smalldatetime] NULL "
                    sql += ") ON [PRIMARY] "
                    coll.Add(sql)

                    sql = "CREATE TABLE [dbo].[tbStoreInfo] ( "
                    sql += "    [StoreID] [smallint] NULL , "
                    sql += "    [RegisterID] [smallint] NULL , "
                    sql += "    [UniqueIDCount] [bigint] NOT NULL , "
                    sql += "    [LastDate] [nvarchar] (20) COLLATE SQL_Latin1_General_CP1_CI_AS NOT NULL , "
                    sql += "    [LastTransaction] [bigint] NOT NULL, "
                    sql += "    [LastAwake] [datetime] NULL, "
                    sql += "    [Status] [tinyint] NULL "
                    sql += ") ON [PRIMARY] "
                    coll.Add(sql)

                    ' The mapping table is created only in this branch. Its key and its
                    ' MappingType-plus-Code index are added further down, each with its own guard.
                    sql = "CREATE TABLE [dbo].[tbLiveLinkMapping] ( "
                    sql += "    [LiveLinkMappingId] [bigint] IDENTITY(1,1) NOT NULL, "
                    sql += "    [MappingType] [nvarchar](50) NOT NULL, "
                    sql += "    [Code] [nvarchar](50) NOT NULL, "
                    sql += "    [Name] [nvarchar](200) NOT NULL, "
                    sql += "    [Category] [nvarchar](50) NOT NULL "
                    sql += ") ON [PRIMARY] "
                    coll.Add(sql)


                    sql = "CREATE TABLE [dbo].[tbExtendedPOSData]( "
                    sql += "   [ExtendedPOSId] [bigint] IDENTITY(1,1) NOT NULL, "
                    sql += "   [ActionTypeId] [int] NOT NULL, "
                    sql += "   [EntityId] [int] NOT NULL, "
                    sql += "   [POSTransactionId] [bigint] NOT NULL, "
                    sql += "   [BusinessDay] [datetime] NOT NULL, "
                    sql += "   [TransactionDate] [datetime] NOT NULL,"
                    sql += "   [DateAdded] [datetime] NOT NULL, "
                    sql += "   [POSData] [varchar](max) NOT NULL, "
                    sql += "   [Synced] [int] NULL, "
                    sql += "   [SyncToken] [nvarchar](36) NULL "
                    sql += ") ON [PRIMARY] "
                    coll.Add(sql)


                    ' The key and default constraints are guarded by sysobjects lookups on their
                    ' names, so they are added once and skipped afterwards.
                    sql = "IF NOT EXISTS (select 1 from sysobjects where name='PK_tbSalesMain_1' and parent_obj = object_id(N'tbSalesMain'))"
                    sql += "ALTER TABLE [dbo].[tbSalesMain] WITH NOCHECK ADD "
                    sql += "CONSTRAINT [PK_tbSalesMain_1] PRIMARY KEY  CLUSTERED "
                    sql += "([SalesMainID]) ON [PRIMARY] "
                    coll.Add(sql)

                    ' New rows that omit Synced default to 100, as in the ALOHA branch.
                    sql = "IF NOT EXISTS (select 1 from sysobjects where name='DF_tbSalesMain_Synced' and parent_obj = object_id(N'tbSalesMain'))"
                    sql += "ALTER TABLE [dbo].[tbSalesMain] ADD "
                    sql += "CONSTRAINT	[DF_tbSalesMain_Synced] DEFAULT 100 FOR Synced "

                    coll.Add(sql)

                    ' LastAwake is already in the CREATE above, so this only adds it to older
                    ' tbStoreInfo tables.
                    sql = "if not exists (select 1 from syscolumns where name='LastAwake' and id = object_id(N'tbStoreInfo'))"
                    sql += "ALTER TABLE [dbo].[tbStoreInfo] ADD "
                    sql += "[LastAwake] [datetime] NULL"
                    coll.Add(sql)

                    sql = "if not exists (select 1 from sysindexes where name='Synced' and id = object_id(N'tbSalesMain'))"
                    sql += " CREATE  INDEX [Synced] ON [dbo].[tbSalesMain]([Synced]) ON [PRIMARY]"
                    coll.Add(sql)

                    sql = "IF NOT EXISTS (select 1 from sysobjects where name='PK_tbExtendedPOSData' and parent_obj = object_id(N'tbExtendedPOSData'))"
                    sql += "ALTER TABLE [dbo].[tbExtendedPOSData] WITH NOCHECK ADD "
                    sql += "CONSTRAINT [PK_tbExtendedPOSData] PRIMARY KEY  CLUSTERED "
                    sql += "([ExtendedPOSId]) ON [PRIMARY] "
                    coll.Add(sql)

                    sql = "if not exists (select 1 from sysindexes where name='tbExtendedPOSData_EntityBusinessDay' and id = object_id(N'tbExtendedPOSData')) "
                    sql += " CREATE INDEX tbExtendedPOSData_EntityBusinessDay ON dbo.tbExtendedPOSData(EntityId, BusinessDay) INCLUDE (ActionTypeId) "
                    coll.Add(sql)

                    sql = "if not exists (select 1 from sysindexes where name='tbExtendedPOSData_BusinessDaySynced' and id = object_id(N'tbExtendedPOSData')) "
                    sql += " CREATE INDEX tbExtendedPOSData_BusinessDaySynced ON dbo.tbExtendedPOSData(BusinessDay, Synced) "
                    coll.Add(sql)

                    ' Added batch index to improve import for MD
                    sql = "if not exists (select 1 from sysindexes where name='IX_tbSalesMain_RecordTypeSynced' and id = object_id(N'tbSalesMain')) "
                    sql += " CREATE INDEX IX_tbSalesMain_RecordTypeSynced ON dbo.tbSalesMain(RecordType,Synced) "
                    coll.Add(sql)

                    ' Added batch index to improve import for MD
                    sql = "if not exists (select 1 from sysindexes where name='IX_tbSalesMain_TransactionIDPollDateTransactionVersionRecordType' and id = object_id(N'tbSalesMain')) "
                    sql += " CREATE INDEX IX_tbSalesMain_TransactionIDPollDateTransactionVersionRecordType ON dbo.tbSalesMain(TransactionID,PollDate,TransactionVersion,RecordType) INCLUDE (Synced, SyncToken) "
                    coll.Add(sql)

                    ' Added batch index to improve export for Ticket Item Sales Report / TakeAway
                    sql = "if not exists (select 1 from sysindexes where name='IX_tbSalesMain_BusinessDayRecordTypeSubType' and id = object_id(N'tbSalesMain')) "
                    sql += " CREATE INDEX IX_tbSalesMain_BusinessDayRecordTypeSubType ON dbo.tbSalesMain(BusinessDay,RecordType,RecordSubType) "
                    coll.Add(sql)

                    sql = "if not exists (select 1 from sysindexes where name='IX_tbSalesMain_BusinessDaySynced' and id = object_id(N'tbSalesMain')) "
                    sql += " CREATE INDEX IX_tbSalesMain_BusinessDaySynced ON dbo.tbSalesMain(BusinessDay,Synced) "
                    coll.Add(sql)

                    ' Added batch index to improve batching speed
                    sql = "if not exists (select 1 from sysindexes where name='IX_tbSalesMain_EntityIDBusinessDayRegisterIDTransactionID' and id = object_id(N'tbSalesMain')) "
                    sql += " CREATE INDEX IX_tbSalesMain_EntityIDBusinessDayRegisterIDTransactionID ON dbo.tbSalesMain(EntityID, BusinessDay, RegisterID, TransactionID) INCLUDE (TransactionVersion, Synced) "
                    coll.Add(sql)

                    ' Remaining batching speed
                    sql = "if not exists (select 1 from sysindexes where name='IX_tbSalesMain_PLUCode_RecordType_Synced_TransactionVersion' and id = object_id(N'tbSalesMain')) "
                    sql += " CREATE INDEX IX_tbSalesMain_PLUCode_RecordType_Synced_TransactionVersion ON dbo.tbSalesMain(PLUCode, RecordType, Synced, TransactionVersion) "
                    coll.Add(sql)

                    ' These drops run after the composite indexes are in place. Each removes an
                    ' older single-column index by name only if it exists.
                    sql = "if exists (select 1 from sysindexes where name='RecordType' and id = object_id(N'tbSalesMain'))"
                    sql += " DROP INDEX RecordType ON dbo.tbSalesMain"
                    coll.Add(sql)

                    sql = "if exists (select 1 from sysindexes where name='TransactionID' and id = object_id(N'tbSalesMain'))"
                    sql += " DROP INDEX TransactionID ON dbo.tbSalesMain"
                    coll.Add(sql)

                    sql = "if exists (select 1 from sysindexes where name='SequenceNo' and id = object_id(N'tbSalesMain'))"
                    sql += " DROP INDEX SequenceNo ON dbo.tbSalesMain"
                    coll.Add(sql)

                    sql = "if exists (select 1 from sysindexes where name='RecordSubType' and id = object_id(N'tbSalesMain'))"
                    sql += " DROP INDEX RecordSubType ON dbo.tbSalesMain"
                    coll.Add(sql)

                    sql = "if exists (select 1 from sysindexes where name='PLUCodeID' and id = object_id(N'tbSalesMain'))"
                    sql += " DROP INDEX PLUCodeID ON dbo.tbSalesMain"
                    coll.Add(sql)

                    sql = "if exists (select 1 from sysindexes where name='PLUCode' and id = object_id(N'tbSalesMain'))"
                    sql += " DROP INDEX PLUCode ON dbo.tbSalesMain"
                    coll.Add(sql)

                    sql = "if exists (select 1 from sysindexes where name='Flag' and id = object_id(N'tbSalesMain'))"
                    sql += " DROP INDEX Flag ON dbo.tbSalesMain"
                    coll.Add(sql)

                    sql = "IF NOT EXISTS (select 1 from sysobjects where name='DF_tbStoreInfo_UniqueIDCount' and parent_obj = object_id(N'tbStoreInfo'))"
                    sql += " ALTER TABLE [dbo].[tbStoreInfo] ADD "
                    sql += " CONSTRAINT [DF_tbStoreInfo_UniqueIDCount] DEFAULT (0) FOR [UniqueIDCount]"
                    coll.Add(sql)

                    sql = "IF NOT EXISTS (select 1 from sysobjects where name='DF_tbStoreInfo_LastDate' and parent_obj = object_id(N'tbStoreInfo'))"
                    sql += "ALTER TABLE [dbo].[tbStoreInfo] ADD "
                    sql += "CONSTRAINT [DF_tbStoreInfo_LastDate] DEFAULT ('01-Jan-1900 00:00:00') FOR [LastDate]"
                    coll.Add(sql)

                    sql = "IF NOT EXISTS (select 1 from sysobjects where name='DF_tbStoreInfo_LastTransaction' and parent_obj = object_id(N'tbStoreInfo'))"
                    sql += "ALTER TABLE [dbo].[tbStoreInfo] ADD "
                    sql += "CONSTRAINT [DF_tbStoreInfo_LastTransaction] DEFAULT (0) FOR [LastTransaction]"
                    coll.Add(sql)

                    sql = "IF NOT EXISTS (select 1 from sysobjects where name='PK_tbLiveLinkMapping' and parent_obj = object_id(N'tbLiveLinkMapping'))"
                    sql += "ALTER TABLE [dbo].[tbLiveLinkMapping] WITH NOCHECK ADD "
                    sql += "CONSTRAINT [PK_tbLiveLinkMapping] PRIMARY KEY  CLUSTERED "
                    sql += "([LiveLinkMappingId]) ON [PRIMARY] "
                    coll.Add(sql)

                    sql = "if not exists (select 1 from sysindexes where name='IX_tbLiveLinkMapping_MappingTypeCode' and id = object_id(N'tbLiveLinkMapping')) "
                    sql += " CREATE INDEX IX_tbLiveLinkMapping_MappingTypeCode ON dbo.tbLiveLinkMapping(MappingType,Code) "
                    coll.Add(sql)

                    ' The local-users pair and AddNewColumns are queued after the core tables,
                    ' because their guards look tables up by object_id.
                    coll.Add(GenerateLocalUsersTableSQL())
                    AlterLocalUsersTableSQL(coll)

                    AddNewColumns(coll)

                    'Ensure LiveLinkServices is configured before processing
                    If LiveLinkConfiguration.TimeClockAvailable Then
                        coll.Add(GenerateCommandsTableSQL())
                    End If

                    'Execute all instructions in Microsoft SQL
                    Dim bReturn As Boolean = True
                    Dim statement As String
                    ' Failures here are traced with their SQL when DebugLogging is on. The loop
                    ' still runs every statement.
                    For Each statement In coll
                        If Not RENVATECGeneric_Execute(statement, sError) Then
                            If LiveLinkConfiguration.DebugLogging Then
                                MxLogger.LogErrorToTrace("LiveLink - SetupTablesAndStoredProcedures() - SQL: {0}", statement)
                                MxLogger.LogErrorToTrace("LiveLink - SetupTablesAndStoredProcedures() - Error: {0}", sError)
                            End If
                            bReturn = False
                        End If
                    Next

                    ' Type-specific objects are added only after the common schema has run, and
                    ' their failures fold into the same bReturn. A type with no case here gets
                    ' only the common schema.
                    Select Case POSType

                        Case "MICROS9700"
                            ' These helpers come from the imported POS libraries and report
                            ' success as a Boolean.
                            If Not Brinofen.POS.Micros.Micros9700.Micros9700_CreateStoredProcedures() Then
                                bReturn = False
                            End If

                        Case "PAN7700"
                            If Not Brinofen.POS.Panasonic.PAN7700.PAN7700_CreateStoredProcedures() Then
                                bReturn = False
                            End If

                        Case "COMPRIS"
                            ' After each insert, the trigger copies the identity SalesMainID into
                            ' TransactionID for inserted header rows, those with RecordType H and
                            ' PriceLevel 1. There is no existence check, so on later runs the
                            ' CREATE fails because the trigger exists, and bReturn becomes False.
                            sql = "CREATE TRIGGER MxComprisTransactionId ON tbSalesMain FOR INSERT AS "
                            sql += "BEGIN "
                            sql += "UPDATE tbSalesMain SET tbSalesMain.TransactionID=tbSalesMain.SalesMainId "
                            sql += "FROM tbSalesMain JOIN inserted ON tbSalesMain.SalesMainID=Inserted.SalesMainId "
                            sql += "WHERE tbSalesMain.RecordType='H' AND tbSalesMain.PriceLevel=1 "
                            sql += "END"

                            If Not RENVATECGeneric_Execute(sql, sError) Then
                                bReturn = False
                            End If
                        Case "PAREXALT4"
                            ' TransactionVersion is already declared in the CREATE above. This ADD
                            ' succeeds only on a tbSalesMain that lacks the column, and otherwise
                            ' fails and sets bReturn False.
                            sql = "ALTER TABLE [dbo].[tbSalesMain] ADD "
                            sql += "[TransactionVersion] [int] null DEFAULT 0 WITH VALUES"

                            If Not RENVATECGeneric_Execute(sql, sError) Then
                                bReturn = False
                            End If

                            ' Makes the same create-or-alter choice as the PARJOURNAL branch and
                            ' gives this type the transactional GetUniqueID body.
                            sql = "SELECT * FROM [dbo].[sysobjects] WHERE id = object_id(N'[dbo].[qryRENVATECStoreInfo_GetUniqueID]') AND OBJECTPROPERTY(id, N'IsProcedure') = 1"
                            If RENVATECGeneric_ListAll(sql, "Objects", oData, sError) Then
                                If oData.Tables("Objects").Rows.Count <= 0 Then
                                    sql = "CREATE PROCEDURE [dbo].[qryRENVATECStoreInfo_GetUniqueID] AS " & vbNewLine
                                Else
                                    sql = "ALTER PROCEDURE [dbo].[qryRENVATECStoreInfo_GetUniqueID] AS " & vbNewLine
                                End If
                            Else
                                sql = "CREATE PROCEDURE [dbo].[qryRENVATECStoreInfo_GetUniqueID] AS " & vbNewLine
                            End If
                            sql += "BEGIN TRANSACTION " & vbNewLine
                            sql += "    Update tbStoreInfo Set UniqueIDCount = UniqueIDCount + 1 " & vbNewLine
                            sql += "    Select UniqueIDCount from tbStoreInfo " & vbNewLine
                            sql += "COMMIT TRANSACTION "

                            If Not RENVATECGeneric_Execute(sql, sError) Then
                                bReturn = False
                            End If

                        Case "ICG"
                            'Create new
                            If Not ICG.ICGProcess.CreateTables() Then
                                bReturn = False
                            End If
                            ' Stored procedures are created after CreateTables has run, whatever
                            ' its result; either failure sets bReturn False.
                            If Not ICG.ICGProcess.CreateStoredProcedures() Then
                                bReturn = False
                            End If

                    End Select

                    Return bReturn


            End Select
        Catch ex As Exception
            ' Any exception from any branch ends the setup here and returns False. The stack trace
            ' is traced only with DebugLogging.
            If LiveLinkConfiguration.DebugLogging Then MxLogger.LogErrorToTrace("LiveLink - SetupTablesAndStoredProcedures() - Exception - : {0}", ex.StackTrace)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Creates the MPNC_TXN table on the separate MRD connection. The guard inside the SQL makes
    ''' this a no-op when the table exists. Failures are only logged, because the Sub returns
    ''' nothing.
    ''' </summary>
    Public Sub SetupTablesForMRD()

        ' Added for MRD Module
        ' Create a table to store information transmitted from a MRD device

        Dim errorString As String = String.Empty

        Dim server As New MXServer.MXServer
        ' GenerateMPNC_TXNTable is called again for the log text; it returns the same fixed string
        ' each time.
        If Not server.svrMX_Execute(LiveLinkConfiguration.MRDConnectionString, GenerateMPNC_TXNTable(), errorString) Then
            LogEvent("Error creating table: MPNC_TXN " & errorString & vbCrLf & vbCrLf &
                                    "Sql: " & GenerateMPNC_TXNTable(), EventLogEntryType.[Error])
        End If
    End Sub

#Region "Micros"

    ''' <summary>
    ''' This sub handles the setup of micros.tbSalesMain schema
    ''' </summary>
    ''' <param name="Use_ODBC"></param>
    ''' <remarks>This is a miscellaneous function to split out some of the micros related processes
    ''' </remarks>
    Private Sub SetupTableSalesMainForMicros(ByVal Use_ODBC As Boolean)

        ' Statements run in order, and errors are logged per step but never returned to the
        ' caller.
        Dim coll As New List(Of String)
        Dim sql As String
        Dim sError As String = String.Empty
        Dim oData As DataSet = Nothing
        Dim bActionCompleted As Boolean = True
        ' The money columns use the base money type when item mapping with pizza sections is
        ' active, and the MONEY18 user type otherwise. ChangeDataTypeToMoneyWithFourDecimalDigits
        ' later converts existing MONEY18 columns to money under the same condition, so new and
        ' older tables end up with the same types.
        Dim money As String = If(UseCombineItemWithPizzaSections(), "money", "MONEY18")

        sql = "SELECT object_id('tbSalesMain') As ObjectId;"
        If RENVATECGeneric_ListAll(Use_ODBC, sql, "Objects", oData, sError, True) Then
            ' Only a missing table is created. The index and column checks after this block run
            ' whether the table is new or existing.
            If oData.Tables("Objects").Rows(0).Item("ObjectId") Is System.DBNull.Value Then
                ' Create table if it doesn't already exist
                sql = "    create table custom.tbSalesMain("
                ' The autoincrement default gives SalesMainID its next value on insert, as the
                ' identity column does in the other branches' tables.
                sql &= "      SalesMainID integer not null default"
                sql &= "      autoincrement,"
                sql &= "      RecordType varchar(255) null,"
                sql &= "      TransactionID integer null,"
                sql &= "      RecordSubType varchar(255) null,"
                sql &= "      EntityID real null,"
                sql &= "      RegisterID real null,"
                sql &= "      PollDate DATETIME null,"
                sql &= "      PollCount real null,"
                sql &= String.Format("      PollAmount {0},", money)
                sql &= "      ClerkID real null,"
                sql &= "      ClerkName varchar(255) null,"
                sql &= "      CustomerID varchar(255) null,"
                sql &= "      Synced integer null,"
                sql &= "      PLUCodeID integer null,"
                sql &= "      PLUCode varchar(255) null,"
                sql &= "      SequenceNo integer null,"
                sql &= "      Flag integer null,"
                sql &= "      ApplyTax integer null,"
                sql &= "      PriceLevel varchar(255) null,"
                sql &= String.Format("      ItemDiscount {0},", money)
                sql &= "      MicrosId integer null,"
                sql &= "      SyncToken varchar(36) null,"
                sql &= "      TransactionVersion int null DEFAULT 0,"
                sql &= "      BusinessDay DATETIME null,"
                sql &= "      ParentID integer null,"
                sql &= String.Format("      ItemTax {0},", money)
                sql &= "      SubTypeDescription varchar(255) null,"
                sql &= "      primary key(SalesMainID),"
                sql &= "      );"
                sql &= "    grant all privileges on custom.tbSalesMain to public; commit work; "

                coll.Add(sql)

                For Each entry As String In coll
                    If Not RENVATECGeneric_Execute(Use_ODBC, entry, sError) Then
                        bActionCompleted = False
                        LogEvent("Table setup error (tbSalesMain): " & sError & vbCrLf & vbCrLf & _
                            "Sql: " & entry, EventLogEntryType.Error)
                    End If
                Next

                If bActionCompleted Then
                    LogEvent("tbSalesMain table created", EventLogEntryType.Information)
                End If
            End If

            ' Each statement from here on carries its own IF NOT EXISTS, so these steps can repeat
            ' on every setup.
            coll.Clear()

            ' Each index probe joins systable to sysindex by key and tests the index name,
            ' creating the index only when it is absent. Only the last index statement carries a
            ' commit.
            sql = "IF NOT EXISTS(SELECT I.* from systable T KEY JOIN sysindex I WHERE table_name = 'tbSalesMain' "
            sql &= "AND index_name = 'ixTransactionId') THEN "
            sql &= "  create index ixTransactionId on custom.tbSalesMain (TransactionId ASC) "
            sql &= "END IF; "

            coll.Add(sql)

            sql = "IF NOT EXISTS(SELECT I.* from systable T KEY JOIN sysindex I WHERE table_name = 'tbSalesMain' "
            sql &= "AND index_name = 'ixTransactionVersion') THEN "
            sql &= "  create index ixTransactionVersion on custom.tbSalesMain (TransactionVersion ASC) "
            sql &= "END IF; "
            coll.Add(sql)

            ' Re-add index if it doesn't exist
            sql = "IF NOT EXISTS(SELECT I.* from systable T KEY JOIN sysindex I WHERE table_name = 'tbSalesMain' "
            sql &= "AND index_name = 'ixSynced') THEN "
            sql &= "  create index ixSynced on custom.tbSalesMain (Synced ASC) "
            sql &= "END IF; "
            coll.Add(sql)

            ' Re-add index if it doesn't exist
            sql = "IF NOT EXISTS(SELECT I.* from systable T KEY JOIN sysindex I WHERE table_name = 'tbSalesMain' "
            sql &= "AND index_name = 'ixPollDate') THEN "
            sql &= "  create index ixPollDate on custom.tbSalesMain (PollDate ASC) "
            sql &= "END IF; "
            coll.Add(sql)

            sql = "IF NOT EXISTS(SELECT I.* from systable T KEY JOIN sysindex I WHERE table_name = 'tbSalesMain' "
            sql &= "AND index_name = 'ixSequenceNo') THEN "
            sql &= "  create index ixSequenceNo on custom.tbSalesMain (SequenceNo ASC) "
            sql &= "END IF; "
            coll.Add(sql)

            sql = "IF NOT EXISTS(SELECT I.* from systable T KEY JOIN sysindex I WHERE table_name = 'tbSalesMain' "
            sql &= "AND index_name = 'ixRecordType') THEN "
            sql &= "  create index ixRecordType on custom.tbSalesMain (RecordType ASC) "
            sql &= "END IF ; commit work; "
            coll.Add(sql)

            ' Add ParentId field to MSA
            Dim result As New StringBuilder(256)

            ' ParentID, BusinessDay, ItemDiscount, ItemTax and SubTypeDescription are added to
            ' tables created before those columns were in the CREATE. On a new table, each check
            ' finds the column and does nothing. The money columns are added as MONEY18, and the
            ' conversion step below changes them when needed.
            result.Append("IF NOT EXISTS (SELECT column_name FROM systable T KEY JOIN syscolumn C ")
            result.AppendLine("WHERE table_name = 'tbSalesMain' AND column_name = 'ParentID') THEN ")
            result.AppendLine("ALTER TABLE custom.tbSalesMain ")
            result.AppendLine("ADD ParentID INTEGER NULL ")
            result.AppendFormat("END IF {0}", SybaseCommitWork)
            coll.Add(result.ToString())

            ' Add BusinessDay field to MSA
            result = New StringBuilder(256)

            result.Append("IF NOT EXISTS (SELECT column_name FROM systable T KEY JOIN syscolumn C ")
            result.AppendLine("WHERE table_name = 'tbSalesMain' AND column_name = 'BusinessDay') THEN ")
            result.AppendLine("ALTER TABLE custom.tbSalesMain ")
            result.AppendLine("ADD BusinessDay DATETIME NULL ")
            result.AppendFormat("END IF {0}", SybaseCommitWork)
            coll.Add(result.ToString())


            ' Add ItemDiscount field to MSA
            result = New StringBuilder(256)

            result.Append("IF NOT EXISTS (SELECT column_name FROM systable T KEY JOIN syscolumn C ")
            result.AppendLine("WHERE table_name = 'tbSalesMain' AND column_name = 'ItemDiscount') THEN ")
            result.AppendLine("ALTER TABLE custom.tbSalesMain ")
            result.AppendLine("ADD ItemDiscount MONEY18 NULL ")
            result.AppendFormat("END IF {0}", SybaseCommitWork)
            coll.Add(result.ToString())

            ' Add ItemTax field to MSA
            result = New StringBuilder(256)

            result.Append("IF NOT EXISTS (SELECT column_name FROM systable T KEY JOIN syscolumn C ")
            result.AppendLine("WHERE table_name = 'tbSalesMain' AND column_name = 'ItemTax') THEN ")
            result.AppendLine("ALTER TABLE custom.tbSalesMain ")
            result.AppendLine("ADD ItemTax MONEY18 NULL ")
            result.AppendFormat("END IF {0}", SybaseCommitWork)
            coll.Add(result.ToString())

            ' Add SubTypeDescription field to MSA
            result = New StringBuilder(256)

            result.Append("IF NOT EXISTS (SELECT column_name FROM systable T KEY JOIN syscolumn C ")
            result.AppendLine("WHERE table_name = 'tbSalesMain' AND column_name = 'SubTypeDescription') THEN ")
            result.AppendLine("ALTER TABLE custom.tbSalesMain ")
            result.AppendLine("ADD SubTypeDescription varchar(255) null ")
            result.AppendFormat("END IF {0}", SybaseCommitWork)
            coll.Add(result.ToString())

            ' Failures are logged per statement and the loop goes on; none of this reaches the
            ' caller's result.
            For Each entry As String In coll
                If Not RENVATECGeneric_Execute(Use_ODBC, entry, sError) Then
                    LogEvent("Index setup error (tbSalesMain): " & sError & vbCrLf & vbCrLf & _
                        "Sql: " & entry, EventLogEntryType.Error)
                End If
            Next

            ' Converts TransactionID from float to integer only while the catalog still reports
            ' float, so the step is skipped once done.
            SybaseChangeDataType("tbSalesMain", "TransactionID", "float", "integer")

            If UseCombineItemWithPizzaSections() Then
                ChangeDataTypeToMoneyWithFourDecimalDigits({"PollAmount", "ItemDiscount", "ItemTax"})
            End If

        Else
            ' Log event     
            LogEvent("Table setup error (Checking tbSalesMain status): " & sError, EventLogEntryType.Error)
        End If

    End Sub

    ''' <summary>
    ''' Requires both the configuration flag and the om_section_info_seq column on mi_dtl. AndAlso
    ''' skips the catalog query when the flag is off; otherwise every call runs the query again.
    ''' </summary>
    Private Function UseCombineItemWithPizzaSections() As Boolean
        Return LiveLinkConfiguration.MicrosItemMappingEnabled AndAlso IsSectionInfoColumnAvailable()
    End Function

    ''' <summary>
    ''' Converts each named tbSalesMain column from MONEY18 to money. SybaseChangeDataType skips any
    ''' column that is not currently MONEY18.
    ''' </summary>
    Private Sub ChangeDataTypeToMoneyWithFourDecimalDigits(ByVal columnNames As IEnumerable(Of String))
        For Each columnName As String In columnNames
            SybaseChangeDataType("tbSalesMain", columnName, "MONEY18", "money")
        Next
    End Sub

    ''' <summary>
    ''' Changes a column's type only when its current type name equals oldDataTypeName, so repeated
    ''' calls do nothing after the first success. The type name comes from SYSUSERTYPE when the
    ''' column uses a user-defined type and from sysdomain otherwise, so MONEY18 is matched by its
    ''' own name rather than its base type. Use_ODBC is fixed to True.
    ''' </summary>
    Private Sub SybaseChangeDataType(ByVal tableName As String, ByVal columnName As String, ByVal oldDataTypeName As String, ByVal newDataTypeName As String)

        Dim Use_ODBC As Boolean = True
        Dim sSQL As String
        Dim oData As DataSet = Nothing

        sSQL = "SELECT C.Column_name FROM sysColumn C INNER JOIN systable T ON C.table_id = T.table_id INNER JOIN sysdomain D ON D.domain_id=C.domain_id "
        sSQL &= "LEFT JOIN SYSUSERTYPE U ON C.user_type = U.Type_Id "
        ' tableName, columnName and the type names are pasted into quoted SQL text, so they must
        ' be plain identifiers. The commit constant is appended even to this query.
        sSQL &= String.Format(" WHERE T.table_name = '{0}' AND C.Column_name ='{1}' AND isnull(U.type_name,D.domain_name)='{2}' {3}", tableName, columnName, oldDataTypeName, SybaseCommitWork)
        Dim sError As String
        ' AndAlso means the row count is read only after a successful query. A failed lookup skips
        ' the change without logging.
        If RENVATECGeneric_ListAll(Use_ODBC, sSQL, "ResultTable", oData, sError, True) AndAlso oData.Tables("ResultTable").Rows.Count > 0 Then

            ' For the TransactionID call this becomes ALTER TABLE tbSalesMain MODIFY TransactionID
            ' integer, followed by the commit.
            sSQL = String.Format("ALTER TABLE {0} MODIFY {1} {2}{3}", tableName, columnName, newDataTypeName, SybaseCommitWork)

            If Not RENVATECGeneric_Execute(Use_ODBC, sSQL, sError) Then
                LogEvent(String.Format("ALTER Table {0} Modify Column {1} failed: {2}", tableName, columnName, sError), EventLogEntryType.Error)
            Else
                LogEvent(String.Format("ALTER Table {0} Modify Column {1} succeeded.", tableName, columnName), EventLogEntryType.Information)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Asks ColumnsExistInSybase about one column, so the result is True only when
    ''' om_section_info_seq is found on mi_dtl.
    ''' </summary>
    Private Function IsSectionInfoColumnAvailable() As Boolean
        Return modSetup.ColumnsExistInSybase(True, True, "mi_dtl", {"om_section_info_seq"})
    End Function

#End Region

    ''' <summary>
    ''' Returns a guarded batch that creates MPNC_TXN with RECID as its primary key. RECID is not an
    ''' identity, so every insert must supply it. MADE_ON and EXPIRY_ON hold at most four characters
    ''' of text.
    ''' </summary>
    Private Function GenerateMPNC_TXNTable() As String
        Return "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[MPNC_TXN]') AND type in (N'U')) " &
                "BEGIN " &
                "CREATE TABLE [dbo].[MPNC_TXN]( " &
                        "[RECID] [bigint] NOT NULL PRIMARY KEY," &
                        "[MRD] [varchar](50) NULL," &
                        "[QTY] [int] NULL," &
                        "[MADE_ON] [varchar](4) NULL," &
                        "[EXPIRY_ON] [varchar](4) NULL," &
                        "[LOT] [int] NULL," &
                        "[CREATED_ON] [date] NULL," &
                        "[DEVICE_ID] [int] NULL" &
                    ") ON [PRIMARY] " &
            "END"
    End Function

#End Region


End Module
