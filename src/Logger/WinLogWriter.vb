Imports System.IO

Namespace Logger
''' <summary>
''' Appends timestamped messages to per-day text files, one file per kind, in a folder under the
''' user's My Documents. The folder and the file name part are resolved once and cached.
''' </summary>
Public Class WinLogWriter
#Region "Constantes"
    ''' <summary>
    ''' The member names, upper-cased, become the file name suffix.
    ''' </summary>
    Private Enum LOGTYPE
        ERR
        EVENTS
        DEBUG
    End Enum
#End Region
#Region "Attributes & Getters"
    Private _AppFileName As String
    Private _AppDirName As String
    Private _LogFileDir As String

    ''' <summary>
    ''' A name passed to the constructor wins. Only when Nothing was passed is the AppFileName
    ''' setting read, and an empty string is the fallback.
    ''' </summary>
    Private ReadOnly Property AppFileName() As String
        Get
            If _AppFileName Is Nothing Then
                If System.Configuration.ConfigurationManager.AppSettings("AppFileName") Is Nothing Then
                    _AppFileName = String.Empty
                Else
                    _AppFileName = System.Configuration.ConfigurationManager.AppSettings("AppFileName")
                End If
            End If

            Return _AppFileName
        End Get
    End Property
    Private Function LogFileFullPath(ByVal Kind As LOGTYPE) As String
        ' Builds dir\ + yyyyMMdd + name + kind + .LOG. For example, the name "Srv" gives
        ' yyyyMMddSrvERR.LOG for errors, so each day starts a new file.
        Return LogFileDir + "\" _
                       + Format(Now.Year, "00") _
                       + Format(Now.Month, "00") _
                       + Format(Now.Day, "00") _
                       + AppFileName _
                       + Kind.ToString.ToUpper _
                       + ".LOG"
    End Function
    Private ReadOnly Property AppNameInDir() As String
        Get
            ' An empty or Nothing directory name gives ProductName\LOG\ as the subfolder.
            If String.IsNullOrEmpty(_AppDirName) Then
                Return "\" + Windows.Forms.Application.ProductName + "\LOG\"
            Else
                Return "\" + _AppDirName + "\"
            End If
        End Get
    End Property
    Private ReadOnly Property LogFileDir() As String
        Get
            If _LogFileDir Is Nothing Then
                Dim dir As IO.DirectoryInfo
                ' The folder is created on first access, and its full path is cached for later
                ' calls.
                dir = New IO.DirectoryInfo(Environment.GetEnvironmentVariable("USERPROFILE") _
                                      + "\My Documents" + AppNameInDir)

                If Not dir.Exists Then
                    dir.Create()
                End If

                _LogFileDir = dir.FullName
            End If

            Return _LogFileDir
        End Get
    End Property
    Private ReadOnly Property IsDebugOn() As Boolean
        Get
            ' Read on every call. A present value is converted implicitly, so True or False parse
            ' and any other text throws InvalidCastException.
            If System.Configuration.ConfigurationManager.AppSettings("DebugLog") Is Nothing Then
                Return False
            Else
                Return System.Configuration.ConfigurationManager.AppSettings("DebugLog")
            End If
        End Get
    End Property
#End Region
    Public Sub New(ByVal AppDirName As String, ByVal AppFileName As String)
        _AppDirName = AppDirName
        _AppFileName = AppFileName
    End Sub
    Public Sub ErrLog(ByVal Message As String)
        Dim objstream As StreamWriter = Nothing
        Try
            Dim ff As New FileInfo(LogFileFullPath(LOGTYPE.ERR))

            ' AppendText creates the file if it is absent. The Finally block closes the writer
            ' even when writing throws, but the exception still reaches the caller.
            objstream = ff.AppendText()

            ' The trailing vbCrLf plus WriteLine's own newline leaves a blank line between
            ' entries.
            objstream.WriteLine(Now + vbCrLf + Message + vbCrLf)
        Finally
            If objstream IsNot Nothing Then
                objstream.Close()
            End If
        End Try
    End Sub
    Public Sub EventLog(ByVal Message As String)
        Dim objstream As StreamWriter = Nothing
        Try
            Dim ff As New FileInfo(LogFileFullPath(LOGTYPE.EVENTS))

            objstream = ff.AppendText()

            objstream.WriteLine("EventLog: " + Now + vbCrLf + Message + vbCrLf)
        Finally
            If objstream IsNot Nothing Then
                objstream.Close()
            End If
        End Try
    End Sub
    Public Sub DebugLog(ByVal Message As String)
        ' Debug messages are dropped unless the DebugLog setting is true.
        If IsDebugOn Then
            Dim objstream As StreamWriter = Nothing
            Try
                Dim ff As New FileInfo(LogFileFullPath(LOGTYPE.DEBUG))

                objstream = ff.AppendText()

                objstream.WriteLine("DebugLog: " + Now + vbCrLf + Message + vbCrLf)
            Finally
                If objstream IsNot Nothing Then
                    objstream.Close()
                End If
            End Try
        End If
    End Sub

    Public Sub CleanUpLogDirectory(ByVal CleanUpDurationByHours As Integer)
        Dim DirInfo As New IO.DirectoryInfo(LogFileDir)
        Dim FileInfo As IO.FileInfo = Nothing

        ' Any exception ends the sweep without reaching the caller, leaving the remaining files in
        ' place.
        Try
            If Not DirInfo.Exists Then
                Exit Sub
            End If

            For Each FileInfo In DirInfo.GetFiles

                ' Deletes any file created more than the given number of hours ago. For example,
                ' 48 removes files older than two days, and zero removes every file created before
                ' now.
                If FileInfo.CreationTime.AddHours(CleanUpDurationByHours) < Now Then
                    FileInfo.Delete()
                End If

            Next
        Catch

        Finally
            FileInfo = Nothing
            DirInfo = Nothing
        End Try
    End Sub
End Class
End Namespace
