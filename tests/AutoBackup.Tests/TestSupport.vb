Imports BackupLib.AutoBackup.Core

' One test at a time: the tests share the configuration file and the servers.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The encrypted configuration file beside the test host, as AppConfiguration finds it, put back
''' to the shipped default around each test that changes it.
''' </summary>
Public Module TestSupport

    Public ReadOnly ConfigFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Interop.VbPowerPack.dll")
    Private ReadOnly DefaultConfiguration As Byte() = File.ReadAllBytes(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DefaultConfiguration.dat"))

    ''' <summary>
    ''' Restores the default configuration and returns it, read by a new AppConfiguration.
    ''' </summary>
    Public Function DefaultConfig() As AppConfiguration
        File.WriteAllBytes(ConfigFile, DefaultConfiguration)
        Return New AppConfiguration()
    End Function

    ''' <summary>
    ''' Once System.Web is loaded (OnlineRegistration's HttpUtility), Mono's ConfigurationManager
    ''' reads through a web config system that, under this test host, finds the host program's
    ''' .config, not this assembly's (App.config): puts the client one back.
    ''' </summary>
    Public Sub UseClientConfiguration()
        Dim fldSystem As Reflection.FieldInfo = GetType(System.Configuration.ConfigurationManager).GetField("configSystem", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)
        If fldSystem.GetValue(Nothing)?.GetType().Name = "HttpConfigurationSystem" Then
            fldSystem.SetValue(Nothing, Activator.CreateInstance(fldSystem.FieldType.Assembly.GetType("System.Configuration.ClientConfigurationSystem"), True))
        End If
    End Sub

    Public Function NewTempFolder() As String
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "autobackup-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        Return strFolder
    End Function

End Module
