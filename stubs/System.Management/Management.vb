' Stand-in for WMI on Linux, where Mono's System.Management throws NotImplementedException.
' Only what Utils.SystemDiagnostic calls: it reads the class (and a "where Name=Value" filter)
' out of the WQL text and answers with this machine's values in WMI's units and shapes.
Imports System.Collections.Generic
Imports System.IO
Imports System.Runtime.InteropServices

Public Class ObjectQuery
    Friend ReadOnly QueryString As String
    Public Sub New(ByVal query As String)
        QueryString = query
    End Sub
End Class

Public Class ManagementObject
    Private ReadOnly _values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>A property WMI does not hold is Nothing, names are matched without case.</summary>
    Default Public Property Item(ByVal name As String) As Object
        Get
            ' In this stub a name that was never set gives Nothing. In System.Management, reading
            ' a property the class does not have throws a ManagementException.
            Dim value As Object = Nothing
            _values.TryGetValue(name, value)
            Return value
        End Get
        Set(ByVal value As Object)
            _values(name) = value
        End Set
    End Property
End Class

Public Class ManagementObjectCollection
    Inherits List(Of ManagementObject)
End Class

Public Class ManagementObjectSearcher
    Private ReadOnly _query As String

    Public Sub New(ByVal query As String)
        _query = query
    End Sub
    Public Sub New(ByVal query As ObjectQuery)
        _query = query.QueryString
    End Sub

    Public Function [Get]() As ManagementObjectCollection
        Dim words() As String = _query.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim result As New ManagementObjectCollection
        ' Only the word after "from" and the one word after "where" are read. A condition must
        ' therefore be written as Name=Value, with no spaces and no AND, whereas real WMI parses
        ' full WQL.
        Dim fromAt As Integer = Array.FindIndex(words, Function(w) w.Equals("from", StringComparison.OrdinalIgnoreCase))
        Dim whereAt As Integer = Array.FindIndex(words, Function(w) w.Equals("where", StringComparison.OrdinalIgnoreCase))
        For Each row As ManagementObject In Rows(words(fromAt + 1))
            If whereAt < 0 Then
                result.Add(row)
            Else
                Dim condition() As String = words(whereAt + 1).Split("="c)
                If String.Equals(Convert.ToString(row(condition(0))), condition(1).Trim("'"c), StringComparison.OrdinalIgnoreCase) Then result.Add(row)
            End If
        Next
        Return result
    End Function

    Private Shared Function Rows(ByVal wmiClass As String) As List(Of ManagementObject)
        Dim list As New List(Of ManagementObject)
        Dim row As New ManagementObject
        ' A class not listed here gives an empty collection, while WMI rejects an invalid class
        ' with a ManagementException.
        Select Case wmiClass.ToLowerInvariant()
            Case "win32_operatingsystem"
                Dim windowsDir As String = Environment.GetFolderPath(Environment.SpecialFolder.Windows)
                row("Name") = OsRelease("PRETTY_NAME") & "|" & windowsDir & "|" & RootDevice()
                row("Version") = Environment.OSVersion.Version.ToString()
                row("CSDVersion") = Nothing
                row("CSName") = Environment.MachineName
                row("WindowsDirectory") = windowsDir
                row("FreePhysicalMemory") = MemInfo("MemAvailable")
                row("TotalVirtualMemorySize") = MemInfo("MemTotal") + MemInfo("SwapTotal")
                row("FreeVirtualMemory") = MemInfo("MemAvailable") + MemInfo("SwapFree")
                list.Add(row)
            Case "win32_computersystem"
                row("Manufacturer") = ReadOr("/sys/class/dmi/id/sys_vendor", "Unknown")
                row("Model") = ReadOr("/sys/class/dmi/id/product_name", "Unknown")
                row("SystemType") = RuntimeInformation.OSArchitecture.ToString() & "-based PC"
                row("TotalPhysicalMemory") = MemInfo("MemTotal") * 1024
                row("UserName") = Environment.UserDomainName & "\" & Environment.UserName
                row("Domain") = Environment.UserDomainName
                list.Add(row)
            Case "win32_logicaldisk"
                For Each drive As DriveInfo In DriveInfo.GetDrives()
                    row = New ManagementObject
                    row("DriveType") = CInt(drive.DriveType)
                    If drive.IsReady Then
                        row("FreeSpace") = CULng(drive.AvailableFreeSpace)
                        row("Size") = CULng(drive.TotalSize)
                    End If
                    list.Add(row)
                Next
            Case "win32_bios"
                row("BIOSVersion") = New String() {ReadOr("/sys/class/dmi/id/bios_vendor", "Unknown") & " - " & ReadOr("/sys/class/dmi/id/bios_version", "Unknown")}
                list.Add(row)
            Case "win32_processor"
                row("Name") = CpuInfo("model name", CpuInfo("Hardware", RuntimeInformation.ProcessArchitecture.ToString()))
                row("Caption") = RuntimeInformation.ProcessArchitecture.ToString() & " Family " & CpuInfo("cpu family", CpuInfo("CPU architecture", "0")) & _
                    " Model " & CpuInfo("model", CpuInfo("CPU part", "0")) & " Stepping " & CpuInfo("stepping", CpuInfo("CPU revision", "0"))
                list.Add(row)
        End Select
        Return list
    End Function

    ''' <summary>A value of /proc/meminfo, in KB as WMI gives memory sizes.</summary>
    Private Shared Function MemInfo(ByVal key As String) As ULong
        Return CULng(Field("/proc/meminfo", key, ":", "0").Split(" "c)(0))
    End Function

    Private Shared Function CpuInfo(ByVal key As String, ByVal fallback As String) As String
        Return Field("/proc/cpuinfo", key, ":", fallback)
    End Function

    Private Shared Function OsRelease(ByVal key As String) As String
        Return Field("/etc/os-release", key, "=", "Linux").Trim(""""c)
    End Function

    ''' <summary>The first "key: value" line's value in a text file, or the fallback.</summary>
    Private Shared Function Field(ByVal path As String, ByVal key As String, ByVal separator As String, ByVal fallback As String) As String
        For Each line As String In ReadOr(path, String.Empty).Split(ChrW(10))
            Dim at As Integer = line.IndexOf(separator)
            If at > 0 AndAlso line.Substring(0, at).Trim() = key Then Return line.Substring(at + 1).Trim()
        Next
        Return fallback
    End Function

    Private Shared Function ReadOr(ByVal path As String, ByVal fallback As String) As String
        If Not File.Exists(path) Then Return fallback
        Dim text As String = File.ReadAllText(path).Trim()
        If text = String.Empty Then Return fallback
        Return text
    End Function

    ''' <summary>The device mounted at "/", as WMI names the boot partition.</summary>
    Private Shared Function RootDevice() As String
        For Each line As String In ReadOr("/proc/mounts", String.Empty).Split(ChrW(10))
            Dim parts() As String = line.Split(" "c)
            If parts.Length > 1 AndAlso parts(1) = "/" Then Return parts(0)
        Next
        Return "Unknown"
    End Function
End Class
