Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports ValbeRel.Utils

' Run under Xvfb with a 1280 x 1024 screen, as the README's command does.
Public Class SystemDiagnosticTests
    Private ReadOnly Diagnostic As New SystemDiagnostic()

    <Fact>
    Public Sub PropertiesDescribeThisMachine()
        ' The first /proc/meminfo line is MemTotal in KB, and the number is its second word.
        Dim memoryKB As Decimal = CDec(File.ReadLines("/proc/meminfo").First().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)(1))
        Assert.Equal(Environment.MachineName, Diagnostic.ComputerName)
        Assert.Equal(Environment.UserDomainName & "\" & Environment.UserName, Diagnostic.LogOnUser)
        ' Memory is expected in MB rounded up. For example, 8000500 KB is about 7812.99 MB,
        ' reported as 7813.
        Assert.Equal(Math.Ceiling(memoryKB / 1024), Diagnostic.TotalPhysicalMemory)
        ' Disk space is the sum over fixed drives of each size rounded up to whole MB, compared as
        ' text.
        Assert.Equal(DriveInfo.GetDrives().Where(Function(d) d.DriveType = DriveType.Fixed).Sum(Function(d) Math.Ceiling(d.TotalSize / 1024 / 1024)).ToString(), Diagnostic.TotalDiskSpace)
        Assert.NotEmpty(Diagnostic.ProcessorName)
        Assert.Contains(" Family ", Diagnostic.ProcessorFamilyName)
        Assert.Contains(Diagnostic.OsName, File.ReadAllText("/etc/os-release"))
        Assert.Equal("No Service Pack installed", Diagnostic.ServicePack)
        Assert.Equal(Globalization.CultureInfo.CurrentCulture.DisplayName, Diagnostic.DefaultLanguageName)
        Assert.Equal("1280X1024", Diagnostic.ResolusionSize)
    End Sub

    <Fact>
    Public Sub InternetConnectionIsFoundOnlyWhereAServerAnswers()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        ' Binding port 0 lets the system pick a free port. The listener is then stopped so
        ' HttpListener can take that port.
        Dim url As String = "http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port & "/"
        probe.Stop()

        Using server As New HttpListener()
            server.Prefixes.Add(url)
            server.Start()
            ' The server answers one request by closing its response. Once it is disposed nothing
            ' listens, so the second check fails with ConnectFailure.
            server.GetContextAsync().ContinueWith(Sub(request) request.Result.Response.Close())
            Assert.Equal("Internet Connection has been found-", Diagnostic.CheckInternetConnection(url))
        End Using
        Dim failure As WebException = Assert.Throws(Of WebException)(Function() Diagnostic.CheckInternetConnection(url))
        Assert.Equal(WebExceptionStatus.ConnectFailure, failure.Status)
    End Sub

    <Fact>
    Public Sub RequirementChecksPassWhenMetAndThrowWhenNot()
        Assert.Equal("1280x1024 display detected", Diagnostic.CheckResolution(1280, 1024))
        ' One line more than the 1280 x 1024 screen must throw.
        Assert.Throws(Of Exception)(Function() Diagnostic.CheckResolution(1280, 1025))

        Dim memory As Integer = Diagnostic.TotalPhysicalMemory
        ' Requiring exactly the machine's memory passes and one MB more throws, so the limit is
        ' inclusive.
        Assert.Equal(memory & "MB total memory (Requires " & memory & "MB)", Diagnostic.CheckMemory(memory))
        Assert.Throws(Of Exception)(Function() Diagnostic.CheckMemory(memory + 1))

        Dim free As Decimal = CDec(Diagnostic.TotalFreeDiskSpace)
        Assert.StartsWith(free & " MB available disk space (Requires", Diagnostic.CheckFreeDiskSpace(free))
        Assert.Throws(Of Exception)(Function() Diagnostic.CheckFreeDiskSpace(free + 1))
    End Sub
End Class
