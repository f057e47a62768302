' Runs one named backup task as a hidden Windows Forms process and then ends the application. On
' load it opens a timestamped log, checks the subscription, and reads the task name from the first
' command-line argument. The task's row in the TaskDetails table gives the source folder and the
' destination type. The source tree is copied folder by folder from Volume Shadow Copy snapshots
' into a working folder under tmp and zipped beside it. The zip then goes to Google Drive, Amazon
' S3, an FTP server or a network path. Errors from every step rise to the load handler, which logs
' them and is the only place the shared log stream is closed.
Imports System.Data
Imports System.IO
Imports Alphaleonis.Win32.Vss

Public Class BackupSyncProcess

    Private __strTaskName As String
    Private __strSourcePath As String
    Private __objConfig As BackupLib.AutoBackup.Core.AppConfiguration
    ''' <summary>
    ''' Full path of the zip built by __PrepareBackup; every destination method reads it, and the
    ''' cleanup in __StartBackupProcess deletes it.
    ''' </summary>
    Private __FileToUpload As String
    ''' <summary>
    ''' Source folder name plus a 17-digit timestamp; it names the working folder and the zip, and
    ''' the local network copy reuses it.
    ''' </summary>
    Private __FileDisplayName As String
    Private __strBackupFolder As String    'Temp Folder which will be automatically deleted

    ''' <summary>
    ''' Matches the callback shape that CopyFileEx accepts as its progress routine; m_oCPR is the
    ''' instance passed to each copy.
    ''' </summary>
    Private Delegate Function CopyProgressRoutine_Delegate(ByVal totalFileSize As Long, ByVal totalBytesTransferred As Long, ByVal streamSize As Long, ByVal streamBytesTransferred As Long, ByVal dwStreamNumber As Integer, ByVal dwCallbackReason As Integer, ByVal hSourceFile As Integer, ByVal hDestinationFile As Integer, ByVal lpData As Integer) As Long
    Private m_oCPR As CopyProgressRoutine_Delegate

    ''' <summary>
    ''' Declare Auto lets the runtime choose the ANSI or Unicode entry point; a return of 0 means
    ''' the copy failed, which __PrepareVSS turns into an exception.
    ''' </summary>
    Private Declare Auto Function CopyFileEx Lib "kernel32.dll" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal lpProgressRoutine As CopyProgressRoutine_Delegate, ByVal lpData As Integer, ByVal lpBool As Integer, ByVal dwCopyFlags As Integer) As Integer

    Private __LogFilePath As String
    Private __LogFileName As String
    ''' <summary>
    ''' Opened in the load handler and written by AppendLog; it is closed and set to Nothing before
    ''' the process ends.
    ''' </summary>
    Private __objStream As StreamWriter

    ''' <summary>
    ''' Acts as the program's entry flow: the form stays hidden, runs the task once, and the End
    ''' statement in Finally terminates the process whether the run succeeded or failed.
    ''' </summary>
    Private Sub frmBackupSync_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.Text = "Auto Backup Process"
            Me.Visible = False
            __LogFilePath = My.Application.Info.DirectoryPath & "\Log"
            If Not Directory.Exists(__LogFilePath) Then
                Directory.CreateDirectory(__LogFilePath)
            End If
            ' Names each run's log with a 14-digit day-month-year-hour-minute-second stamp, so two
            ' runs started within the same second would target the same file.
            __LogFileName = __LogFilePath & "\" & Now.ToString("ddMMyyyyHHmmss") & ".txt"
            ' Creating the StreamWriter also creates the file, which is what lets AppendLog's
            ' File.Exists check pass from here on.
            __objStream = New StreamWriter(__LogFileName)
            AppendLog("Auto Backup started", False)
            __objConfig = New BackupLib.AutoBackup.Core.AppConfiguration()
            If Not __objConfig.IsActiveSubscription Then
                Throw New Exception("Your subscription for Auto Backup has expired.")
            End If
            ' The task name must arrive as the first argument; with no arguments the run only logs
            ' and falls through to Finally.
            If My.Application.CommandLineArgs.Count = 0 Then
                AppendLog("Not a valid task name", False)
                Return
            End If

            ' A failed check here is only logged; execution continues to the task lookup.
            If Not BackupLib.AutoBackup.Core.CommonFunctions.IsValidDataSet(__objConfig.Configuration, False) Then
                AppendLog("Not a valid configuration", False)
            End If
            __strTaskName = My.Application.CommandLineArgs(0)
            __StartBackupProcess()

        Catch ex As Exception
            AppendLog(ex.Message, False)
        Finally
            ' Closing the stream flushes buffered log lines; any AppendLog call after this point
            ' fails and the failure is swallowed there.
            __objStream.Close()
            __objStream.Dispose()
            __objStream = Nothing
            Notifier.Dispose()
            End
        End Try
    End Sub

    ''' <summary>
    ''' Shows a tray balloon with the given text for a 500 ms timeout hint; any failure is reported
    ''' in a message box instead of the log.
    ''' </summary>
    Private Sub __ShowNotification(ByVal strMessage As String)
        Try
            Notifier.Visible = True
            Notifier.BalloonTipTitle = "Auto Backup"
            Notifier.Icon = Icon
            Notifier.BalloonTipIcon = ToolTipIcon.Info
            Notifier.BalloonTipText = strMessage
            Notifier.ShowBalloonTip(500)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub __StartBackupProcess()
        Try
            ' Arguments from the command line are never Nothing, so Trim is safe; a name of only
            ' spaces is rejected here.
            If __strTaskName.Trim.Length = 0 Then
                Throw New Exception("Task Name should not be blank")
            End If

            'Fetch Task Details for Backup
            Dim dvTaskDetails As DataView
            If (BackupLib.AutoBackup.Core.CommonFunctions.IsValidDataTable(__objConfig.Configuration, "TaskDetails")) Then
                ' Filtering a copy's DefaultView leaves the configuration table itself unfiltered.
                dvTaskDetails = __objConfig.Configuration.Tables("TaskDetails").Copy.DefaultView
            Else
                Throw New Exception("Task Details is not valid")
            End If

            ' Doubling single quotes keeps the filter expression valid, e.g. Team's Docs becomes
            ' TaskName='Team''s Docs'. Only the first matching row is used.
            dvTaskDetails.RowFilter = "TaskName='" & __strTaskName.Replace("'", "''") & "'"
            If dvTaskDetails.Count = 0 Then
                Throw New Exception("Not a valid Task. Please verify Task Name")
            End If

            __strSourcePath = dvTaskDetails(0).Item("SourcePath")

            'Create a Copy Files
            AppendLog("Preparing Backup from " & __strSourcePath, False)
            If Not __PrepareBackup() Then
                Throw New Exception("Unable to prepare backup")
            End If

            ' The BackupType text must match one of the four literals exactly; any other value
            ' uploads nothing and raises no error, though the zip is still built and then deleted.
            AppendLog("Backup Type : " & dvTaskDetails(0).Item("BackupType"), False)

            'Upload to selected Cloud provider
            If dvTaskDetails(0).Item("BackupType") = "Google Drive" Then
                __BackupToGoogleDrive()
            ElseIf dvTaskDetails(0).Item("BackupType") = "Amazon S3" Then
                __BackupToAmazonS3()
            ElseIf dvTaskDetails(0).Item("BackupType") = "FTP Server" Then
                __BackupToFTPServer()
            ElseIf dvTaskDetails(0).Item("BackupType") = "Local Network" Then
                __BackupToLocalNetwork()
            End If

        Catch ex As Exception
            Throw ex
        Finally
            Try
                ' Runs even when an earlier step fails, and removes the zip too once it is handed
                ' on. If preparation never set the folder, the Delete call throws, and that
                ' exception is logged and not rethrown.
                Directory.Delete(__strBackupFolder, True)
                If File.Exists(__FileToUpload) Then File.Delete(__FileToUpload)
            Catch ex As Exception
                AppendLog(ex.Message, False)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Reads credentials and the target folder from the first row of GoogleDriveSettings; an empty
    ''' FolderName is passed through unchecked.
    ''' </summary>
    Private Sub __BackupToGoogleDrive()
        Try
            Dim strClientID As String = __objConfig.Configuration.Tables("GoogleDriveSettings").Rows(0).Item("ClientID")
            Dim strClientSecret As String = __objConfig.Configuration.Tables("GoogleDriveSettings").Rows(0).Item("ClientSecret")
            Dim strFolderName As String = __objConfig.Configuration.Tables("GoogleDriveSettings").Rows(0).Item("FolderName")

            'Check values
            If strClientID.Trim = "" OrElse strClientSecret.Trim = "" Then
                Throw New Exception("Either ClientID or Secret is missing for Google Drive in application settings")
            End If

            Dim objDrive As New BackupLib.AutoBackup.GoogleBackup.GoogleDrive(strClientID, strClientSecret) With {.DisplayFileName = __FileDisplayName, .UploadFilePath = __FileToUpload, .FolderName = strFolderName}
            'Upload using leatest drive service
            If Not objDrive.UploadFileToDrive() Then
                Throw New Exception("Failed to upload backup file to Google Drive")
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Needs KeyID, secret and bucket name from the first AWSSettings row; EndPoint is passed as
    ''' is, even when empty.
    ''' </summary>
    Private Sub __BackupToAmazonS3()
        Try
            Dim strKeyID As String = __objConfig.Configuration.Tables("AWSSettings").Rows(0).Item("KeyID")
            Dim strSecret As String = __objConfig.Configuration.Tables("AWSSettings").Rows(0).Item("AWSSecret")
            Dim strBucketName As String = __objConfig.Configuration.Tables("AWSSettings").Rows(0).Item("BucketName")
            Dim strEndPoint As String = __objConfig.Configuration.Tables("AWSSettings").Rows(0).Item("EndPoint")

            'Check values
            If strKeyID.Trim = "" OrElse strSecret.Trim = "" OrElse strBucketName.Trim = "" Then
                Throw New Exception("Either KeyID, Secret or Bucket Name is missing for Amazon S3 in application settings")
            End If

            ' The zip goes into a folder named after the task: TaskName/Docs_ddMMyyyyHHmmssfff.zip.
            Dim objS3 As New BackupLib.AutoBackup.Amazon.AWSS3(strKeyID, strSecret) With {.BucketName = strBucketName, .RequestEndpoint = strEndPoint}
            ' AddFilesToFolder returns an error text, with an empty string meaning success.
            Dim strError As String = objS3.AddFilesToFolder(__FileToUpload, strBucketName, __strTaskName)
            If strError <> "" Then
                Throw New Exception(strError)
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Any missing FTPSettings value or a non-numeric Port raises an exception while the settings
    ''' are read, before any connection is attempted.
    ''' </summary>
    Private Sub __BackupToFTPServer()
        Try
            Dim strFTPUserName As String = ""
            Dim strFTPPassword As String = ""
            Dim strFTPAddress As String = ""
            Dim strFTPRemoteFolder As String = ""
            Dim intFTPPort As Integer

            Try
                strFTPUserName = __objConfig.Configuration.Tables("FTPSettings").Rows(0).Item("UserName")
                strFTPPassword = __objConfig.Configuration.Tables("FTPSettings").Rows(0).Item("Password")
                strFTPAddress = __objConfig.Configuration.Tables("FTPSettings").Rows(0).Item("FTPIP")
                strFTPRemoteFolder = __objConfig.Configuration.Tables("FTPSettings").Rows(0).Item("RemoteFolder")
                intFTPPort = __objConfig.Configuration.Tables("FTPSettings").Rows(0).Item("Port")
            Catch ex As Exception
                Throw ex
            End Try

            Dim objFTP As BackupLib.AutoBackup.FTP.FTP
            Dim blnFtpLogin As Boolean
            'Login to FTP
            Try
                objFTP = New BackupLib.AutoBackup.FTP.FTP(strFTPAddress, strFTPRemoteFolder, strFTPUserName, strFTPPassword, intFTPPort)
                If objFTP.Login Then
                    blnFtpLogin = True
                End If
            Catch ex As Exception
                Try
                    objFTP = New BackupLib.AutoBackup.FTP.FTP(strFTPAddress, strFTPRemoteFolder, strFTPUserName, strFTPPassword, intFTPPort)
                    If objFTP.Login Then
                        blnFtpLogin = True
                    End If
                Catch ex2 As Exception
                    Throw ex2
                End Try
            End Try

            'Do Upload
            If blnFtpLogin Then
                ' The trailing slash makes the remote folder the working directory for UploadFile.
                objFTP.CurrentDirectory = strFTPRemoteFolder & "/"
                Try
                    objFTP.UploadFile(__FileToUpload)
                Catch ex As Exception
                    Throw ex
                Finally
                    ' The connection is closed whether or not the upload throws.
                    objFTP.CloseConnection()
                End Try

            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub __BackupToLocalNetwork()
        Try
            Dim strToLocation As String = __objConfig.Configuration.Tables("LocalSettings").Rows(0).Item("ToLocation")
            'Check values
            If strToLocation.Trim = "" Then
                Throw New Exception("Destination path is not mentioned for Local Network Backup in application settings")
            End If
            ' e.g. a ToLocation of \\server\share gives \\server\share\Docs_ followed by 17 digits
            ' and .zip.
            strToLocation = strToLocation & "\" & __FileDisplayName & ".zip"
            AppendLog(strToLocation, False)
            FileCopy(__FileToUpload, strToLocation)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Builds the working copy and the zip; it either returns True or throws, so the False branch
    ''' in the caller is not reached from here.
    ''' </summary>
    Private Function __PrepareBackup() As Boolean
        Try
            Dim strFolder As String = New DirectoryInfo(__strSourcePath).Name
            __strBackupFolder = My.Application.Info.DirectoryPath & "\tmp"
            ' Milliseconds are included so that runs in the same second still get distinct working
            ' folders and zip names.
            __FileDisplayName = strFolder & "_" & Now.ToString("ddMMyyyyHHmmssfff")
            'Creating Temporary folder if not exists
            If Not Directory.Exists(__strBackupFolder) Then
                Directory.CreateDirectory(__strBackupFolder)
            End If
            ' The working folder sits inside tmp while the zip is written to tmp itself, so
            ' CreateFromDirectory never tries to include its own output.
            __strBackupFolder = __strBackupFolder & "\" & __FileDisplayName

            ' __CreateFolder copies every subfolder's files, and __CreateFiles then copies the
            ' source root's own files, so together they cover the whole tree.
            __CreateFolder(__strSourcePath, __strBackupFolder)
            __CreateFiles(__strSourcePath, __strBackupFolder)
            __FileToUpload = My.Application.Info.DirectoryPath & "\tmp\" & __FileDisplayName & ".zip"

            System.IO.Compression.ZipFile.CreateFromDirectory(__strBackupFolder, __FileToUpload)
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Depth-first walk: each subfolder is created in the copy, its direct files are copied from a
    ''' fresh snapshot, then its own children are handled the same way. CreateDirectory also creates
    ''' the missing backup root on the first call.
    ''' </summary>
    Private Sub __CreateFolder(ByVal sOriginal As String, ByVal sBackup As String)
        Try
            Dim dirInfo As New DirectoryInfo(sOriginal)
            Dim lDirs() As DirectoryInfo = dirInfo.GetDirectories
            For Each dItem In lDirs
                Directory.CreateDirectory(sBackup & "\" & dItem.Name)
                __PrepareVSS(dItem.FullName, sBackup & "\" & dItem.Name)
                __CreateFolder(sOriginal & "\" & dItem.Name, sBackup & "\" & dItem.Name)
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Copies only the files directly in sOriginal, creating the target folder first because a
    ''' source without subfolders never had it created by __CreateFolder.
    ''' </summary>
    Private Sub __CreateFiles(ByVal sOriginal As String, ByVal sBackup As String)
        Try
            If Not Directory.Exists(sBackup) Then
                Directory.CreateDirectory(sBackup)
            End If
            __PrepareVSS(sOriginal, sBackup)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Copies the files directly inside one folder from a shadow copy of its volume, so files held
    ''' open by other programs can still be read. A full snapshot set is created and deleted for
    ''' every call, and so for every folder in the tree.
    ''' </summary>
    Private Sub __PrepareVSS(sSourceFolder As String, sDestFolder As String)
        'Since we use a specific drive for VSS the next code works only if Administrator is running.
        'Check if administrator is Running

        'We need Administrator rights or the easy way give it: Project-Properties-Debug-Start external Program CMD.exe and ignore the UAC
        Dim oSourceDirInfo As New System.IO.DirectoryInfo(sSourceFolder)
        Dim oVss As IVssBackupComponents
        Try
            oVss = VssUtils.LoadImplementation().CreateVssBackupComponents
            ' The calls run in the order the VSS backup sequence requires: initialize, set backup
            ' state, gather writer metadata, start the set, add the volume, prepare, then take the
            ' snapshot.
            oVss.InitializeForBackup(Nothing)
            oVss.SetBackupState(False, True, VssBackupType.Full, False)

            Using async As IVssAsync = oVss.GatherWriterMetadata()
                async.Wait()
            End Using

            Dim oSnapshotSetID As Guid = oVss.StartSnapshotSet()
            Dim DriveLetter As String = oSourceDirInfo.Root.Name ' Get the drive letter from the given source folder
            ' The volume root of the source folder, such as C:\, is what gets snapshotted;
            ' Guid.Empty selects the default provider.
            Dim SnapID As Guid = oVss.AddToSnapshotSet(DriveLetter, Guid.Empty)
            System.Console.WriteLine("VSS Writers Prepare For Backup .")

            Using async As IVssAsync = oVss.PrepareForBackup()
                async.Wait()
            End Using

            System.Console.WriteLine("Do Snapshot Set [this can take some time]")
            Using async As IVssAsync = oVss.DoSnapshotSet()
                async.Wait()
            End Using

            For Each oFI As IO.FileInfo In oSourceDirInfo.GetFiles("*.*")
                Dim sItem As String
                sItem = oFI.FullName
                Dim shadowCopyProperties As VssSnapshotProperties = oVss.GetSnapshotProperties(SnapID)
                ' Replacing the root with the snapshot device path, e.g. C:\Data\a.txt becomes the
                ' device object followed by \Data\a.txt, makes the copy read the frozen image
                ' instead of the live file.
                Dim sSourceFile As String = sItem.Replace(DriveLetter, shadowCopyProperties.SnapshotDeviceObject & "\")
                Dim sDestFile As String = Path.Combine(sDestFolder, Path.GetFileName(sItem))
                ' Flags 0 let CopyFileEx overwrite an existing target file.
                If CopyFileEx(sSourceFile, sDestFile, m_oCPR, 0, 0, 0) = 0 Then Throw New Exception("Unable to copy " & sItem)
            Next oFI
            ' Runs only when every copy succeeds; a failed copy skips it and goes straight to
            ' Dispose.
            oVss.DeleteSnapshotSet(oSnapshotSetID, True)
        Catch ex As Exception
            Throw ex

        Finally
            ' A Dispose failure, including the null reference when the VSS components were never
            ' created, is reported as the administrator-rights message and replaces any exception
            ' already propagating.
            Try
                oVss.Dispose()
            Catch ex As Exception
                Throw New Exception("You must run this applicatin with administrator rights")
            End Try

        End Try
    End Sub

    ''' <summary>
    ''' When the window is minimized, a tray balloon is shown for a 500 ms timeout hint, and
    ''' failures are logged.
    ''' </summary>
    Private Sub BackupSyncProcess_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        Try
            If Me.WindowState = FormWindowState.Minimized Then
                'Show In System Tray
                Notifier.Visible = True
                Notifier.Icon = Me.Icon
                Notifier.BalloonTipTitle = "Auto Backup"
                Notifier.BalloonTipIcon = ToolTipIcon.Info
                Notifier.BalloonTipText = "Auto Backup process has started"
                Notifier.ShowBalloonTip(500)
            End If
        Catch ex As Exception
            AppendLog(ex.Message, False)
        End Try
    End Sub

    ''' <summary>
    ''' Writes to the log only while the file exists, and to the console as well when ShowOnScreen
    ''' is True. Every exception is swallowed, so logging never interrupts a backup.
    ''' </summary>
    Public Sub AppendLog(ByVal strMessage As String, ByVal ShowOnScreen As Boolean)
        Try
            If ShowOnScreen Then
                Console.WriteLine(strMessage)
            End If
            If File.Exists(__LogFileName) Then
                __objStream.WriteLine(strMessage)
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
