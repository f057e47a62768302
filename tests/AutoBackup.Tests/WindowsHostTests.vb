Imports System.ComponentModel
Imports BackupLib.AutoBackup.Core.AppConstants
Imports BackupLib.AutoBackup.Registration
Imports BackupLib.AutoBackup.Scheduler
Imports BackupLib.AutoBackup.Scheduler.ServiceManager
Imports Microsoft.Win32
Imports ServerCodeBase

Public Class WindowsHostTests

    <Fact>
    Public Sub CompInfo_ReportsThisComputerAndTheSameRegistrationKeyEachTime()
        Dim objComputer As CompInfo = CompInfo.LocalComputer
        ' Status must be known; an unjoined computer prints the standalone text instead of a
        ' domain name.
        Assert.NotEqual(CompInfo.JoinStatus.Unknown, objComputer.Status)
        Assert.Contains(If(objComputer.Status = CompInfo.JoinStatus.UnJoined, "(local) is a standalone computer", objComputer.DomainName), objComputer.ToString())
        ' Another computer cannot be asked: the error code becomes a Win32Exception.
        Assert.Throws(Of Win32Exception)(Function() New CompInfo("no-such-computer"))

        Dim strKey As String = objComputer.GetRegisterationInfo()
        ' The registration text is 16 hex digits followed by a MAC address written as six
        ' colon-separated hex pairs, 33 characters in all.
        Assert.Matches("^[0-9A-F]{16}([0-9A-F]{2}:){5}[0-9A-F]{2}$", strKey)
        Assert.Equal(objComputer.ProcessorID & objComputer.MacAddress, objComputer.RegistrationKey)
        ' A second LocalComputer gives the same text, so the key is stable between reads.
        Assert.Equal(strKey, CompInfo.LocalComputer.GetRegisterationInfo())
        ' MD5 renders its 128-bit digest as 32 upper-case hex digits and gives the same digest for
        ' the same input.
        Assert.Matches("^[0-9A-F]{32}$", objComputer.MD5(strKey))
        Assert.Equal(objComputer.MD5(strKey), objComputer.MD5(objComputer.GetRegisterationInfo()))
    End Sub

    <Fact>
    Public Sub BritevanSecurity_ReadsTheProcessorIdAndTheFirstDrivesSerial()
        Dim objSecurity As New clsBritevanSecurity()
        Dim strCPUId As String = objSecurity.GetCPUId()
        Assert.NotEqual("", strCPUId)
        ' The processor id is the opening part of the registration text.
        Assert.StartsWith(strCPUId, CompInfo.LocalComputer.GetRegisterationInfo())
        ' The drive serial is eight upper-case hex digits and reads the same from a second
        ' instance.
        Assert.Matches("^[0-9A-F]{8}$", objSecurity.GetHDSerial())
        Assert.Equal(objSecurity.GetHDSerial(), New clsBritevanSecurity().GetHDSerial())
    End Sub

    <Fact>
    Public Sub ServiceManager_InstallsStartsStopsAndUninstallsAService()
        ' Eight hex digits from a new GUID keep each run's service name apart from any left by an
        ' earlier run.
        Dim strName As String = "AutoBackupTest" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim strExePath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AutoBackup.Tests.dll")
        Dim objManager As New ServiceManager()
        Assert.Equal(Synapse_TriStateEnum.No, objManager.IsServiceInstalled(strName))
        Try
            Assert.True(objManager.Install(strName, "Auto Backup Test", "Installed by the tests", strExePath, "", SM_ServiceStartModeEnum.Manual))
            Assert.Equal(Synapse_TriStateEnum.Yes, objManager.IsServiceInstalled(strName))
            Using objKey As RegistryKey = Registry.LocalMachine.OpenSubKey("System\CurrentControlSet\Services\" & strName)
                Assert.Equal("Auto Backup Test", objKey.GetValue("DisplayName"))
                ' ImagePath holds the path in double quotes, so a path with spaces stays one
                ' command.
                Assert.Equal("""" & strExePath & """", objKey.GetValue("ImagePath"))
                ' Start holds the start mode's enum value as an integer.
                Assert.Equal(CInt(SM_ServiceStartModeEnum.Manual), objKey.GetValue("Start"))
            End Using

            Assert.Equal(SM_ServiceStatusEnum.Stopped, objManager.GetServiceStatus(strName))
            Assert.Equal(SM_StartStopServiceEnum.Started, objManager.StartService(strName))
            Assert.Equal(SM_ServiceStatusEnum.Running, objManager.GetServiceStatus(strName))
            ' A second start on a running service reports AlreadyRunning instead of starting
            ' again.
            Assert.Equal(SM_StartStopServiceEnum.AlreadyRunning, objManager.StartService(strName))
            Assert.Equal(SM_StartStopServiceEnum.Stopped, objManager.StopService(strName))
            ' A stopped service gets no stop request; without waiting, a start is only requested.
            Assert.Equal(SM_StartStopServiceEnum.Stopped, objManager.StopService(strName))
            ' Passing False skips waiting, so start and stop each return RequestSend.
            Assert.Equal(SM_StartStopServiceEnum.RequestSend, objManager.StartService(strName, False))
            Assert.Equal(SM_StartStopServiceEnum.RequestSend, objManager.StopService(strName, False))
            ' A paused service is resumed, not started again.
            Using objKey As RegistryKey = Registry.LocalMachine.OpenSubKey("System\CurrentControlSet\Services\" & strName, True)
                ' The Paused state is written straight into the service's CurrentState value, and
                ' the next start must report Started.
                objKey.SetValue("CurrentState", CInt(SM_ServiceStatusEnum.Paused))
            End Using
            Assert.Equal(SM_StartStopServiceEnum.Started, objManager.StartService(strName))
            ' LastException stays Nothing through all these successful calls.
            Assert.Null(objManager.LastException)

            Assert.True(objManager.Uninstall(strName))
            Assert.Equal(Synapse_TriStateEnum.No, objManager.IsServiceInstalled(strName))
        Finally
            ' If an assertion fails midway, this removes the service so no test service stays
            ' registered.
            If objManager.IsServiceInstalled(strName) = Synapse_TriStateEnum.Yes Then objManager.Uninstall(strName)
        End Try
    End Sub

    <Fact>
    Public Sub ServiceManager_RecordsWhatFailsForAnUnknownServiceOrStartMode()
        Dim strName As String = "AutoBackupTestMissing"
        Dim objManager As New ServiceManager()
        ' The service was never installed, so the status query fails, reports Failed and keeps the
        ' InvalidOperationException.
        Assert.Equal(SM_ServiceStatusEnum.Failed, objManager.GetServiceStatus(strName))
        Assert.IsType(Of InvalidOperationException)(objManager.LastException)
        ' A status query that fails sends no start and leaves its cause in LastException.
        Assert.Equal(SM_StartStopServiceEnum.Unspecified, objManager.StartService(strName))
        Assert.IsType(Of InvalidOperationException)(objManager.LastException)
        ' Uninstall both throws and records its error: the thrown exception is the same object as
        ' LastException.
        Assert.Same(Assert.ThrowsAny(Of Exception)(Function() objManager.Uninstall(strName)), objManager.LastException)

        ' An Unspecified start mode is refused with an ArgumentException, thrown and recorded,
        ' before anything is registered.
        Dim ex As ArgumentException = Assert.Throws(Of ArgumentException)(Function() objManager.Install(strName, "Missing", "", "/bin/true", "", SM_ServiceStartModeEnum.Unspecified))
        Assert.Same(ex, objManager.LastException)
        Assert.Equal(Synapse_TriStateEnum.No, objManager.IsServiceInstalled(strName))
        ' The successful check clears LastException, so it holds only the latest call's failure.
        Assert.Null(objManager.LastException)
    End Sub

End Class
