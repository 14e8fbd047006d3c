' Gathers machine details through WMI queries and exposes them as read-only text. The
' parameterless constructor reads operating-system, computer-system and logical-disk data and
' keeps up to three fixed disks. The filtered constructor reads only the MAC address, CPU
' processor ID and C: volume serial whose tokens appear in its filter, and substitutes random hex
' when the CPU ID or serial cannot be read. Every value is fetched once during construction, so a
' new instance is needed to see later changes. Each text property returns Nothing when the
' constructor that was used did not fill it.
Imports System.Management
Imports RENVATEC.Utilities

Public Class clsSysInfo

    ''' <summary>
    ''' The three searchers are used only by the parameterless constructor, which disposes them at
    ''' its end; objMgmt is reused as the loop variable for all three result sets.
    ''' </summary>
    Private objOS As ManagementObjectSearcher
    Private objCS As ManagementObjectSearcher
    Private objLD As ManagementObjectSearcher
    Private objMgmt As ManagementObject
    Private m_strComputerName As String
    Private m_strManufacturer As String
    Private m_StrModel As String
    Private m_strOSName As String
    Private m_strOSVersion As String
    Private m_strSystemType As String
    Private m_strTPM As String
    Private m_strWindowsDir As String
    Private m_strFixedDisk1 As String
    Private m_strFixedDisk2 As String
    Private m_strFixedDisk3 As String
    Private m_strCPU As String
    Private m_strDriveSerial As String
    Private m_strMAC As String

    ''' <summary>
    ''' Each property read is wrapped on its own, so one missing or null WMI value turns only that
    ''' field into "Unknown" instead of aborting the rest.
    ''' </summary>
    Public Sub New()
        Dim intCounter As Integer

        objOS = New ManagementObjectSearcher("SELECT * FROM Win32_OperatingSystem")
        objCS = New ManagementObjectSearcher("SELECT * FROM Win32_ComputerSystem")
        objLD = New ManagementObjectSearcher("SELECT * FROM Win32_LogicalDisk")


        Using colOS As ManagementObjectCollection = objOS.Get()
        ' If a query returns several instances, each pass overwrites the fields, so the last
        ' instance's values are kept.
        For Each objMgmt In colOS
            Try
                ' A property that is absent or Nothing makes this line throw, and the Catch stores
                ' "Unknown".
                m_strOSName = objMgmt("name").ToString
            Catch ex As Exception
                m_strOSName = "Unknown"
            End Try
            Try
                m_strOSVersion = objMgmt("version").ToString
            Catch ex As Exception
                m_strOSVersion = "Unknown"
            End Try
            Try
                m_strComputerName = objMgmt("csname").ToString
            Catch ex As Exception
                m_strComputerName = "Unknown"
            End Try
            Try
                m_strWindowsDir = objMgmt("windowsdirectory").ToString
            Catch ex As Exception
                m_strWindowsDir = "Unknown"
            End Try
        Next
        End Using

        Using colCS As ManagementObjectCollection = objCS.Get()
        For Each objMgmt In colCS
            Try
                m_strManufacturer = objMgmt("manufacturer").ToString
            Catch ex As Exception
                m_strManufacturer = "Unknown"
            End Try
            Try
                m_StrModel = objMgmt("model").ToString
            Catch ex As Exception
                m_StrModel = "Unknown"
            End Try
            Try
                m_strSystemType = objMgmt("systemtype").ToString
            Catch ex As Exception
                m_strSystemType = "Unknown"
            End Try
            Try
                ' Total physical memory is kept as the raw byte-count text, unlike the disk sizes
                ' below, which are reformatted.
                m_strTPM = objMgmt("totalphysicalmemory").ToString
            Catch ex As Exception
                m_strTPM = "Unknown"
            End Try
        Next
        End Using

        ' intCounter numbers only the fixed disks found, starting at 1, and picks which of the
        ' three disk fields receives each one.
        intCounter = 1
        Using colLD As ManagementObjectCollection = objLD.Get()
        For Each objMgmt In colLD
            Try
                Dim strDisk As String
                ' A disk whose MediaType is Nothing makes ToString throw; the outer Catch then
                ' skips that disk without using a slot or advancing intCounter.
                If Not objMgmt("MediaType").ToString = "12" Then
                    'Not a fixed hard disk.
                    'Do nothing
                Else
                    Try
                        'Reformat the size.
                        Dim intSize As Long
                        Dim strSize As String
                        ' Val reads the leading number of the text and returns a Double, which is
                        ' converted to Long; text that does not start with a number yields 0.
                        intSize = Val(objMgmt("Size").ToString)

                        ' 1073741824 is 1024 × 1024 × 1024 bytes. Below it the size is shown in
                        ' megabytes, otherwise in gigabytes, each with "N" formatting (two
                        ' decimals and current-culture separators). In an en-US culture, 536870912
                        ' bytes gives "512.00 mb" and 2147483648 gives "2.00 GB".
                        If intSize < 1073741824 Then
                            strSize = Format((intSize / 1024) / 1024, "N") & _
                            " mb"
                        Else
                            strSize = Format(((intSize / 1024) / 1024) / 1024, _
                            "N") & " GB"
                        End If
                        strDisk = "Drive:[" & objMgmt("DeviceId").ToString & _
                        "] Size:[" & strSize & "] "

                        'Reformat the Free Space
                        intSize = Val(objMgmt("FreeSpace").ToString)

                        ' Free space uses the same threshold and units, so a disk can show its
                        ' size in GB and its free space in mb.
                        If intSize < 1073741824 Then
                            strSize = Format((intSize / 1024) / 1024, "N") & _
                            " mb"
                        Else
                            strSize = Format(((intSize / 1024) / 1024) / 1024, _
                            "N") & " GB"
                        End If
                        strDisk = strDisk & "Free space:[" & strSize & "]"
                    Catch ex As Exception
                        ' Any failure in size or free-space formatting replaces the whole
                        ' description, but the slot is still taken and intCounter still advances.
                        strDisk = "Unknown"
                    End Try
                    ' Only the first three fixed disks are stored. A fourth or later disk advances
                    ' intCounter but matches no Case and is dropped, and slots beyond the number
                    ' of disks stay Nothing.
                    Select Case intCounter
                        Case 1
                            m_strFixedDisk1 = strDisk
                        Case 2
                            m_strFixedDisk2 = strDisk
                        Case 3
                            m_strFixedDisk3 = strDisk
                    End Select
                    intCounter = intCounter + 1
                End If
            Catch ex As Exception
                'We'll leave the label default text
            End Try
        Next
        End Using

        ' The collections were already released by their Using blocks; the searchers are disposed
        ' here because nothing after construction uses them.
        objOS.Dispose()
        objCS.Dispose()
        objLD.Dispose()
    End Sub

    ''' <summary>
    ''' Set when a filtered WMI query raises a COMException and reported through COMExceptionThrown;
    ''' nothing in the class clears it once it is True.
    ''' </summary>
    Dim _comExceptionThrown As Boolean = False
    ''' <summary>
    ''' Filter is searched case-insensitively for the tokens !MAC!, !CPU! and !DRIVESERIAL!, in any
    ''' order and combination; other text is ignored. A Nothing Filter makes the first log call
    ''' throw, and the outer Catch logs and swallows it, leaving every field unset.
    ''' </summary>
    Public Sub New(Filter As String)
        Try
            MxLogger.LogInformationToTrace("SysInfo.vb -> Start -> Filter: {0}", Filter.ToString)

            Dim Info As ManagementObject
            Dim ObjCollection As ManagementObjectCollection

            If Filter.IndexOf("!MAC!", StringComparison.OrdinalIgnoreCase) >= 0 Then
                'Get MAC information
                Try
                    Dim query As New ManagementClass("Win32_NetworkAdapterConfiguration")
                    ObjCollection = query.GetInstances()

                    For Each Info In ObjCollection
                        ' Only the first adapter with IPEnabled True is used, so the MAC depends
                        ' on WMI's enumeration order. If no adapter is enabled, m_strMAC stays
                        ' Nothing; unlike the CPU ID and drive serial, there is no random
                        ' fallback.
                        If Info("IPEnabled") = True Then
                            m_strMAC = "MAC:" + Info("MacAddress").ToString()
                            Exit For
                        End If
                    Next
                Catch ex As Runtime.InteropServices.COMException
                    'We will leave the label default text

                    MxLogger.LogInformationToTrace("COMException getting MacAddress: {0}", ex.ToString)

                    _comExceptionThrown = True      ' Since this failed, we should skip getting the other info.
                Catch ex As Exception
                    'We will leave the label default text
                    MxLogger.LogInformationToTrace("Exception getting MacAddress: {0}", ex.ToString)
                End Try
            End If

            ' This section runs whether or not the MAC section set _comExceptionThrown; none of
            ' the later sections read the flag.
            If Filter.IndexOf("!CPU!", StringComparison.OrdinalIgnoreCase) >= 0 Then
                'Get CPU information
                Dim Result2 As String
                Try
                    Dim query As New ManagementClass("Win32_Processor")
                    ObjCollection = query.GetInstances()

                    For Each Info In ObjCollection
                        ' A processor whose ProcessorId value is Nothing makes ToString throw; the
                        ' general Catch ends the loop and the fallback supplies an ID.
                        Result2 = Info.Properties("ProcessorId").Value.ToString
                        If Result2 <> String.Empty Then
                            m_strCPU = "CPU:" + Result2
                            Exit For
                        End If
                    Next

                Catch ex As Runtime.InteropServices.COMException
                    'We will leave the label default text
                    MxLogger.LogInformationToTrace("COMException getting CPU ProcessorId: {0}", ex.ToString)

                    _comExceptionThrown = True      ' Since this failed, we should skip getting the other info.
                Catch ex As Exception
                    'We will leave the label default text
                    MxLogger.LogInformationToTrace("Exception getting CPU ProcessorId: {0}", ex.ToString)
                End Try
                If Result2 = String.Empty Then
                    ' A Guid without dashes is 32 hex digits; the first 16 are taken and
                    ' upper-cased. The result is "CPU:" plus 16 characters, new on every
                    ' construction rather than stable for the machine.
                    Result2 = Guid.NewGuid.ToString.Replace("-", "").Substring(0, 16).ToUpper
                    m_strCPU = "CPU:" + Result2
                    MxLogger.LogInformationToTrace("SysInfo.vb -> Unable to poll CPU ProcessorId - Setting random CPU ProcessorId: {0}", Result2.ToString)
                End If
            End If

            If Filter.IndexOf("!DRIVESERIAL!", StringComparison.OrdinalIgnoreCase) >= 0 Then
                'Get DriveC VolumeSerialNumber
                Try
                    Dim query As New ManagementClass("Win32_LogicalDisk")
                    ObjCollection = query.GetInstances()

                    For Each Info In ObjCollection
                        ' Matches the exact text "C:". If no logical disk has that ID, the serial
                        ' stays empty and the random fallback below applies.
                        If Info("deviceid").ToString() = "C:" Then
                            m_strDriveSerial = "Drive:" + Info("VolumeSerialNumber").ToString()
                            Exit For
                        End If
                    Next

                Catch ex As Runtime.InteropServices.COMException
                    'We will leave the label default text
                    MxLogger.LogInformationToTrace("COMException getting Drive C: Serial: {0}", ex.ToString)
                    _comExceptionThrown = True      ' Since this failed, we should skip getting the other info.
                Catch ex As Exception
                    'We will leave the label default text
                    MxLogger.LogInformationToTrace("Exception getting Drive C: Serial: {0}", ex.ToString)
                End Try
                ' As for the CPU above: where WMI gives no serial (Mono has none), a random one.
                If String.IsNullOrEmpty(m_strDriveSerial) Then
                    ' Same scheme as the CPU fallback but with 8 hex digits, giving "Drive:" plus
                    ' 8 characters.
                    m_strDriveSerial = "Drive:" + Guid.NewGuid.ToString.Replace("-", "").Substring(0, 8).ToUpper
                    MxLogger.LogInformationToTrace("SysInfo.vb -> Unable to poll Drive C: Serial - Setting random serial: {0}", m_strDriveSerial)
                End If
            End If

            MxLogger.LogInformationToTrace("SysInfo.vb -> End -> Filter: {0}", Filter.ToString)
        Catch ex As Exception
            MxLogger.LogInformationToTrace("Exception getting filtered SysInfo (filter={0}). Exception: {1}", Filter, ex.ToString)
            'Ignore any issue instantiating the class. If we cannot get the SysInfo, then so be it. We should not throw an exception.
        End Try
    End Sub

    ''' <summary>
    ''' There is no As clause, so this and the other properties are typed Object; callers get a
    ''' Boolean here and a String or Nothing from the rest.
    ''' </summary>
    Public ReadOnly Property COMExceptionThrown
        Get
            Return _comExceptionThrown
        End Get
    End Property

    ''' <summary>
    ''' This property and the ones down to FixedDisk3 are filled only by the parameterless
    ''' constructor; the filtered constructor leaves them Nothing.
    ''' </summary>
    Public ReadOnly Property ComputerName()
        Get
            Return m_strComputerName
        End Get
    End Property


    Public ReadOnly Property Manufacturer()
        Get
            Return m_strManufacturer
        End Get
    End Property

    Public ReadOnly Property Model()
        Get
            Return m_StrModel
        End Get
    End Property

    Public ReadOnly Property OsName()
        Get
            Return m_strOSName
        End Get
    End Property

    Public ReadOnly Property OSVersion()
        Get
            Return m_strOSVersion
        End Get
    End Property

    Public ReadOnly Property SystemType()
        Get
            Return m_strSystemType
        End Get
    End Property

    Public ReadOnly Property TotalPhysicalMemory()
        Get
            Return m_strTPM
        End Get
    End Property

    Public ReadOnly Property WindowsDirectory()
        Get
            Return m_strWindowsDir
        End Get
    End Property

    Public ReadOnly Property FixedDisk1()
        Get
            Return m_strFixedDisk1
        End Get
    End Property

    Public ReadOnly Property FixedDisk2()
        Get
            Return m_strFixedDisk2
        End Get
    End Property

    Public ReadOnly Property FixedDisk3()
        Get
            Return m_strFixedDisk3
        End Get
    End Property

    ''' <summary>
    ''' CPU, MAC and DriveSerial are filled only by the filtered constructor, and only when their
    ''' token is in the filter. Each value carries its "CPU:", "MAC:" or "Drive:" prefix.
    ''' </summary>
    Public ReadOnly Property CPU()
        Get
            Return m_strCPU
        End Get
    End Property

    Public ReadOnly Property MAC()
        Get
            Return m_strMAC
        End Get
    End Property

    Public ReadOnly Property DriveSerial()
        Get
            Return m_strDriveSerial
        End Get
    End Property

End Class
