Imports System.Data
Imports System.IO
Imports Brinofen.POS.Common
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' This shares the RunningConfig collection, so its config changes run one at a time with the other
''' tests in it.
''' </summary>
<Collection("RunningConfig")>
Public Class ModLiveLinkTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own temporary folder, which Dispose deletes along with everything in it.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "livelink009_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_folder, True)
    End Sub

    ''' <summary>
    ''' QUICKEN with StoreID 17 gives 17, and without the key gives -1. RETALIX with the ODBC flag
    ''' on still takes StoreID 17.
    ''' </summary>
    <Theory>
    <InlineData("QUICKEN", "False", "17", 17)>
    <InlineData("QUICKEN", "False", Nothing, -1)>
    <InlineData("RETALIX", "True", "17", 17)>
    Public Sub GetEntityId_TakesTheConfiguredStoreId_ForPosTypesWithoutAStoreTable(posType As String, useOdbc As String, storeId As String, expected As Integer)
        Dim settings As New List(Of String) From {"POSType", posType, "Use_ODBC_DB_Connect", useOdbc}
        ' When storeId is Nothing, the key is left out entirely rather than set to an empty value.
        If storeId IsNot Nothing Then settings.AddRange({"StoreID", storeId})
        Using New RunningConfig(settings.ToArray())
            Assert.Equal(expected, GetEntityId())
        End Using
    End Sub

    <Fact>
    Public Sub GetEntityId_ForProTouch_ReadsTheEntityIdThatWasWrittenToItsIniFile()
        Dim iniFile As String = Path.Combine(_folder, "TMacroX.ini")
        Using New RunningConfig("POSType", "ProTouch", "ProTouchIniFile", iniFile)
            ' The ini file does not exist yet, so the lookup gives -1.
            Assert.Equal(-1, GetEntityId())

            ' The value is written under section "ObleTia" and key "EntityId", which the next
            ' lookup reads back as 23.
            Call New IniFile(iniFile).WriteInteger("ObleTia", "EntityId", 23)

            Assert.Equal(23, GetEntityId())
        End Using
    End Sub

    <Fact>
    Public Sub GetEntityId_ForAStoreTablePosType_ReadsTbStoreInfoOnTheLocalDatabase()
        ' A separate server on a database file in this test's folder keeps tbStoreInfo away from
        ' other tests.
        Using server As New StandIn("SqlServer", String.Format("""{0}"" ""{1}""", Path.Combine(_folder, "livelink.db"), Path.Combine(_folder, "sql.log")))
            Using New RunningConfig("POSType", "Aloha", "ConnectionString", String.Format("Data Source=127.0.0.1,{0};Initial Catalog=LiveLink;User ID=livelink;Password=livelink", server.Port))
                Dim sError As String = ""
                Assert.True(RENVATECGeneric_Execute("CREATE TABLE tbStoreInfo (StoreId int NULL)", sError), sError)
                ' An empty tbStoreInfo gives -1.
                Assert.Equal(-1, GetEntityId())

                Assert.True(RENVATECGeneric_Execute("INSERT INTO tbStoreInfo (StoreId) VALUES (31)", sError), sError)

                Assert.Equal(31, GetEntityId())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub OdbcFlag_RunsTheStatementsOnTheConfiguredOdbcDataSource()
        Dim ds As DataSet = Nothing
        Dim sError As String = ""
        ' The ODBC connect string loads the SQLite ODBC driver from its path on Linux and opens
        ' pos.db in the test folder.
        Using New RunningConfig("ODBC_DB_Connect", OdbcConnect())
            ' Passing True sends the statement through the ODBC data source rather than the
            ' connection string.
            Assert.True(RENVATECGeneric_Execute(True, "CREATE TABLE tbStoreInfo (StoreId INTEGER)", sError), sError)
            Assert.True(RENVATECGeneric_Execute(True, "INSERT INTO tbStoreInfo VALUES (42)", sError), sError)

            Assert.True(RENVATECGeneric_ListAll(True, "SELECT StoreId FROM tbStoreInfo", "tbStoreInfo", ds, sError, False), sError)

            Assert.Equal(42, CInt(ds.Tables("tbStoreInfo").Rows(0)("StoreId")))
        End Using
    End Sub

    <Fact>
    Public Sub MachineId_IsComposed_AndKeepsTheGuidItStored()
        Const subKey As String = "SOFTWARE\ObleTia\LiveLink\"
        ' Any MachineId already stored is saved first so the Finally block can put it back.
        Dim before As String = RegRead(Registry.LocalMachine, subKey, "MachineId")
        Try
            ' Under Mono no drive serial of C: comes back; the random fallback still lets the id be composed.
            Assert.NotEqual("", GetUniqueMachineId())
            Dim guid As String = RegRead(Registry.LocalMachine, subKey, "MachineId")
            ' The first call stores a GUID under the key when none was there.
            Assert.True(System.Guid.TryParse(guid, Nothing))

            ' A second call keeps the stored GUID rather than writing a new one.
            GetUniqueMachineId()
            Assert.Equal(guid, RegRead(Registry.LocalMachine, subKey, "MachineId"))
        Finally
            ' If there was no value before, the whole subkey is deleted. Otherwise the earlier
            ' value is written back.
            If before = "" Then RegDelete(Registry.LocalMachine, subKey) Else RegWrite(Registry.LocalMachine, subKey, "MachineId", before)
        End Try
    End Sub

    Private Function OdbcConnect() As String
        Return "Driver=/usr/lib/x86_64-linux-gnu/odbc/libsqlite3odbc.so;Database=" & Path.Combine(_folder, "pos.db")
    End Function

End Class
