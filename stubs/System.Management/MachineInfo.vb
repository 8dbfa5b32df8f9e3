' Part of the stand-in for System.Management (see Management.vb): answers the WMI classes the
' suite reads from this machine: /etc/os-release, /proc/meminfo, /proc/cpuinfo, /proc/<pid>/status,
' /etc/passwd, DriveInfo, System.Diagnostics.Process and Environment.
Imports System.IO

Friend Module MachineInfo

    Private ReadOnly classNames As String() = {"Win32_OperatingSystem", "Win32_PhysicalMemory", "Win32_Processor", "Win32_LogicalDisk", "Win32_ComputerSystem", "Win32_Process"}

    Friend Sub CheckClass(ByVal className As String)
        ' An unknown class name throws ArgumentException in this stub, whereas System.Management
        ' reports an invalid WMI class with a ManagementException.
        If Array.IndexOf(classNames, className) < 0 Then Throw New ArgumentException("Invalid class: " & className)
    End Sub

    Friend Function GetInstances(ByVal className As String) As ManagementObject()
        CheckClass(className)
        Select Case className
            Case "Win32_OperatingSystem"
                Dim caption As String = OsRelease("PRETTY_NAME")
                Return {New ManagementObject(className, "Name",
                    "Name", caption,
                    "Caption", caption,
                    "CSDVersion", Nothing,
                    "Version", File.ReadAllText("/proc/sys/kernel/osrelease").Trim(),
                    "CSName", Environment.MachineName,
                    "OSArchitecture", If(Environment.Is64BitOperatingSystem, "64-bit", "32-bit"),
                    "TotalVisibleMemorySize", MemInfoKb("MemTotal"),
                    "FreePhysicalMemory", MemInfoKb("MemAvailable"))}
            Case "Win32_PhysicalMemory"
                ' This stub always gives one instance holding the machine's total memory, whereas
                ' Win32_PhysicalMemory gives one instance per installed memory module.
                Return {New ManagementObject(className, "Tag",
                    "Tag", "Physical Memory 0",
                    "Capacity", MemInfoKb("MemTotal") * 1024UL)}
            Case "Win32_Processor"
                Return Processors().Select(Function(cpu, i) New ManagementObject(className, "DeviceID",
                    "DeviceID", "CPU" & i,
                    "Name", Lookup(cpu(0), "model name"),
                    "Manufacturer", Lookup(cpu(0), "vendor_id"),
                    "CurrentClockSpeed", CUInt(Val(Lookup(cpu(0), "cpu MHz", "0"))),
                    "NumberOfCores", CUInt(Val(Lookup(cpu(0), "cpu cores", CStr(cpu.Count)))),
                    "NumberOfLogicalProcessors", CUInt(cpu.Count))).ToArray()
            Case "Win32_LogicalDisk"
                Return DriveInfo.GetDrives().Where(Function(d) d.IsReady).Select(Function(d) New ManagementObject(className, "DeviceID",
                    "DeviceID", d.Name,
                    "DriveType", CUInt(d.DriveType),
                    "FileSystem", d.DriveFormat,
                    "VolumeName", d.VolumeLabel,
                    "Size", CULng(d.TotalSize),
                    "FreeSpace", CULng(d.TotalFreeSpace))).ToArray()
            Case "Win32_ComputerSystem"
                Return {New ManagementObject(className, "Name",
                    "Name", Environment.MachineName,
                    "Domain", Environment.UserDomainName,
                    "UserName", Environment.UserDomainName & "\" & Environment.UserName,
                    "NumberOfProcessors", CUInt(Processors().Count),
                    "NumberOfLogicalProcessors", CUInt(Environment.ProcessorCount),
                    "TotalPhysicalMemory", MemInfoKb("MemTotal") * 1024UL)}
            Case Else
                Dim list As New List(Of ManagementObject)
                For Each p As Process In Process.GetProcesses()
                    Try
                        list.Add(New ManagementObject(className, "Handle",
                            "Handle", CStr(p.Id),
                            "ProcessId", CUInt(p.Id),
                            "ParentProcessId", CUInt(ProcStatus(p.Id, "PPid")),
                            "Name", p.ProcessName,
                            "Priority", CUInt(p.BasePriority),
                            "WorkingSetSize", CULng(p.WorkingSet64),
                            "ThreadCount", CUInt(p.Threads.Count),
                            "HandleCount", CUInt(p.HandleCount),
                            "ExecutablePath", ExecutablePath(p)))
                    Catch ex As Exception
                        ' The process ended while it was read: it is no longer an instance.
                    End Try
                Next
                Return list.ToArray()
        End Select
    End Function

    ''' <summary>Win32_Process.GetOwner: the account of the process's real user id; 0 on success.</summary>
    Friend Function GetOwner(ByVal pid As Integer, ByVal args As Object()) As Object
        Dim uid As String = ProcStatus(pid, "Uid").Split({ControlChars.Tab, " "c}, StringSplitOptions.RemoveEmptyEntries)(0)
        For Each line As String In File.ReadAllLines("/etc/passwd")
            Dim f As String() = line.Split(":"c)
            If f.Length > 2 AndAlso f(2) = uid Then
                args(0) = f(0)
                Exit For
            End If
        Next
        ' The domain here is always the current process's user domain, whatever account owns the
        ' process.
        args(1) = Environment.UserDomainName
        ' This stub returns 0 even when no /etc/passwd entry matches, and then leaves args(0) as
        ' the caller passed it; WMI's GetOwner returns a nonzero code, such as 2 for access
        ' denied, when it cannot get the owner.
        Return 0UI
    End Function

    Private Function ExecutablePath(ByVal p As Process) As String
        Try
            Return p.MainModule.FileName
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>"key: value" lines as a dictionary.</summary>
    Private Function Fields(ByVal lines As IEnumerable(Of String), ByVal separator As Char) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For Each line As String In lines
            Dim i As Integer = line.IndexOf(separator)
            If i > 0 Then d(line.Substring(0, i).Trim()) = line.Substring(i + 1).Trim().Trim(""""c)
        Next
        Return d
    End Function

    Private Function Lookup(ByVal d As Dictionary(Of String, String), ByVal key As String, Optional ByVal defaultValue As String = Nothing) As String
        Dim value As String = Nothing
        Return If(d.TryGetValue(key, value), value, defaultValue)
    End Function

    Private Function OsRelease(ByVal key As String) As String
        Return Lookup(Fields(File.ReadAllLines("/etc/os-release"), "="c), key)
    End Function

    Private Function MemInfoKb(ByVal key As String) As ULong
        Return CULng(Val(Fields(File.ReadAllLines("/proc/meminfo"), ":"c)(key)))
    End Function

    Private Function ProcStatus(ByVal pid As Integer, ByVal key As String) As String
        Return Fields(File.ReadAllLines("/proc/" & pid & "/status"), ":"c)(key)
    End Function

    ''' <summary>/proc/cpuinfo's logical processors, grouped by physical package.</summary>
    Private Function Processors() As List(Of List(Of Dictionary(Of String, String)))
        Dim blocks As String() = File.ReadAllText("/proc/cpuinfo").Split({vbLf & vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Return blocks.Select(Function(b) Fields(b.Split(ControlChars.Lf), ":"c)) _
                     .Where(Function(d) d.ContainsKey("processor")) _
                     .GroupBy(Function(d) Lookup(d, "physical id", "0")) _
                     .Select(Function(g) g.ToList()).ToList()
    End Function
End Module
