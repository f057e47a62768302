' This form edits backup settings for four destinations (a local or network folder, FTP, Amazon S3
' and Google Drive) and a grid of backup tasks, all held in the shared dataset dsConfiguration. On
' load it calls GetConfiguraiton, checks the configuration, registration and subscription, and
' then lays out the grid and fills the controls from the dataset. The side buttons switch pages of
' a tab control whose own tab strip is hidden. Saving runs __IsValid, writes the text fields into
' row 0 of each settings table, rebuilds TaskDetails from the grid, and calls SaveConfiguration.
' The grid is addressed by column names that only __DesignGrid creates, so it must run before any
' code that reads or writes those columns.
Imports BackupLib.AutoBackup
Imports BackupLib.AutoBackup.Core.CommonFunctions

Public Class Configuration
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Any exception raised during loading, including the configuration and subscription failures
    ''' thrown below, is shown in a message box, and then End terminates the whole application.
    ''' </summary>
    Private Sub Configuration_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' These three settings shrink the tab headers to zero width and one pixel of height.
            ' The tab strip cannot be used, so pages change only when the side buttons set
            ' SelectedTab.
            tbOptions.Appearance = TabAppearance.FlatButtons
            tbOptions.ItemSize = New Size(0, 1)
            tbOptions.SizeMode = TabSizeMode.Fixed

            ' GetConfiguraiton runs first. The IsValidConfig check and every later read of
            ' dsConfiguration come after it.
            GetConfiguraiton()

            If Not IsValidConfig() Then Throw New Exception("Error getting application settings")

            ' A zero RegistrationID or a failed registration check hides this form while the
            ' registration dialog is shown modally. If the user cancels, the application ends. If
            ' the dialog is not cancelled, loading goes on without checking the subscription.
            If RegistrationID = 0 OrElse Not IsValidRegistration() Then
                Me.Hide()
                Registration.ShowDialog()
                Me.Show()
                If Registration.IsCanceled Then
                    MsgBox("You must register the software to use it", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Text)
                    Registration.Dispose()
                    End
                End If
            ElseIf Not IsActiveSubscription Then
                ' The subscription is checked only when the registration passed. The exception is
                ' caught below, so the message is shown and the application ends.
                Throw New Exception("Not a active subscription" & vbCrLf & "Kindly renew your subscription")
            End If

            ' The tab order is set first. __DesignGrid must come before __LoadConfiguration,
            ' because loading writes to grid cells by the names TaskName, BackupType and
            ' SourcePath.
            __SetTabIndex()

            __DesignGrid()

            __LoadConfiguration()

            pnlSchedule.Visible = False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Text)
            End
        End Try
    End Sub

    ''' <summary>
    ''' End stops the process at once, so any unsaved edits on the form are lost.
    ''' </summary>
    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Try
            End
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Text)
        End Try
    End Sub

    ''' <summary>
    ''' This handler and the four like it also handle MouseHover, so resting the pointer on a side
    ''' button switches the page just as a click does.
    ''' </summary>
    Private Sub btnLocal_Click(sender As Object, e As EventArgs) Handles btnLocal.Click, btnLocal.MouseHover
        Try
            tbOptions.SelectedTab = tbLocal
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Text)
        End Try
    End Sub

    Private Sub btnFTP_Click(sender As Object, e As EventArgs) Handles btnFTP.Click, btnFTP.MouseHover
        Try
            tbOptions.SelectedTab = tbFTP
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Text)
        End Try
    End Sub

    Private Sub btnAmazonS3_Click(sender As Object, e As EventArgs) Handles btnAmazonS3.Click, btnAmazonS3.MouseHover
        Try
            tbOptions.SelectedTab = tbAmazonS3
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Text)
        End Try
    End Sub

    Private Sub btnGoogleDrive_Click(sender As Object, e As EventArgs) Handles btnGoogleDrive.Click, btnGoogleDrive.MouseHover
        Try
            tbOptions.SelectedTab = tbGoogleDrive
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Text)
        End Try
    End Sub

    Private Sub btnTaskList_Click(sender As Object, e As EventArgs) Handles btnTaskList.Click, btnTaskList.MouseHover
        Try
            tbOptions.SelectedTab = tbTasks
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Text)
        End Try
    End Sub

    ''' <summary>
    ''' Hides the schedule panel and copies its occurrence, start time, repeat days, repeat flag and
    ''' repeat hours into the grid row that is current at the time of the click.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            pnlSchedule.Visible = False
            grdTaskDetails(grdTaskDetails.Row, "ScheduleType") = cmbOccurance.Text
            grdTaskDetails(grdTaskDetails.Row, "StartFrom") = dtpScheduleTime.Text
            grdTaskDetails(grdTaskDetails.Row, "RepeatDays") = udRepeatDays.Value
            grdTaskDetails(grdTaskDetails.Row, "IsRepeat") = chkRepeat.Checked
            grdTaskDetails(grdTaskDetails.Row, "RepeatHours") = udRepeat.Value
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Text)
        End Try
    End Sub

    ''' <summary>
    ''' Nothing is changed unless __IsValid passes, and __IsValid shows its own message when it
    ''' fails. Unlike the other handlers, this one rethrows exceptions instead of showing them.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            If __IsValid() Then
                If IsValidDataTable(dsConfiguration, "TaskDetails") Then
                    ' Existing task rows are removed from the last one to the first, so each
                    ' removal leaves the indexes still to be visited unchanged.
                    For index As Integer = dsConfiguration.Tables("TaskDetails").Rows.Count - 1 To 0 Step -1
                        dsConfiguration.Tables("TaskDetails").Rows.Remove(dsConfiguration.Tables("TaskDetails").Rows(index))
                    Next
                End If

                ' Each settings table must already contain a row 0, because that single row is
                ' overwritten rather than added.
                dsConfiguration.Tables("GoogleDriveSettings").Rows(0).Item("ClientID") = txtGoogleDriveClientID.Text
                dsConfiguration.Tables("GoogleDriveSettings").Rows(0).Item("ClientSecret") = txtGoogleDriveSecret.Text
                dsConfiguration.Tables("GoogleDriveSettings").Rows(0).Item("FolderName") = txtGoogleDriveFolder.Text

                dsConfiguration.Tables("AWSSettings").Rows(0).Item("KeyID") = txtS3KeyID.Text
                dsConfiguration.Tables("AWSSettings").Rows(0).Item("AWSSecret") = txtS3Secret.Text
                dsConfiguration.Tables("AWSSettings").Rows(0).Item("BucketName") = txtS3Bucket.Text
                ' UseSSL is stored as the combo text. __LoadConfiguration shows "Yes" only when
                ' the stored value equals "Yes".
                dsConfiguration.Tables("AWSSettings").Rows(0).Item("UseSSL") = cmbS3SSL.Text
                dsConfiguration.Tables("AWSSettings").Rows(0).Item("EndPoint") = txtS3EndPoint.Text

                dsConfiguration.Tables("FTPSettings").Rows(0).Item("UserName") = txtFTPUserName.Text
                dsConfiguration.Tables("FTPSettings").Rows(0).Item("Password") = txtFTPPassword.Text
                dsConfiguration.Tables("FTPSettings").Rows(0).Item("FTPIP") = txtFTPIPAddress.Text
                dsConfiguration.Tables("FTPSettings").Rows(0).Item("RemoteFolder") = txtFTPFolder.Text
                dsConfiguration.Tables("FTPSettings").Rows(0).Item("Port") = txtFTPPort.Text

                dsConfiguration.Tables("LocalSettings").Rows(0).Item("ToLocation") = txtLocalDestinationFolder.Text

                Dim dtrTasks As DataRow = Nothing
                ' Row 0 is the grid header, and rows with a blank TaskName are skipped, which
                ' drops the trailing blank entry row. Each saved task gets a TaskInfo_Id of 0.
                For iRow As Integer = 0 To grdTaskDetails.Rows.Count - 1
                    If iRow <> 0 AndAlso Not grdTaskDetails(iRow, "TaskName") = "" Then
                        dtrTasks = dsConfiguration.Tables("TaskDetails").NewRow
                        dtrTasks("TaskName") = grdTaskDetails(iRow, "TaskName")
                        dtrTasks("SourcePath") = grdTaskDetails(iRow, "SourcePath")
                        dtrTasks("BackupType") = grdTaskDetails(iRow, "BackupType")
                        dtrTasks("TaskInfo_Id") = 0

                        dsConfiguration.Tables("TaskDetails").Rows.Add(dtrTasks)
                    End If
                Next

                ' The message depends only on the Boolean result of SaveConfiguration, and the
                ' form stays open either way.
                If SaveConfiguration() Then
                    MsgBox("Configuration Saved Successfully", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text)
                Else
                    MsgBox("Configuration Not Saved", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Text)
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub btnSelectFolder_Click(sender As Object, e As EventArgs) Handles btnSelectFolder.Click
        Try
            Dim sfBrowser As New FolderBrowserDialog
            ' The text box changes only when the dialog returns OK, so cancelling keeps the
            ' current destination.
            If sfBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
                txtLocalDestinationFolder.Text = sfBrowser.SelectedPath
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Text)
        End Try
    End Sub

    Private Sub grdTaskDetails_Click(sender As Object, e As EventArgs) Handles grdTaskDetails.Click
    End Sub

    ''' <summary>
    ''' Enter moves from TaskName to BackupType to SourcePath, then to TaskName on the next row.
    ''' Example: with 3 rows (the header and 2 data rows) and the cursor on row 2 in SourcePath,
    ''' Rows.Count becomes 4 and the cursor goes to row 3, TaskName. The Row &gt; 0 guard keeps the
    ''' header row from starting this walk.
    ''' </summary>
    Private Sub grdTaskDetails_KeyDown(sender As Object, e As KeyEventArgs) Handles grdTaskDetails.KeyDown
        Try
            If e.KeyCode = Keys.Enter AndAlso grdTaskDetails.Row > 0 Then
                Dim iColumn As Integer = grdTaskDetails.Col
                If iColumn = grdTaskDetails.Cols("TaskName").Index Then
                    grdTaskDetails.Col = grdTaskDetails.Cols("BackupType").Index
                ElseIf iColumn = grdTaskDetails.Cols("BackupType").Index Then
                    grdTaskDetails.Col = grdTaskDetails.Cols("SourcePath").Index
                ElseIf iColumn = grdTaskDetails.Cols("SourcePath").Index Then
                    If grdTaskDetails.Row = grdTaskDetails.Rows.Count - 1 Then grdTaskDetails.Rows.Count += 1
                    grdTaskDetails.Row += 1
                    grdTaskDetails.Col = grdTaskDetails.Cols("TaskName").Index
                End If

            ElseIf e.KeyCode = Keys.F2 Then
                ' __DesignGrid makes the Source column non-editable, so F2 on that column with a
                ' folder picker is how a user fills it by hand.
                If grdTaskDetails.Col = grdTaskDetails.Cols("SourcePath").Index Then
                    Dim fb As New FolderBrowserDialog
                    If fb.ShowDialog = DialogResult.OK Then
                        grdTaskDetails(grdTaskDetails.Row, "SourcePath") = fb.SelectedPath
                    End If
                End If
            ElseIf e.KeyCode = Keys.Delete Then
                ' Choosing Cancel leaves the grid untouched. Choosing OK goes on to delete.
                If MsgBox("Are U Sure Want To Delete Row?", MsgBoxStyle.OkCancel, "Delete Confirmation....") = MsgBoxResult.Cancel Then Exit Sub
                ' With only the header and one data row left, that row is cleared instead: the grid
                ' drops to its header and __DesignGrid adds a blank entry row, so there is always one.
                If grdTaskDetails.Rows.Count <= 2 Then
                    grdTaskDetails.Rows.Count = 1
                    __DesignGrid()
                Else
                    ' With more than one data row, only the current row is removed.
                    grdTaskDetails.Rows.Remove(grdTaskDetails.Row)
                End If
                grdTaskDetails.Focus()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Text)
        End Try
    End Sub

    ''' <summary>
    ''' All three option groups are hidden first, then the one matching index 0, 1 or 2 is shown.
    ''' Any other index, such as -1 when nothing is selected, leaves all three hidden.
    ''' </summary>
    Private Sub cmbOccurance_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbOccurance.SelectedIndexChanged
        Try
            __HideOccuranceOptions()
            If cmbOccurance.SelectedIndex = 0 Then
                gbDaily.Visible = True
            ElseIf cmbOccurance.SelectedIndex = 1 Then
                gbWeekly.Visible = True
            ElseIf cmbOccurance.SelectedIndex = 2 Then
                gbMonthly.Visible = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Text)
        End Try
    End Sub

#Region "User Defined Functions"
    ''' <summary>
    ''' Rebuilds the grid as a header row plus one blank data row, which clears any data rows
    ''' already present. Column is an Integer and so starts at 0. Cols.Count grows by one before
    ''' each new column is set up, which gives three columns at indexes 0, 1 and 2.
    ''' </summary>
    Private Sub __DesignGrid()
        Dim Column As Integer
        Try
            ' This is a pipe-separated list for the combo cell. __IsValid compares cells against
            ' these exact strings, so a changed entry here needs the same change there.
            Dim strBackupTypes As String = "Local Network|FTP Server|Amazon S3|Google Drive"

            With grdTaskDetails
                .Rows.Count = 2
                .Cols.Count = 1
                .AllowDelete = True

                .Cols(Column).Caption = "Task Name"
                .Cols(Column).Name = "TaskName"
                .Cols(Column).Width = 150
                Column += 1
                .Cols.Count += 1
                .Cols(Column).Caption = "Backup Type"
                .Cols(Column).Name = "BackupType"
                .Cols(Column).ComboList = strBackupTypes
                .Cols(Column).Width = 150

                Column += 1
                .Cols.Count += 1
                .Cols(Column).Caption = "Source"
                .Cols(Column).Name = "SourcePath"
                .Cols(Column).Width = 150
                ' Source cannot be typed into. Its value comes from the F2 folder picker or from
                ' loaded tasks.
                .Cols(Column).AllowEditing = False

            End With
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub __HideOccuranceOptions()
        gbDaily.Visible = False
        gbMonthly.Visible = False
        gbWeekly.Visible = False
    End Sub

    ''' <summary>
    ''' Scans every data row, recording which backup types appear and checking that each row is
    ''' complete. A name without a path fails, a path without a name fails, and a name and path
    ''' without a type fails. Any other row with a name counts as a task, and a row with both name
    ''' and path blank is ignored. Destination fields are then required only for the types that
    ''' appear. An exception returns False without any message.
    ''' </summary>
    Private Function __IsValid()
        Dim blnResult As Boolean = True, blnRowCountValid As Boolean = False
        Dim blnLocal As Boolean = False, blnFTP As Boolean = False, blnS3 As Boolean = False, blnGDrive As Boolean = False
        Try
            For iRow As Integer = 0 To grdTaskDetails.Rows.Count - 1
                If iRow <> 0 Then
                    ' The type flags are set before the row checks. A row that has only a type
                    ' chosen, for example "Amazon S3" with a blank name and path, still makes the
                    ' S3 fields required.
                    If grdTaskDetails(iRow, "BackupType") = "Local Network" Then blnLocal = True
                    If grdTaskDetails(iRow, "BackupType") = "FTP Server" Then blnFTP = True
                    If grdTaskDetails(iRow, "BackupType") = "Amazon S3" Then blnS3 = True
                    If grdTaskDetails(iRow, "BackupType") = "Google Drive" Then blnGDrive = True

                    If grdTaskDetails(iRow, "TaskName") <> "" AndAlso grdTaskDetails(iRow, "SourcePath") = "" Then
                        MsgBox("Source Path should not be balnk", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text)
                        Return False
                    ElseIf grdTaskDetails(iRow, "TaskName") = "" AndAlso grdTaskDetails(iRow, "SourcePath") <> "" Then
                        MsgBox("Task Name should not be blank", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text)
                        Return False
                    ElseIf grdTaskDetails(iRow, "TaskName") <> "" AndAlso grdTaskDetails(iRow, "SourcePath") <> "" AndAlso grdTaskDetails(iRow, "BackupType") = "" Then
                        MsgBox("Please select Backup Type", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text)
                        Return False
                    ElseIf grdTaskDetails(iRow, "TaskName") <> "" Then
                        blnRowCountValid = True
                    End If
                End If
            Next

            ' This runs after every row has passed. A grid holding only blank rows fails here.
            If Not blnRowCountValid Then
                MsgBox("You should enter atleast one task", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text)
                Return False
            End If

            ' Only this check trims the text. The S3, FTP and Google Drive checks compare the raw
            ' text with "", so a field holding only spaces counts as filled.
            If blnLocal And txtLocalDestinationFolder.Text.Trim = "" Then
                MsgBox("Destination Folder for Local Network Backup should not be blank", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text)
                Return False
            End If

            If blnS3 Then
                If txtS3Bucket.Text = "" Then MsgBox("Bucket Name should not be blank for Amazon S3 backup", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text) : Return False
                If txtS3EndPoint.Text = "" Then MsgBox("End Point should not be blank for Amazon S3 backup", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text) : Return False
                If txtS3KeyID.Text = "" Then MsgBox("Key ID should not be blank for Amazon S3 backup", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text) : Return False
                If txtS3Secret.Text = "" Then MsgBox("Secret should not be blank for Amazon S3 backup", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text) : Return False
            End If

            If blnFTP Then
                ' Fields are checked in a fixed order, and only the first blank one is reported.
                ' Example: with both Remote Folder and Port blank, only the Remote Folder message
                ' appears.
                If txtFTPFolder.Text = "" Then MsgBox("Remote Folder should not be blank for FTP Server backup", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text) : Return False
                If txtFTPIPAddress.Text = "" Then MsgBox("IP Address should not be blank for FTP Server backup", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text) : Return False
                If txtFTPPassword.Text = "" Then MsgBox("Password should not be blank for FTP Server backup", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text) : Return False
                If txtFTPPort.Text = "" Then MsgBox("Port should not be blank for FTP Server backup", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text) : Return False
                If txtFTPUserName.Text = "" Then MsgBox("User Name should not be blank for FTP Server backup", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text) : Return False
            End If

            If blnGDrive Then
                If txtGoogleDriveClientID.Text = "" Then MsgBox("Client ID should not be blank for Google Drive backup", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text) : Return False
                If txtGoogleDriveSecret.Text = "" Then MsgBox("Secret should not be blank for Google Drive backup", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text) : Return False
                If txtGoogleDriveFolder.Text = "" Then MsgBox("Folder Name should not be balnk for Google Drive backup", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text) : Return False
            End If
        Catch ex As Exception
            blnResult = False
        End Try
        Return blnResult
    End Function

    ''' <summary>
    ''' Fills the text fields from row 0 of each settings table, then appends the stored tasks to
    ''' the grid, which __DesignGrid has already laid out. Exceptions are passed on to the load
    ''' handler, which shows them and ends the application.
    ''' </summary>
    Private Sub __LoadConfiguration()
        Try
            ' Read as they are stored, so a null setting shows as a blank field below.
            Dim strLocal As Object = dsConfiguration.Tables("LocalSettings").Rows(0).Item("ToLocation")
            Dim strFTPFolder As Object = dsConfiguration.Tables("FTPSettings").Rows(0).Item("RemoteFolder")
            Dim strFTPIPAddress As Object = dsConfiguration.Tables("FTPSettings").Rows(0).Item("FTPIP")
            Dim strFTPPassword As Object = dsConfiguration.Tables("FTPSettings").Rows(0).Item("Password")
            Dim strFTPPort As Object = dsConfiguration.Tables("FTPSettings").Rows(0).Item("Port")
            Dim strFTPUserName As Object = dsConfiguration.Tables("FTPSettings").Rows(0).Item("UserName")
            Dim strS3BucketName As Object = dsConfiguration.Tables("AWSSettings").Rows(0).Item("BucketName")
            Dim strS3EndPoint As Object = dsConfiguration.Tables("AWSSettings").Rows(0).Item("EndPoint")
            Dim strS3KeyID As Object = dsConfiguration.Tables("AWSSettings").Rows(0).Item("KeyID")
            Dim strS3Secret As Object = dsConfiguration.Tables("AWSSettings").Rows(0).Item("AWSSecret")
            ' Only a stored value of exactly "Yes" shows "Yes"; any other value, or none, shows "No".
            Dim blnS3UseSSL As Boolean = IIf(dsConfiguration.Tables("AWSSettings").Rows(0).Item("UseSSL").ToString() = "Yes", True, False)
            Dim strGClientID As Object = dsConfiguration.Tables("GoogleDriveSettings").Rows(0).Item("ClientID")
            Dim strGClientSecret As Object = dsConfiguration.Tables("GoogleDriveSettings").Rows(0).Item("ClientSecret")
            Dim strGFolderName As Object = dsConfiguration.Tables("GoogleDriveSettings").Rows(0).Item("FolderName")

            txtLocalDestinationFolder.Text = IIf(strLocal Is DBNull.Value, "", strLocal)
            txtFTPFolder.Text = IIf(strFTPFolder Is DBNull.Value, "", strFTPFolder)
            txtFTPIPAddress.Text = IIf(strFTPIPAddress Is DBNull.Value, "", strFTPIPAddress)
            txtFTPPassword.Text = IIf(strFTPPassword Is DBNull.Value, "", strFTPPassword)
            txtFTPPort.Text = IIf(strFTPPort Is DBNull.Value, "", strFTPPort)
            txtFTPUserName.Text = IIf(strFTPUserName Is DBNull.Value, "", strFTPUserName)

            txtS3Bucket.Text = IIf(strS3BucketName Is DBNull.Value, "", strS3BucketName)
            txtS3EndPoint.Text = IIf(strS3EndPoint Is DBNull.Value, "", strS3EndPoint)
            txtS3KeyID.Text = IIf(strS3KeyID Is DBNull.Value, "", strS3KeyID)
            txtS3Secret.Text = IIf(strS3Secret Is DBNull.Value, "", strS3Secret)
            cmbS3SSL.Text = IIf(blnS3UseSSL, "Yes", "No")

            txtGoogleDriveClientID.Text = IIf(strGClientID Is DBNull.Value, "", strGClientID)
            txtGoogleDriveSecret.Text = IIf(strGClientSecret Is DBNull.Value, "", strGClientSecret)
            txtGoogleDriveFolder.Text = IIf(strGFolderName Is DBNull.Value, "", strGFolderName)

            ' Each task is written into the last grid row before a new row is added, so a blank
            ' entry row is always left at the end. Example: starting from 2 rows, two tasks fill
            ' rows 1 and 2, and Rows.Count ends at 4 with row 3 blank.
            If IsValidDataTable(dsConfiguration, "TaskDetails") Then
                Dim dtrTasks As DataRow
                For Each dtrTasks In dsConfiguration.Tables("TaskDetails").Rows
                    grdTaskDetails(grdTaskDetails.Rows.Count - 1, "TaskName") = dtrTasks("TaskName")
                    grdTaskDetails(grdTaskDetails.Rows.Count - 1, "BackupType") = dtrTasks("BackupType")
                    grdTaskDetails(grdTaskDetails.Rows.Count - 1, "SourcePath") = dtrTasks("SourcePath")
                    grdTaskDetails.Rows.Count += 1
                Next
            Else
                ' With no stored tasks, the grid keeps its header and one blank row, as
                ' __DesignGrid left it.
                grdTaskDetails.Rows.Count = 2
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Numbers the fields from 1 to 14 in page order: local (1), FTP (2 to 6), S3 (7 to 11) and
    ''' Google Drive (12 to 14). Tab then moves through the fields in that order, and the FTP user
    ''' name comes before the password, the IP address, the folder and the port.
    ''' </summary>
    Private Sub __SetTabIndex()
        Try
            Dim intCount As Integer = 1
            txtLocalDestinationFolder.TabIndex = intCount
            intCount += 1
            txtFTPUserName.TabIndex = intCount
            intCount += 1
            txtFTPPassword.TabIndex = intCount
            intCount += 1
            txtFTPIPAddress.TabIndex = intCount
            intCount += 1
            txtFTPFolder.TabIndex = intCount
            intCount += 1
            txtFTPPort.TabIndex = intCount
            intCount += 1
            txtS3KeyID.TabIndex = intCount
            intCount += 1
            txtS3Secret.TabIndex = intCount
            intCount += 1
            txtS3Bucket.TabIndex = intCount
            intCount += 1
            cmbS3SSL.TabIndex = intCount
            intCount += 1
            txtS3EndPoint.TabIndex = intCount
            intCount += 1
            txtGoogleDriveClientID.TabIndex = intCount
            intCount += 1
            txtGoogleDriveSecret.TabIndex = intCount
            intCount += 1
            txtGoogleDriveFolder.TabIndex = intCount
            intCount += 1
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

End Class
