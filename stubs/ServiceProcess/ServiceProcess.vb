' Stand-in for System.ServiceProcess where Windows is missing: the service control manager's records in Mono's registry, with the state each service is in (no program is run).
Imports System.ComponentModel
Imports System.IO
Imports Microsoft.Win32

Namespace Global.System.ServiceProcess

    Public Enum ServiceControllerStatus
        Stopped = 1
        StartPending = 2
        StopPending = 3
        Running = 4
        ContinuePending = 5
        PausePending = 6
        Paused = 7
    End Enum

    Public Enum ServiceStartMode
        Automatic = 2
        Manual = 3
        Disabled = 4
    End Enum

    Public Enum ServiceAccount
        LocalService = 0
        NetworkService = 1
        LocalSystem = 2
    End Enum

    Public Class TimeoutException
        Inherits SystemException

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

    End Class

    ''' <summary>
    ''' The installed services as Windows keeps them, a key each under
    ''' HKLM\System\CurrentControlSet\Services, here in Mono's registry; the state a service is in
    ''' is kept in its CurrentState value.
    ''' </summary>
    Friend Module ServiceDatabase

        Friend Const ServicesKey As String = "System\CurrentControlSet\Services"

        ''' <summary>
        ''' The service's key, or Nothing when no such service is installed.
        ''' </summary>
        Friend Function OpenService(ByVal serviceName As String, ByVal writable As Boolean) As RegistryKey
            CheckName(serviceName)
            Return Registry.LocalMachine.OpenSubKey(ServicesKey & "\" & serviceName, writable)
        End Function

        Friend Sub CheckName(ByVal serviceName As String)
            If String.IsNullOrEmpty(serviceName) OrElse serviceName.Length > 80 OrElse serviceName.IndexOfAny({"/"c, "\"c}) >= 0 Then
                Throw New ArgumentException($"Service name {serviceName} contains invalid characters, is empty, or is too long (max length = 80).")
            End If
        End Sub

        Friend Function GetState(ByVal objKey As RegistryKey) As ServiceControllerStatus
            Return CType(objKey.GetValue("CurrentState", ServiceControllerStatus.Stopped), ServiceControllerStatus)
        End Function

        Friend Sub SetState(ByVal objKey As RegistryKey, ByVal enmState As ServiceControllerStatus)
            objKey.SetValue("CurrentState", CInt(enmState), RegistryValueKind.DWord)
            objKey.Flush()
        End Sub

    End Module

    Public Class ServiceController
        Inherits Component

        Private ReadOnly __strServiceName As String

        Public Sub New(ByVal name As String)
            CheckName(name)
            __strServiceName = name
        End Sub

        ''' <summary>
        ''' This is read from the registry on every access, whereas the .NET ServiceController keeps
        ''' the status it read until Refresh is called.
        ''' </summary>
        Public ReadOnly Property Status As ServiceControllerStatus
            Get
                Using objKey As RegistryKey = __OpenService($"Service {__strServiceName} was not found on computer '.'.", False)
                    Return GetState(objKey)
                End Using
            End Get
        End Property

        ''' <summary>
        ''' Marks the service running. As Windows does, refuses a disabled service, one whose program
        ''' file is missing and one that is not stopped.
        ''' </summary>
        Public Sub Start()
            Using objKey As RegistryKey = __OpenService($"Cannot open {__strServiceName} service on computer '.'.", True)
                Dim strMessage As String = $"Cannot start service {__strServiceName} on computer '.'."
                If CInt(objKey.GetValue("Start", ServiceStartMode.Manual)) = ServiceStartMode.Disabled Then
                    Throw New InvalidOperationException(strMessage, New Win32Exception(1058, "The service cannot be started, either because it is disabled or because it has no enabled devices associated with it"))
                End If
                If Not File.Exists(CStr(objKey.GetValue("ImagePath", "")).Trim(""""c)) Then
                    Throw New InvalidOperationException(strMessage, New Win32Exception(2, "The system cannot find the file specified"))
                End If
                If GetState(objKey) <> ServiceControllerStatus.Stopped Then
                    Throw New InvalidOperationException(strMessage, New Win32Exception(1056, "An instance of the service is already running"))
                End If
                ' Only the recorded state changes here: no program is launched and StartPending is
                ' never passed through, whereas Windows runs the service process and waits for it
                ' to report running.
                SetState(objKey, ServiceControllerStatus.Running)
            End Using
        End Sub

        ''' <summary>
        ''' Marks a paused service running again; as Windows does, refuses one that is not started.
        ''' </summary>
        Public Sub [Continue]()
            Using objKey As RegistryKey = __OpenService($"Cannot open {__strServiceName} service on computer '.'.", True)
                If GetState(objKey) = ServiceControllerStatus.Stopped Then
                    Throw New InvalidOperationException($"Cannot resume {__strServiceName} service on computer '.'.", New Win32Exception(1062, "The service has not been started"))
                End If
                SetState(objKey, ServiceControllerStatus.Running)
            End Using
        End Sub

        Public Sub [Stop]()
            Using objKey As RegistryKey = __OpenService($"Cannot open {__strServiceName} service on computer '.'.", True)
                If GetState(objKey) = ServiceControllerStatus.Stopped Then
                    Throw New InvalidOperationException($"Cannot stop {__strServiceName} service on computer '.'.", New Win32Exception(1062, "The service has not been started"))
                End If
                ' This goes straight to Stopped without telling any program to stop. The .NET Stop
                ' first stops dependent services and Windows passes through StopPending while the
                ' service shuts down.
                SetState(objKey, ServiceControllerStatus.Stopped)
            End Using
        End Sub

        Public Sub WaitForStatus(ByVal desiredStatus As ServiceControllerStatus, ByVal timeout As TimeSpan)
            Dim dtEnd As Date = Date.UtcNow + timeout
            While Status <> desiredStatus
                If Date.UtcNow >= dtEnd Then Throw New TimeoutException("Time out has expired and the operation has not been completed.")
                Threading.Thread.Sleep(250)
            End While
        End Sub

        ''' <summary>
        ''' The service's key; for a service that is not installed, the InvalidOperationException
        ''' Windows gives.
        ''' </summary>
        Private Function __OpenService(ByVal strMessage As String, ByVal blnWritable As Boolean) As RegistryKey
            Dim objKey As RegistryKey = OpenService(__strServiceName, blnWritable)
            If objKey Is Nothing Then Throw New InvalidOperationException(strMessage, New Win32Exception(1060, "The specified service does not exist as an installed service"))
            Return objKey
        End Function

    End Class

    Public Class ServiceProcessInstaller
        Inherits Configuration.Install.Installer

        ''' <summary>
        ''' This defaults to LocalSystem here; the .NET ServiceProcessInstaller defaults to User,
        ''' which asks for an account name and password at install time.
        ''' </summary>
        Public Property Account As ServiceAccount = ServiceAccount.LocalSystem

    End Class

    Public Class ServiceInstaller
        Inherits Configuration.Install.Installer

        Public Property ServiceName As String = ""
        Public Property DisplayName As String = ""
        Public Property Description As String = ""
        Public Property StartType As ServiceStartMode = ServiceStartMode.Manual

        ''' <summary>
        ''' Records the service, stopped, with what Windows keeps for it: display name, description,
        ''' start type, the account of the parent ServiceProcessInstaller and, quoted, the program
        ''' the context's assemblypath parameter names.
        ''' </summary>
        Public Overrides Sub Install(ByVal stateSaver As IDictionary)
            Dim objProcessInstaller As ServiceProcessInstaller = TryCast(Parent, ServiceProcessInstaller)
            If objProcessInstaller Is Nothing Then Throw New InvalidOperationException("Installation failed: the ServiceInstaller has no parent ServiceProcessInstaller.")
            Using objExisting As RegistryKey = OpenService(ServiceName, False)
                If objExisting IsNot Nothing Then Throw New Win32Exception(1073, "The specified service already exists")
            End Using

            Context.LogMessage($"Installing service {ServiceName}...")
            Using objKey As RegistryKey = Registry.LocalMachine.CreateSubKey(ServicesKey & "\" & ServiceName)
                objKey.SetValue("Type", 16, RegistryValueKind.DWord)
                objKey.SetValue("Start", CInt(StartType), RegistryValueKind.DWord)
                objKey.SetValue("ErrorControl", 1, RegistryValueKind.DWord)
                objKey.SetValue("ImagePath", """" & Context.Parameters("assemblypath") & """", RegistryValueKind.ExpandString)
                objKey.SetValue("DisplayName", DisplayName)
                If Description <> "" Then objKey.SetValue("Description", Description)
                objKey.SetValue("ObjectName", If(objProcessInstaller.Account = ServiceAccount.LocalSystem, "LocalSystem", "NT AUTHORITY\" & objProcessInstaller.Account.ToString()))
                SetState(objKey, ServiceControllerStatus.Stopped)
            End Using
            Context.LogMessage($"Service {ServiceName} has been successfully installed.")
        End Sub

        Public Overrides Sub Uninstall(ByVal savedState As IDictionary)
            Using objKey As RegistryKey = OpenService(ServiceName, False)
                If objKey Is Nothing Then Throw New Win32Exception(1060, "The specified service does not exist as an installed service")
            End Using
            Context.LogMessage($"Removing service {ServiceName}...")
            Registry.LocalMachine.DeleteSubKeyTree(ServicesKey & "\" & ServiceName)
            Context.LogMessage($"Service {ServiceName} was successfully removed from the system.")
        End Sub

    End Class

End Namespace
