Imports System.Management

Namespace Utils
    ''' <summary>
    ''' Reads WMI and Windows Forms details into fields and keeps most of them as text. The Check
    ''' functions throw on a failed requirement and return a status message on success.
    ''' </summary>
    Public Class SystemDiagnostic

#Region " Private Key Variables "
        Private objOS As ManagementObjectSearcher
        Private objCS As ManagementObjectSearcher
        Private objBIOS As ManagementObjectSearcher
        Private objProc As ManagementObjectSearcher
        Private objMgmt As ManagementObject
#End Region

#Region " Constructor "

        ''' <summary>
        ''' Constructor of the System Diagnostic object  
        ''' </summary>
        ''' <remarks>
        ''' This class will initialising key system information, 
        ''' computer name, user name, default language and etc.
        '''  </remarks>
        Public Sub New()
            ' Every loader runs here. Properties without a reload guard (computer name, OS, disk)
            ' report values as of construction. Each WMI query can throw ManagementException if
            ' the service is unavailable.
            LoadOperatingSystem()
            LoadComputerSystem()
            LoadSystemLocalDisk()
            LoadWin32_BIOS()
            LoadWin32_Processor()
        End Sub
#End Region

#Region " Processor Property "
        Private _ProcFamilyName, _ProcName As String

        Public ReadOnly Property ProcessorFamilyName() As String
            Get
                If objProc Is Nothing Then
                    LoadWin32_Processor()
                End If
                Return _ProcFamilyName

            End Get
        End Property
        Public ReadOnly Property ProcessorName() As String
            Get
                If objProc Is Nothing Then
                    LoadWin32_Processor()
                End If
                Return _ProcName

            End Get
        End Property

#End Region

#Region " Bios Property "

        Private _BIOSName As String
        Public ReadOnly Property BIOSName() As String
            Get

                ' Reloads only while the name is Nothing; an empty result is kept and not queried
                ' again.
                If _BIOSName Is Nothing Then
                    LoadWin32_BIOS()
                End If
                Try
                    Return _BIOSName
                Catch ex As Exception
                    Return "Unknown"
                End Try
            End Get

        End Property
#End Region

#Region " Computer System Property "

        ' Local Variables
        Private _LogOnUser, _Manufacturer, _Model, _TotalPhysicalMemory, _SystemType As String

        ''' <summary>
        ''' Get the information of LogOnUser
        ''' </summary>
        ''' <returns> Return a string value - Namespace\UserName</returns>
        ''' <remarks>Namespace may differ on Windows 2000/XP/Vista... (e.g. Ntdomain)</remarks>
        Public ReadOnly Property LogOnUser() As String
            Get
                If _LogOnUser Is Nothing Then
                    LoadComputerSystem()
                End If
                Return _LogOnUser
            End Get
        End Property
        ''' <summary>
        ''' Get the information of Manufacturer
        ''' </summary>
        ''' <returns> Manufacturer Name</returns>
        Public ReadOnly Property Manufacturer() As String
            Get
                If _Manufacturer Is Nothing Then
                    LoadComputerSystem()
                End If
                Return _Manufacturer
            End Get
        End Property
        ''' <summary>
        ''' Get Computer Brand
        ''' </summary>
        ''' <returns> Return string Value Computer Brand</returns>
        Public ReadOnly Property Model() As String
            Get
                If _Model Is Nothing Then
                    LoadComputerSystem()
                End If
                Return _Model
            End Get
        End Property
        ''' <summary>
        ''' Get Total Physical Memory
        ''' </summary>
        ''' <returns>Return Detected Physical Memory in MB</returns>
        Public ReadOnly Property TotalPhysicalMemory() As Integer
            Get
                If _TotalPhysicalMemory Is Nothing Then
                    LoadComputerSystem()
                End If
                Return CInt(_TotalPhysicalMemory)
            End Get
        End Property

        ''' <summary>
        ''' Get System Type
        ''' </summary>
        ''' <returns>X86 or Unknown</returns>
        ''' <remarks>Vista and XP using different system type for 64-bit System </remarks>
        Public ReadOnly Property SystemType() As String
            Get
                If objCS Is Nothing Then LoadComputerSystem()

                Return _SystemType
            End Get
        End Property

        Public ReadOnly Property DefaultLanguageName() As String
            Get
                ' Follows the current thread culture at call time, not at construction.
                Return Globalization.CultureInfo.CurrentCulture.DisplayName
            End Get
        End Property

        Public ReadOnly Property TimeZoneName() As String
            Get
                ' StandardName is returned even while daylight saving time is in effect.
                Return TimeZone.CurrentTimeZone.StandardName
            End Get
        End Property

        Public ReadOnly Property LocaleName() As String
            Get
                ' Follows the current region at call time, not at construction.
                Return Globalization.RegionInfo.CurrentRegion.DisplayName
            End Get
        End Property

        Public ReadOnly Property ResolusionSize() As String
            Get
                ' Uses an upper-case X, unlike the lower-case x in CheckResolution messages.
                Return Screen.PrimaryScreen.Bounds.Width & "X" & Screen.PrimaryScreen.Bounds.Height
            End Get
        End Property
#End Region

#Region " Operating System Property "
        Private _ComputerName, _DomainName, _AvailablePhysicalMemory, _AvailableFreeVirtualMemory, _OSName, _OSProductName, _OSVersion, _PatitionInfo, _ServicePack, _TotalVirtualMemory, _WindowsDir As String

        Public ReadOnly Property ComputerName() As String
            Get
                Return _ComputerName
            End Get
        End Property
        Public ReadOnly Property DomainName() As String
            Get
                Return _DomainName
            End Get
        End Property
        Public ReadOnly Property AvailablePhysicalMemory() As String
            Get
                ' Kilobytes to MB, rounded up: 1,500 KB gives 2. Val yields 0 for text that does
                ' not start with a number.
                Return Math.Ceiling(Val(_AvailablePhysicalMemory) / 1024)

            End Get
        End Property
        Public ReadOnly Property AvailbleVirtualMemory() As String
            Get
                Return Math.Ceiling(Val(_AvailableFreeVirtualMemory) / 1024)

            End Get
        End Property
        Public ReadOnly Property OsName() As String
            Get
                Return _OSName

            End Get
        End Property

        Public ReadOnly Property OsProductName() As String
            Get

                Return _OSName

            End Get
        End Property

        Public ReadOnly Property OSVersion() As String
            Get

                Return _OSVersion

            End Get
        End Property
        Public ReadOnly Property PatitionInfo() As String
            Get

                Return _PatitionInfo

            End Get
        End Property
        Public ReadOnly Property ServicePack() As String
            Get
                If _ServicePack Is Nothing Then Return String.Empty

                Return _ServicePack

            End Get
        End Property
        Public ReadOnly Property TotalVirtualMemory() As Integer
            Get

                ' Unlike the other sizes this rounds down: 4,195,000 KB is 4096.7 MB and gives
                ' 4096.
                Return Math.Floor(CDbl(_TotalVirtualMemory) / 1024)


            End Get
        End Property

        ''' <summary>
        ''' Get default windows directory
        ''' </summary>
        ''' <returns>return a directory path value (String)</returns>
        ''' <remarks>
        ''' Windows XP or Above : C:\Windows\
        ''' Windows Vista or Above : C:\Windows
        ''' </remarks>
        Public ReadOnly Property WindowsDirectory() As String
            Get
                Return _WindowsDir
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Returns a value representing free disk space in MB
        ''' </summary>
        Public ReadOnly Property TotalFreeDiskSpace() As String
            Get
                Return _TotalFreeDiskSpace
            End Get
        End Property
        Public ReadOnly Property TotalDiskSpace() As String
            Get
                Return _TotalDiskSpace
            End Get
        End Property

#Region "Load Description"


        ''' <summary>
        ''' Load processor information
        ''' </summary>
        ''' <remarks> Load the processor family name and name </remarks>
        Private Sub LoadWin32_Processor()
            objProc = New ManagementObjectSearcher("SELECT * FROM Win32_Processor")

            ' Only the first processor row is read; with none, the name is empty. The loop
            ' variable is the shared objMgmt field.
            For Each objMgmt In objProc.Get()
                _ProcName = LTrim(CStr(objMgmt("Name")))
                _ProcFamilyName = CStr(objMgmt("Caption"))
                Exit Sub
            Next objMgmt
            _ProcName = String.Empty
        End Sub


        ''' <summary>
        ''' Load Basic Input Output System Information
        ''' </summary>
        ''' <remarks>Load the BIOS Version</remarks>
        Private Sub LoadWin32_BIOS()
            Dim tmparray() As String

            objBIOS = New ManagementObjectSearcher("SELECT * FROM Win32_BIOS")

            ' Takes the first entry of the first BIOSVersion array found. It is appended after a
            ' space, so the name starts with a space.
            For Each objMgmt In objBIOS.Get()
                tmparray = objMgmt("BIOSVersion")

                If tmparray IsNot Nothing Then
                    For Each info As String In tmparray
                        _BIOSName = _BIOSName & " " & info
                        Exit Sub
                    Next
                End If

            Next objMgmt
            ' Reached only when no BIOS row carries a version array.
            _BIOSName = String.Empty
        End Sub

        ''' <summary>
        ''' Load Computer System Information
        ''' </summary>
        ''' <remarks>
        '''  Load Computer System Information  - 
        ''' </remarks>
        Private Sub LoadComputerSystem()

            objCS = New ManagementObjectSearcher("SELECT * FROM Win32_ComputerSystem")
            For Each objMgmt In objCS.Get()
                ' These ToString calls throw if WMI returns null for the property; only Username
                ' is checked first.
                _Manufacturer = objMgmt("manufacturer").ToString
                _Model = objMgmt("model").ToString
                _SystemType = objMgmt("systemtype").ToString

                ' totalphysicalmemory is in bytes, and the two divisions give MB rounded up:
                ' 8,589,934,592 bytes gives 8192. The value is stored as text and converted back
                ' with CInt.
                _TotalPhysicalMemory = Math.Ceiling(CDec(objMgmt("totalphysicalmemory").ToString()) / 1024 / 1024)

                ' A null Username is stored as "Unknown", which also stops the LogOnUser guard
                ' from reloading again.
                If objMgmt("Username") Is Nothing Then
                    _LogOnUser = "Unknown"
                Else
                    _LogOnUser = objMgmt("Username").ToString
                End If

                _DomainName = objMgmt("Domain").ToString
            Next objMgmt
        End Sub

        ''' <summary>
        ''' Load Windows Operating System (32-Bit, 64-bit) Information 
        ''' </summary>
        ''' <remarks>(Name, Version and Service Pack number </remarks>
        Private Sub LoadOperatingSystem()
            Dim tempArray() As String

            objOS = New ManagementObjectSearcher("SELECT * FROM Win32_OperatingSystem")
            For Each objMgmt In objOS.Get()
                ' Name has the form caption|Windows directory|boot partition device. A value with
                ' fewer than three parts throws IndexOutOfRangeException.
                tempArray = Split(objMgmt("name").ToString, "|")
                _OSName = tempArray(0)
                _PatitionInfo = tempArray(2)

                _OSVersion = objMgmt("version").ToString


                ' A missing service pack becomes a sentence instead of null, so ServicePack
                ' returns this text rather than an empty string.
                If objMgmt("CSDVersion") Is Nothing Then
                    _ServicePack = "No Service Pack installed"
                Else
                    _ServicePack = objMgmt("CSDVersion").ToString

                End If

                _ComputerName = objMgmt("csname").ToString
                _WindowsDir = objMgmt("windowsdirectory").ToString
                ' FreePhysicalMemory, TotalVirtualMemorySize and FreeVirtualMemory are in
                ' kilobytes; the properties convert them to MB.
                _AvailablePhysicalMemory = objMgmt("FreePhysicalMemory").ToString
                _TotalVirtualMemory = objMgmt("TotalVirtualMemorySize").ToString
                _AvailableFreeVirtualMemory = objMgmt("FreeVirtualMemory").ToString

            Next objMgmt
        End Sub

        ''' <summary>
        ''' Load System Local Disk Information
        ''' </summary>
        ''' <remarks>(Total Size and Free Space)
        ''' </remarks>
        Private Sub LoadSystemLocalDisk()
            ' DriveType=3 selects local fixed disks only, so removable, network and optical drives
            ' are excluded.
            Dim osQuery As New ObjectQuery("select FreeSpace,Size from Win32_LogicalDisk where DriveType=3")
            ' A local declaration, so this loop leaves the shared objMgmt field untouched.
            Dim objMgmt As ManagementObject
            Dim systemNodes As ManagementObjectCollection
            Dim systemData As ManagementObjectSearcher = New ManagementObjectSearcher(osQuery)
            systemNodes = systemData.Get()

            For Each objMgmt In systemNodes
                ' Bytes to MB, rounded up: 1,610,612,737 bytes gives 1537, because any partial
                ' megabyte counts as a whole one. Each disk is added to the totals.
                _TotalFreeDiskSpace = Val(_TotalFreeDiskSpace) + Math.Ceiling(CDbl(objMgmt("FreeSpace").ToString()) / 1024 / 1024)
                _TotalDiskSpace = Val(_TotalDiskSpace) + Math.Ceiling(CDbl(objMgmt("Size").ToString()) / 1024 / 1024)
            Next objMgmt
        End Sub

#End Region

#Region "Diagnostic Function"
        Private _TotalFreeDiskSpace, _TotalDiskSpace As String

        ''' <summary>
        ''' check internet connection status
        ''' </summary>
        ''' <param name="TargetSiteURL"> Will check the connection resource of target URL site </param>
        ''' <returns>String connection status massage</returns>
        Public Function CheckInternetConnection(ByVal TargetSiteURL As String) As String
            Try
                Dim Req As Net.WebRequest
                ' New Uri throws on null or malformed text, and that error is reported the same
                ' way as a network failure.
                Req = Net.WebRequest.Create(New Uri(TargetSiteURL))
                Req.GetResponse().Close()
                ' The trailing hyphen is part of the returned text.
                Return "Internet Connection has been found-"
            Catch ex As Exception
                ' Every failure becomes a WebException with ConnectFailure, including HTTP error
                ' statuses raised by GetResponse. Only the original message text is kept, not the
                ' exception or its status.
                Throw New Net.WebException(ex.Message & vbCrLf & "Please contact your local support team.", Net.WebExceptionStatus.ConnectFailure)
            End Try
        End Function

        ''' <summary>
        ''' Check Screen Resolution
        ''' </summary>
        ''' <returns>String Resolution Status</returns>
        ''' <remarks>Must be high resolution aware of the system</remarks>
        Public Function CheckResolution(ByVal Width As Integer, ByVal Height As Integer) As String
            'this code only work with high resolution aware operating system. 
            If Screen.PrimaryScreen.Bounds.Width < Width Or Screen.PrimaryScreen.Bounds.Height < Height Then
                ' Reached when either dimension is below the minimum: 1366 x 768 against 1280 x
                ' 1024 fails on height alone.
                Throw New Exception(Screen.PrimaryScreen.Bounds.Width & " x " & Screen.PrimaryScreen.Bounds.Height & " display detected, O.T.I.I.S requires at least " & Width & " x " & Height & " resolution")
            Else
                Return Screen.PrimaryScreen.Bounds.Width & "x" & Screen.PrimaryScreen.Bounds.Height & " display detected"
            End If
        End Function

        ''' <summary>
        ''' Check Physical Memory 
        ''' </summary>
        ''' <param name="RequiredMB">RequiredMB Decimal Value in unit of MB </param>
        ''' <returns>String memory status and total detected memory</returns>
        ''' <remarks>Memory specificy in unit of MB</remarks>
        Public Function CheckMemory(ByVal RequiredMB As Decimal) As String
            ' Meeting the requirement exactly passes. TotalPhysicalMemory is already a rounded-up
            ' whole number, so 8192 MB satisfies RequiredMB 8192.
            If Math.Ceiling(CDec(TotalPhysicalMemory)) < RequiredMB Then
                Throw New Exception(Math.Ceiling(CDec(TotalPhysicalMemory)) & "MB total memory (OTIIS requires at least " & RequiredMB & "MB physical memory)")
            Else
                Return Math.Ceiling(CDec(TotalPhysicalMemory)) & "MB total memory (Requires " & RequiredMB & "MB)"
            End If
        End Function

        ''' <summary>
        ''' Check Free disk Space 
        ''' </summary>
        ''' <param name="RequiredSpace">RequiredSpace in unit of MB</param>
        ''' <returns>String Avaible and Required disk handling.</returns>
        ''' <remarks>Double Minimum Check only</remarks>
        Public Function CheckFreeDiskSpace(ByVal RequiredSpace As Decimal) As String
            ' Equal space passes. Failure throws a plain Exception whose message is meant for
            ' display.
            If CDec(TotalFreeDiskSpace) < RequiredSpace Then
                Throw New Exception(TotalFreeDiskSpace & " MB available disk space, OTIIS requires at least " & RequiredSpace & "MB free disk space.")
            Else
                Return TotalFreeDiskSpace & " MB available disk space (Requires " & RequiredSpace & "MB free disk space.)"
            End If
        End Function
#End Region

    End Class

End Namespace
