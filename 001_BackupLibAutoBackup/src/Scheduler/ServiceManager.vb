' Controls one named Windows service at a time: it checks whether the service is registered, reads
' its status, starts or resumes it, stops it, and installs or removes it through the installer
' classes. Each status read goes through GetServiceStatus, which replaces the shared controller.
' StartService and StopService first classify the state with __GetStatusBeforeOrAfterStart and
' send the request on that controller. They can then wait and classify again with RequestSent
' True. Every public method clears LastException first and stores any caught exception there; the
' two queries return an error value, while the other four rethrow.
Imports System.ServiceProcess
Imports BackupLib.AutoBackup.Core

Namespace Scheduler
    <System.ComponentModel.RunInstaller(True)>
    Public Class ServiceManager

        ''' <summary>
        ''' Informs status of network service
        ''' </summary>
        Public Enum SM_ServiceStatusEnum
            ''' <summary>
            ''' Values 1 to 7 match ServiceControllerStatus, so GetServiceStatus can assign the
            ''' controller status directly. Failed has no counterpart and is set only when the query
            ''' throws.
            ''' </summary>
            Unspecified = -1
            Stopped = 1
            StartPending = 2
            StopPending = 3
            Running = 4
            ContinuePending = 5
            PausePending = 6
            Paused = 7
            Failed = 8
        End Enum

        ''' <summary>
        ''' Used for getting text from the status
        ''' </summary>
        Public Enum SM_StartStopServiceEnum
            ''' <summary>
            ''' These values are never cast from a controller status; they are chosen case by case
            ''' in __GetStatusBeforeOrAfterStart and the start and stop methods. RequestSend means a
            ''' request went out without waiting.
            ''' </summary>
            Unspecified = -1
            Started = 1
            StartPending = 2
            StopPending = 3
            AlreadyRunning = 4
            PausePending = 6
            Paused = 7
            Stopped = 8
            RequestSend = 9
            Failed = 10
        End Enum

        ''' <summary>
        ''' Values 2 to 4 match ServiceStartMode Automatic, Manual and Disabled, which lets Install
        ''' assign StartMode straight to StartType.
        ''' </summary>
        Public Enum SM_ServiceStartModeEnum
            Unspecified = -1
            Automatic = 2
            Manual = 3
            Disabled = 4
        End Enum

        ''' <summary>
        ''' Replaced, and the old one disposed, on every status query. StartService and StopService
        ''' then act on the controller that the query created.
        ''' </summary>
        Private objService As ServiceController
        ''' <summary>
        ''' Each Install or Uninstall call overwrites these installer fields with new objects.
        ''' </summary>
        Private objAssemblyInstaller As Configuration.Install.AssemblyInstaller
        Private objProcessInstaller As ServiceProcessInstaller
        Private objInstaller As ServiceInstaller
        ''' <summary>
        ''' Cleared by __ResetException at the start of each public call, so it only describes the
        ''' most recent call.
        ''' </summary>
        Private __objLastException As Exception
        ''' <summary>
        ''' Provides last occured exception
        ''' </summary>
        Public ReadOnly Property LastException As Exception
            Get
                Return __objLastException
            End Get
        End Property

        ''' <summary>
        ''' Check that service is installed or not
        ''' Need to call start service to start service
        ''' check the documentation
        ''' </summary>
        ''' <returns>Yes if installed, No if not installed, Err on failure</returns>
        Public Function IsServiceInstalled(ByVal ServiceName As String) As AppConstants.Synapse_TriStateEnum

            Dim enmVal As AppConstants.Synapse_TriStateEnum = AppConstants.Synapse_TriStateEnum.Unspecified

            Call __ResetException()

            Try

                ' Registration is judged by the existence of the service key under HKLM, opened
                ' read-only. The name is inserted as given, so "Backup" checks
                ' System\CurrentControlSet\Services\Backup.
                Dim objKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey($"System\CurrentControlSet\Services\{ServiceName}")
                If objKey Is Nothing Then

                    enmVal = AppConstants.Synapse_TriStateEnum.No

                Else

                    ' Only the key's existence matters, so it is closed at once.
                    objKey.Close()
                    enmVal = AppConstants.Synapse_TriStateEnum.Yes

                End If

            Catch ex As Exception

                __objLastException = ex
                ' Err separates a failed registry read, such as missing permission, from a key
                ' that is absent (No).
                enmVal = AppConstants.Synapse_TriStateEnum.Err

            End Try

            Return enmVal

        End Function

        ''' <summary>
        ''' Check the status of the service
        ''' </summary>
        ''' <param name="ServiceName">The service for which the status is require</param>
        Public Function GetServiceStatus(ByVal ServiceName As String) As SM_ServiceStatusEnum

            Dim enmStatus As SM_ServiceStatusEnum = SM_ServiceStatusEnum.Unspecified

            Call __ResetException()

            Try

                ' The previous controller is disposed before the new one replaces it.
                If objService IsNot Nothing Then objService.Dispose()
                objService = New ServiceController(ServiceName)
                ' Matching numbers make this a direct conversion, so Running (4) becomes Running
                ' (4). A name with no matching service throws here and is reported as Failed.
                enmStatus = objService.Status

            Catch ex As Exception

                __objLastException = ex
                enmStatus = SM_ServiceStatusEnum.Failed

            End Try

            Return enmStatus

        End Function


        Public Function StartService(ByVal ServiceName As String, Optional WaitForStatus As Boolean = True, Optional WaitTillMinutes As Integer = 15) As SM_StartStopServiceEnum

            Dim enmStatus As SM_StartStopServiceEnum = SM_StartStopServiceEnum.Unspecified

            Call __ResetException()

            Try

                Dim blnStartNow As Boolean = False
                ' This first read uses RequestSent False. Running maps to AlreadyRunning and no
                ' start is sent. Stopped or Paused sets blnStartNow; a paused service is resumed
                ' rather than started. If the status query fails, the result is Unspecified and
                ' LastException keeps the cause.
                enmStatus = __GetStatusBeforeOrAfterStart(ServiceName, blnStartNow, False)

                If blnStartNow Then

                    If objService Is Nothing Then objService = New ServiceController(ServiceName)

                    If objService.Status = ServiceControllerStatus.Paused Then objService.Continue() Else objService.Start()

                    If WaitForStatus Then

                        ' A non-positive wait falls back to 15 minutes. If Running is not reached
                        ' in time, WaitForStatus throws, and the exception is stored and rethrown.
                        If WaitTillMinutes <= 0 Then WaitTillMinutes = 15
                        objService.WaitForStatus(ServiceControllerStatus.Running, New TimeSpan(0, WaitTillMinutes, 0))

                        ' In this second reading, Running maps to Started and Paused stays Paused,
                        ' and StartNow is not set again.
                        enmStatus = __GetStatusBeforeOrAfterStart(ServiceName, blnStartNow, True)

                    Else

                        ' Without a wait, the result only says that the request was sent, not that
                        ' the service is running.
                        enmStatus = SM_StartStopServiceEnum.RequestSend

                    End If

                End If

            Catch ex As Exception

                __objLastException = ex
                Throw ex

            End Try

            Return enmStatus

        End Function


        Public Function StopService(ByVal ServiceName As String, Optional WaitForStatus As Boolean = True, Optional WaitTillMinutes As Integer = 15) As SM_StartStopServiceEnum

            Dim enmStatus As SM_StartStopServiceEnum = SM_StartStopServiceEnum.Unspecified

            Call __ResetException()

            Try

                Dim blnStartNow As Boolean = False
                enmStatus = __GetStatusBeforeOrAfterStart(ServiceName, blnStartNow, False)

                ' A stop is sent only when the first reading was Running. For any other state,
                ' that reading is returned unchanged; a stopped service, for example, returns
                ' Stopped and nothing is sent.
                If enmStatus = SM_StartStopServiceEnum.AlreadyRunning Then

                    If objService Is Nothing Then objService = New ServiceController(ServiceName)

                    objService.Stop()

                    If WaitForStatus Then

                        If WaitTillMinutes <= 0 Then WaitTillMinutes = 15
                        objService.WaitForStatus(ServiceControllerStatus.Stopped, New TimeSpan(0, WaitTillMinutes, 0))

                        ' After a successful wait, the re-check finds Stopped and returns Stopped.
                        enmStatus = __GetStatusBeforeOrAfterStart(ServiceName, blnStartNow, True)

                    Else

                        enmStatus = SM_StartStopServiceEnum.RequestSend

                    End If

                End If

            Catch ex As Exception

                __objLastException = ex
                Throw ex

            End Try

            Return enmStatus

        End Function


        Public Function Install(ByVal ServiceName As String, ByVal ServiceFullName As String, ByVal ServiceDescription As String,
                                ByVal ExePath As String, Optional LogPath As String = "", Optional StartMode As SM_ServiceStartModeEnum = SM_ServiceStartModeEnum.Automatic) As Boolean

            Dim blnreturn As Boolean = False

            Call __ResetException()

            Try

                ' Unspecified (-1) is rejected before any installer object is built.
                If StartMode = SM_ServiceStartModeEnum.Unspecified Then Throw New ArgumentException("Invalid value passed at StartMode")

                Dim objListDictionary As Collections.Specialized.ListDictionary = New Collections.Specialized.ListDictionary

                ' The assemblypath switch gives the install context the path of the service
                ' executable to register.
                Dim arrCommand() As String = {$"/assemblypath={ExePath}"}

                Dim objInstallContext As New Configuration.Install.InstallContext(LogPath, arrCommand)

                objProcessInstaller = New ServiceProcessInstaller
                objInstaller = New ServiceInstaller()

                ' The account is set on the parent process installer, so the service runs as
                ' LocalSystem.
                objProcessInstaller.Account = ServiceAccount.LocalSystem

                objInstaller.Context = objInstallContext
                objInstaller.StartType = StartMode
                objInstaller.ServiceName = ServiceName
                objInstaller.DisplayName = ServiceFullName
                objInstaller.Description = ServiceDescription
                ' Linking to the parent is what gives the service installer its account settings.
                objInstaller.Parent = objProcessInstaller

                ' The same state dictionary is carried from Install into Commit. True is returned
                ' only after both steps and a one-second pause.
                objInstaller.Install(objListDictionary)
                objInstaller.Commit(objListDictionary)
                Threading.Thread.Sleep(1000)

                blnreturn = True

            Catch ex As Exception
                __objLastException = ex
                Throw ex
            End Try

            Return blnreturn

        End Function

        Public Function Uninstall(ByVal ServiceName As String, Optional LogPath As String = "") As Boolean

            Dim blnReturn As Boolean = False

            Call __ResetException()

            Try

                Dim objListDictionary As New Collections.Specialized.ListDictionary

                ' Removal needs no command-line arguments; only the service name is used.
                Dim objInstallContext As New Configuration.Install.InstallContext(LogPath, Nothing)

                objInstaller = New ServiceInstaller
                objProcessInstaller = New ServiceProcessInstaller
                objProcessInstaller.Account = ServiceAccount.LocalSystem

                objInstaller.ServiceName = ServiceName
                objInstaller.Context = objInstallContext
                objInstaller.Parent = objProcessInstaller

                ' Nothing is passed as saved state, so removal works from the service name alone,
                ' not from a dictionary kept from Install.
                objInstaller.Uninstall(Nothing)
                blnReturn = True

            Catch ex As Exception

                __objLastException = ex
                Throw ex

            End Try
            Return blnReturn
        End Function

#Region "Private"

        ''' <summary>
        ''' Turns a service status into a start or stop outcome. StartNow is reset to False on each
        ''' call and set True only for Stopped or Paused when RequestSent is False. Statuses with no
        ''' case, such as ContinuePending, PausePending or Failed, return Unspecified. For example,
        ''' a stopped service read before a start gives Stopped with StartNow True; after the start
        ''' and wait, Running with RequestSent True gives Started.
        ''' </summary>
        Private Function __GetStatusBeforeOrAfterStart(ByVal ServiceName As String, ByRef StartNow As Boolean, ByVal RequestSent As Boolean) As SM_StartStopServiceEnum

            Dim enmRtnStatus As SM_StartStopServiceEnum = SM_StartStopServiceEnum.Unspecified

            Try

                Dim enmStatus As SM_ServiceStatusEnum = SM_ServiceStatusEnum.Unspecified
                StartNow = False

                enmStatus = GetServiceStatus(ServiceName)

                Select Case enmStatus

                    Case SM_ServiceStatusEnum.Running
                        If RequestSent Then

                            enmRtnStatus = SM_StartStopServiceEnum.Started

                        Else

                            enmRtnStatus = SM_StartStopServiceEnum.AlreadyRunning

                        End If

                    Case SM_ServiceStatusEnum.StartPending
                        enmRtnStatus = SM_StartStopServiceEnum.StartPending

                    Case SM_ServiceStatusEnum.StopPending
                        enmRtnStatus = SM_StartStopServiceEnum.StopPending

                    ' Unspecified maps to Stopped.
                    Case SM_ServiceStatusEnum.Unspecified
                        enmRtnStatus = SM_StartStopServiceEnum.Stopped

                    Case SM_ServiceStatusEnum.Stopped

                        enmRtnStatus = SM_StartStopServiceEnum.Stopped
                        If RequestSent = False Then StartNow = True

                    ' Read before a request, a paused service returns Unspecified with StartNow
                    ' True. Read after a request, it returns Paused.
                    Case SM_ServiceStatusEnum.Paused

                        If RequestSent Then

                            If enmStatus = SM_ServiceStatusEnum.Paused Then

                                enmRtnStatus = SM_StartStopServiceEnum.Paused

                            Else

                                enmRtnStatus = SM_StartStopServiceEnum.Stopped

                            End If

                        Else

                            StartNow = True


                        End If

                End Select
            Catch ex As Exception
                Throw ex
            End Try

            Return enmRtnStatus

        End Function

        ''' <summary>
        ''' Gives each public call a clean LastException, so an error from an earlier call is not
        ''' reported again.
        ''' </summary>
        Private Sub __ResetException()

            Try

                __objLastException = Nothing

            Catch ex As Exception

            End Try

        End Sub

#End Region

    End Class

End Namespace
