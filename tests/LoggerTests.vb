Imports System.IO
Imports ValbeRel.Logger

Public Class LoggerTests
    Private Shared Function LogFolder(ByVal dirName As String) As String
        Dim profile As String = Path.Combine(Path.GetTempPath(), "ValbeRelLogs" & Guid.NewGuid().ToString("N"))
        ' Pointing USERPROFILE at a fresh temporary folder gives each test an empty log folder
        ' under My Documents, where the writer is expected to put its files.
        Environment.SetEnvironmentVariable("USERPROFILE", profile)
        Return Path.Combine(profile, "My Documents", dirName)
    End Function

    <Fact>
    Public Sub EachKindWritesItsOwnDatedFile()
        Dim folder As String = LogFolder("Shop")
        Dim writer As New WinLogWriter("Shop", "Till")
        writer.ErrLog("disk full")
        writer.EventLog("opened")
        writer.DebugLog("step 1")

        ' Each file name is the date as yyyyMMdd, then the writer's second argument, then the
        ' kind, as in yyyyMMdd plus TillERR.LOG.
        Dim stamp As String = Now.ToString("yyyyMMdd") & "Till"
        Assert.Contains("disk full", File.ReadAllText(Path.Combine(folder, stamp & "ERR.LOG")))
        Assert.Contains("EventLog: ", File.ReadAllText(Path.Combine(folder, stamp & "EVENTS.LOG")))
        Assert.Contains("step 1", File.ReadAllText(Path.Combine(folder, stamp & "DEBUG.LOG")))
    End Sub

    <Fact>
    Public Sub DebugLogWritesNothingWithoutTheSetting()
        Dim folder As String = LogFolder("Quiet")
        ' A program whose config file has no DebugLog setting.
        Dim setup As New AppDomainSetup()
        setup.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory
        setup.ConfigurationFile = Path.Combine(folder, "none.config")
        ' The new AppDomain reads its settings from none.config, which is never created, so the
        ' writer inside runs with no DebugLog setting.
        Dim program As AppDomain = AppDomain.CreateDomain("NoDebugLog", Nothing, setup)
        program.DoCallBack(AddressOf WriteDebugLog)
        AppDomain.Unload(program)
        ' Only the events file may exist, so DebugLog must create no file at all.
        Assert.EndsWith("EVENTS.LOG", Assert.Single(Directory.GetFiles(folder)))
    End Sub

    Private Shared Sub WriteDebugLog()
        Dim writer As New WinLogWriter("Quiet", "Till")
        writer.EventLog("opened")
        writer.DebugLog("step 1")
    End Sub

    <Fact>
    Public Sub CleanUpDeletesOnlyFilesOlderThanTheHours()
        Dim folder As String = LogFolder("Old")
        Dim writer As New WinLogWriter("Old", "Till")
        writer.ErrLog("disk full")
        ' A file just written is younger than 1 hour, so it stays. With -1 hours the same file
        ' counts as old and is removed.
        writer.CleanUpLogDirectory(1)
        Assert.Single(Directory.GetFiles(folder))
        writer.CleanUpLogDirectory(-1)
        Assert.Empty(Directory.GetFiles(folder))
    End Sub
End Class
