Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Brinofen.POS.Common


''' <summary>
''' Registers the PddFiles COM DLL shipped as an embedded resource, and builds Interop.CTAPOSM.dll
''' from the type library of the installed CTAPOSM component.
''' </summary>
Public Class ComprisInterop

#Region " Private Constants "
    Private Const _registryPosDBServiceKey As String = "SOFTWARE\Compris_Technologies\POSDbService\PdexApi"
    Private Const _registryPosDBServiceValue As String = "ObleTia.PddFiles"
    ' The first two change based on the version of VS and which modios_h.tlb is used for the library.
    Private Const _registryPddFilesKey As String = "SOFTWARE\Compris_Technologies\PddFiles"
    Private Const _registryPddFilesName As String = "backroom"
    Private Const _mxRegistryPddFilesKey As String = "SOFTWARE\ObleTia\PddFiles"
    Private Const _mxRegistryPddFilesName As String = "backroom"

    ''' <summary>
    ''' If this class key exists under HKEY_CLASSES_ROOT, the DLL is taken as already registered.
    ''' </summary>
    Private Const _registryPddFilesClassKey As String = "ObleTia.PddFiles\Clsid"
    Private Const _temporaryPddFiles As String = "PddFiles.tmp"
#End Region


    ''' <summary>
    ''' Values passed to LoadTypeLibEx. RegKind_None loads a type library without changing its
    ''' registration.
    ''' </summary>
    Private Enum RegKind
        RegKind_Default = 0
        RegKind_Register = 1
        RegKind_None = 2
    End Enum

    ''' <summary>
    ''' PreserveSig False turns a failing HRESULT into an exception.
    ''' </summary>
    <DllImport("oleaut32.dll", EntryPoint:="LoadTypeLibEx", CharSet:=CharSet.Unicode, PreserveSig:=False)> _
    Private Shared Sub LoadTypeLibEx(ByVal strTypeLibName As String, ByVal regKind As _
    RegKind, <MarshalAs(UnmanagedType.Interface)> _
    ByRef typeLib As Object)
    End Sub

    ''' <summary>
    ''' Throws when any registry entry or the DLL file is missing; the caller catches it.
    ''' </summary>
    Public Shared Sub GenerateComprisInteropFile(ByVal TargetFolder As String)
        Dim interopFile As String = System.IO.Path.Combine(TargetFolder, "Interop.CTAPOSM.dll")

        Dim classID As String
        Dim dllPath As String

        ' Get the Compris class ID used for the POSTerminal.  This ID can change
        ' based on the version installed.
        Using registryKey As RegistryKey = Registry.ClassesRoot.OpenSubKey("CTAPOSM.Terminal\Clsid")
            If registryKey Is Nothing Then
                Throw New Exception("Unable to find Compris progId in registry")
            End If

            ' The key's default value holds the CLSID string.
            classID = CStr(registryKey.GetValue(String.Empty))
        End Using

        If Not String.IsNullOrEmpty(classID) Then
            ' Now that we have the class ID, the location of the DLL can be found.
            Using registryKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(String.Format("CLSID\{0}\InprocServer32", classID))
                If registryKey Is Nothing Then
                    Throw New Exception("Unable to find Compris InProcServer in registry")
                End If

                dllPath = CStr(registryKey.GetValue(String.Empty))
            End Using

            If Not String.IsNullOrEmpty(dllPath) AndAlso IO.File.Exists(dllPath) Then

                Dim versionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(dllPath)
                ' The generated assembly takes the DLL's file version, which must be dotted
                ' numbers such as 3.2.1.0. Any other form throws, and no interop file is written.
                Dim tlbVer As Version = New Version(versionInfo.FileVersion)
                Dim eventHandler As ConversionEventHandler = New ConversionEventHandler()

                ' Update the Compris Interop file as necessary.  When the application is first installed, this file
                ' will not be found.  But, the assembly will be loaded anyway, because reflection is used.
                Dim typeLibConverter As TypeLibConverter = New TypeLibConverter()
                Dim typeLib As Object = Nothing
                LoadTypeLibEx(dllPath, RegKind.RegKind_None, typeLib)

                ' Save takes a bare file name, which must match the name in interopFile.
                typeLibConverter.ConvertTypeLibToAssembly(typeLib, _
                    interopFile, TypeLibImporterFlags.None, eventHandler, Nothing, Nothing, "CTAPOSM", tlbVer).Save("Interop.CTAPOSM.dll")
            Else
                Throw New Exception(String.Format("Unable to find Compris dll path in registry or file not found [{0}]", dllPath))
            End If
        Else
            Throw New Exception("Unable to find Compris classId in registry")
        End If
    End Sub

    ''' <summary>
    ''' Never throws; every failure is logged. Registry values are written and regsvr32 runs only
    ''' when the class key is absent or forceRegister is True. Writing under HKEY_LOCAL_MACHINE
    ''' needs administrative rights.
    ''' </summary>
    Public Shared Sub RegisterPddFilesDLL(Optional ByVal forceRegister As Boolean = False)
        Try
            Dim pddFilesFullPath As String = System.IO.Path.Combine(Application.StartupPath, LiveLinkConfiguration.ComprisPddFilesDLL)

            ' The DLL is compiled into this DLL.  If there is a problem creating it, then return.
            If CreatePddFilesDLL(pddFilesFullPath) AndAlso IO.File.Exists(pddFilesFullPath) Then
                ' Make sure the Compris XML folder exists before we attempt to register this DLL
                System.IO.Directory.CreateDirectory(LiveLinkConfiguration.ComprisXMLFilePath)

                Dim regSvrResult As Integer

                ' Check if the DLL is already registered
                Using registryKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(_registryPddFilesClassKey)

                    ' Exit Sub inside Using still disposes the key.
                    If registryKey IsNot Nothing AndAlso Not forceRegister Then
                        ' The DLL was already registered.
                        Exit Sub
                    End If
                End Using

                ' Set the POS DB Registry keys
                SetRegistryKey(Registry.LocalMachine, _registryPddFilesKey, _registryPddFilesName, LiveLinkConfiguration.ComprisXMLFilePath)
                SetRegistryKey(Registry.LocalMachine, _mxRegistryPddFilesKey, _mxRegistryPddFilesName, LiveLinkConfiguration.ComprisXMLFilePath)
                SetRegistryKey(Registry.LocalMachine, _registryPosDBServiceKey, LiveLinkConfiguration.ComprisPosDBServiceRegistryKey, _registryPosDBServiceValue)

                Dim regProcess As Process = New Process()
                regProcess.StartInfo.FileName = "regsvr32"
                ' /s suppresses regsvr32's dialog boxes.
                regProcess.StartInfo.Arguments = String.Format(" /s ""{0}""", pddFilesFullPath)
                regProcess.StartInfo.UseShellExecute = False
                regProcess.StartInfo.CreateNoWindow = True

                regProcess.Start()
                ' Waits at most 2000 ms. If regsvr32 is still running, reading ExitCode throws and
                ' the outer Catch logs it.
                regProcess.WaitForExit(2000)

                regSvrResult = regProcess.ExitCode
                regProcess.Close()

                If regSvrResult <> 0 Then
                    LogEvent(EventLogEntryType.Warning, "Compris: Regsvr32 returned result of ({0}) attempting to register DLL [{1}]", regSvrResult, LiveLinkConfiguration.ComprisPddFilesDLL)
                Else
                    LogEvent(EventLogEntryType.Information, "Compris: Regsvr32 succeeded registering ObleTia / Compris DLL [{0}]", LiveLinkConfiguration.ComprisPddFilesDLL)
                End If
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Compris: Registration of DLL ({0}) caused an exception. {1}", LiveLinkConfiguration.ComprisPddFilesDLL, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the DLL is already in place or was written, and False on a write error.
    ''' The resource goes to a temporary file first and is then copied over the target. The
    ''' temporary file is deleted in every case.
    ''' </summary>
    Private Shared Function CreatePddFilesDLL(ByVal pddFilesFullPath As String) As Boolean
        Dim result As Boolean = True

        Dim temporaryPddFilesDLL As String = System.IO.Path.Combine(Application.StartupPath, _temporaryPddFiles)
        ' by default, the PddFiles we are using is the base one, if it is not found. The real one must be
        ' requested from Compris.

        Try
            'Check to see if we need to create the pddFiles file at all. If hash variables have been updated, the file size will be different than the file in the resource folder.
            If (System.IO.File.Exists(pddFilesFullPath) AndAlso ((New System.IO.FileInfo(pddFilesFullPath)).Length = My.Resources.PddFiles.Length)) Then
                ' Only the length is compared, so a file of the same size with different content
                ' is kept.
                Return True
            Else

                Using fs As System.IO.FileStream = System.IO.File.Open(temporaryPddFilesDLL, IO.FileMode.Create)
                    fs.Write(My.Resources.PddFiles, 0, My.Resources.PddFiles.Length)
                End Using
                System.IO.File.Copy(temporaryPddFilesDLL, pddFilesFullPath, True)

            End If

        Catch ex As Exception
            ' Don't rethrow the error.  This path will only be taken if it results in a warning eventlog message.
            LogEvent(EventLogEntryType.Error, "Compris: Error creating/updating PddFiles DLL ({0}). Exception: {1}", pddFilesFullPath, ex.ToString)
            result = False

        Finally
            Try
                System.IO.File.Delete(temporaryPddFilesDLL)
            Catch ex As Exception
                LogEvent(EventLogEntryType.Error, "Compris: Error deleting temporary PddFiles DLL ({0}). Exception: {1}", temporaryPddFilesDLL, ex.ToString)
            End Try
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Writes only when the value is missing, empty or different, so matching values are left
    ''' untouched.
    ''' </summary>
    Private Shared Sub SetRegistryKey(ByVal hive As Microsoft.Win32.RegistryKey, ByVal subKey As String, ByVal name As String, ByVal value As String)
        Dim HaveExistingKey As String = RegRead(hive, subKey, name, String.Empty)
        If String.IsNullOrEmpty(HaveExistingKey) Then
            RegWrite(hive, subKey, name, value)
        Else
            If HaveExistingKey <> value Then
                RegWrite(hive, subKey, name, value)
            End If
        End If
    End Sub

End Class
