Imports System.Diagnostics
Imports System.IO.Compression
Imports BackupLib.AutoBackup.Core

''' <summary>
''' BackupSync.exe TASK run as a scheduler runs it, from this folder and on the configuration beside
''' it, which the subscription check refuses; the backup runs begin behind that check, running the
''' form's __StartBackupProcess in this process on tasks the test wrote. The FTP server and the Drive
''' stand-in are those that scripts/test.sh starts.
''' </summary>
Public Class BackupSyncTests

    Private Const FLAGS As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
    Private ReadOnly BinFolder As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>
    ''' Runs the program and returns the lines of its log, the only one in Log.
    ''' </summary>
    Private Function RunSync(ParamArray Args As String()) As String()
        Dim strLogFolder As String = Path.Combine(BinFolder, "Log")
        If Directory.Exists(strLogFolder) Then Directory.Delete(strLogFolder, True)
        Dim objStart As New ProcessStartInfo("mono", """" & Path.Combine(BinFolder, "BackupSync.exe") & """ " & String.Join(" ", Args)) With {.UseShellExecute = False}
        Using objProcess As Process = Process.Start(objStart)
            Try
                Assert.True(objProcess.WaitForExit(120000))
            Finally
                If Not objProcess.HasExited Then objProcess.Kill()
            End Try
        End Using
        Return File.ReadAllLines(Assert.Single(Directory.GetFiles(strLogFolder, "*.txt")))
    End Function

    ''' <summary>
    ''' Runs __StartBackupProcess for the task on the saved configuration, as the form's Load does
    ''' after the subscription check, and returns the lines of its log; a failure is logged last, as
    ''' Load's Catch logs it.
    ''' </summary>
    Private Function RunBackup(strTaskName As String) As String()
        UseClientConfiguration()
        Dim strLog As String = Path.Combine(NewTempFolder(), "log.txt")
        Using frm As New BackupSync.BackupSyncProcess(), objStream As New StreamWriter(strLog)
            Dim tpForm As Type = frm.GetType()
            tpForm.GetField("__objConfig", FLAGS).SetValue(frm, New AppConfiguration())
            tpForm.GetField("__strTaskName", FLAGS).SetValue(frm, strTaskName)
            tpForm.GetField("__LogFileName", FLAGS).SetValue(frm, strLog)
            tpForm.GetField("__objStream", FLAGS).SetValue(frm, objStream)
            Try
                tpForm.GetMethod("__StartBackupProcess", FLAGS).Invoke(frm, Nothing)
            Catch ex As Reflection.TargetInvocationException
                frm.AppendLog(ex.InnerException.Message, False)
            End Try
        End Using
        ' The tray balloon the minimised form shows (its Resize) has no message loop here to close it.
        For Each frmOpen As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().ToList()
            frmOpen.Dispose()
        Next
        Return File.ReadAllLines(strLog)
    End Function

    ''' <summary>
    ''' A configuration with one task, Nightly, backing up a new folder
    ''' Docs (two files, one of them in a subfolder of a subfolder) to the given type.
    ''' </summary>
    Private Function ConfigWithTask(strBackupType As String) As AppConfiguration
        Dim strSource As String = Path.Combine(NewTempFolder(), "Docs")
        Directory.CreateDirectory(Path.Combine(strSource, "sub", "deeper"))
        File.WriteAllText(Path.Combine(strSource, "a.txt"), "alpha")
        File.WriteAllText(Path.Combine(strSource, "sub", "deeper", "c.txt"), "gamma")
        Dim objConfig As AppConfiguration = DefaultConfig()
        Dim drTask As DataRow = objConfig.Configuration.Tables("TaskDetails").Rows(0)
        drTask("TaskName") = "Nightly"
        drTask("BackupType") = strBackupType
        drTask("SourcePath") = strSource
        Return objConfig
    End Function

    Private Sub AssertBackupZip(strZip As String)
        Using objZip As ZipArchive = ZipFile.OpenRead(strZip)
            Assert.Equal({"a.txt", "sub/deeper/c.txt"}, objZip.Entries.Select(Function(e) e.FullName.Replace("\", "/")).OrderBy(Function(s) s))
            Using objReader As New StreamReader(objZip.GetEntry("sub/deeper/c.txt").Open())
                Assert.Equal("gamma", objReader.ReadToEnd())
            End Using
        End Using
        ' The copy made for the zip is gone, and so is the zip in tmp.
        Dim strName As String = Path.GetFileNameWithoutExtension(strZip)
        Assert.False(Directory.Exists(Path.Combine(BinFolder, "tmp", strName)))
        Assert.False(File.Exists(Path.Combine(BinFolder, "tmp", strName & ".zip")))
    End Sub

    <Fact>
    Public Sub Start_WithoutSubscription_LogsThatItExpired()
        DefaultConfig()
        Assert.Equal({"Auto Backup started", "Your subscription for Auto Backup has expired."}, RunSync("Nightly"))
    End Sub

    <Fact>
    Public Sub LocalNetwork_ZipWithEveryFileLandsInToLocation()
        Dim strDestination As String = NewTempFolder()
        Dim objConfig As AppConfiguration = ConfigWithTask("Local Network")
        objConfig.Configuration.Tables("LocalSettings").Rows(0)("ToLocation") = strDestination
        objConfig.SaveConfiguration()

        Dim strLog As String() = RunBackup("Nightly")
        Assert.Equal("Backup Type : Local Network", strLog(1))
        Dim strZip As String = Assert.Single(Directory.GetFiles(strDestination))
        Assert.Matches("^Docs_\d{17}\.zip$", Path.GetFileName(strZip))
        Assert.Equal(strDestination & "\" & Path.GetFileName(strZip), strLog.Last())
        AssertBackupZip(strZip)

        ' A file that cannot be copied stops the backup and is named in the log.
        Dim strLink As String = Path.Combine(objConfig.Configuration.Tables("TaskDetails").Rows(0)("SourcePath"), "gone.txt")
        Process.Start("ln", "-s missing-target """ & strLink & """").WaitForExit()
        Assert.Equal("Unable to copy " & strLink, RunBackup("Nightly").Last())
        Assert.Single(Directory.GetFiles(strDestination))
    End Sub

    <Fact>
    Public Sub FTPServer_ZipLandsInTheRemoteFolder()
        Dim strRemoteFolder As String = "backups-" & Guid.NewGuid().ToString("N")
        Directory.CreateDirectory(Path.Combine(Environment.GetEnvironmentVariable("AUTOBACKUP_FTP_ROOT"), strRemoteFolder))
        Dim objConfig As AppConfiguration = ConfigWithTask("FTP Server")
        Dim drFTP As DataRow = objConfig.Configuration.Tables("FTPSettings").Rows(0)
        drFTP("FTPIP") = "127.0.0.1"
        drFTP("Port") = "2121"
        drFTP("UserName") = "backup"
        drFTP("Password") = "backup"
        drFTP("RemoteFolder") = strRemoteFolder
        objConfig.SaveConfiguration()

        Assert.Equal("Backup Type : FTP Server", RunBackup("Nightly").Last())
        AssertBackupZip(Assert.Single(Directory.GetFiles(Path.Combine(Environment.GetEnvironmentVariable("AUTOBACKUP_FTP_ROOT"), strRemoteFolder))))

        ' A refused login is logged.
        drFTP("Password") = "wrong"
        objConfig.SaveConfiguration()
        Assert.StartsWith("The remote server returned an error: (530)", RunBackup("Nightly")(2))
    End Sub

    <Fact>
    Public Sub GoogleDrive_ZipLandsInTheFolderWhichIsCreatedOnceThenFound()
        Dim strFolderName As String = "Backups " & Guid.NewGuid().ToString("N")
        Dim objConfig As AppConfiguration = ConfigWithTask("Google Drive")
        Dim drDrive As DataRow = objConfig.Configuration.Tables("GoogleDriveSettings").Rows(0)
        drDrive("ClientID") = "client-id"
        drDrive("ClientSecret") = "client-secret"
        drDrive("FolderName") = strFolderName
        objConfig.SaveConfiguration()

        Assert.Equal("Backup Type : Google Drive", RunBackup("Nightly").Last())
        Assert.Equal("Backup Type : Google Drive", RunBackup("Nightly").Last())
        Dim strStore As String = Environment.GetEnvironmentVariable("AUTOBACKUP_DRIVE_STORE")
        Assert.Single(Directory.GetDirectories(strStore, strFolderName))
        Dim strZips As String() = Directory.GetFiles(Path.Combine(strStore, strFolderName))
        Assert.Equal(2, strZips.Length)
        AssertBackupZip(strZips(0))
    End Sub

    <Fact>
    Public Sub AmazonS3_LogsTheLicenceRefusal()
        Dim objConfig As AppConfiguration = ConfigWithTask("Amazon S3")
        Dim drS3 As DataRow = objConfig.Configuration.Tables("AWSSettings").Rows(0)
        drS3("KeyID") = "key-id"
        drS3("AWSSecret") = "secret"
        drS3("BucketName") = "backups"
        objConfig.SaveConfiguration()

        Assert.Equal({"Backup Type : Amazon S3", "Could not find valid license"}, RunBackup("Nightly").Skip(1))
    End Sub

    <Fact>
    Public Sub MissingTaskOrSettings_AreLogged()
        Dim objConfig As AppConfiguration = ConfigWithTask("Local Network")
        objConfig.SaveConfiguration()
        Assert.Equal("Task Name should not be blank", RunBackup(" ").Last())
        Assert.Equal("Not a valid Task. Please verify Task Name", RunBackup("Weekly").Last())
        Assert.Equal("Destination path is not mentioned for Local Network Backup in application settings", RunBackup("Nightly").Last())

        objConfig.Configuration.Tables("TaskDetails").Rows(0)("BackupType") = "Google Drive"
        objConfig.Configuration.Tables("GoogleDriveSettings").Rows(0)("ClientSecret") = "client-secret"
        objConfig.SaveConfiguration()
        Assert.Equal("Either ClientID or Secret is missing for Google Drive in application settings", RunBackup("Nightly").Last())
    End Sub

End Class
