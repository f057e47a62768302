Imports System.Net
Imports System.Reflection
Imports System.Windows.Forms
Imports BackupLib.AutoBackup.Core
Imports BackupLib.AutoBackup.Registration

''' <summary>
''' BackupUtility's forms, driven in this process (handlers reached as the user reaches them, a
''' timer answering the message boxes and the folder dialog), and the online registration against
''' the licence-server stand-in that scripts/test.sh starts on 127.0.0.1:8731 (it always refuses).
''' </summary>
Public Class BackupUtilityTests

    ''' <summary>
    ''' The licence server's address; the proxy case below points the proxy at this same host and
    ''' port, so the proxy's address is expected to equal this URL.
    ''' </summary>
    Private Const LICENCE_URL As String = "http://127.0.0.1:8731/"
    ''' <summary>
    ''' The exact text of the server's refusal, which every registration path is expected to surface
    ''' unchanged, whether as an exception message or as RegError.ErrorMsg.
    ''' </summary>
    Private Const REFUSAL As String = "Registration refused: this licence server issues no licences."
    ''' <summary>
    ''' Ten digits, used both as a serial key and as a mobile number; ten digits is what the mobile
    ''' check accepts.
    ''' </summary>
    Private Const SERIAL As String = "9876543210"
    ''' <summary>
    ''' Lets reflection reach private controls, handlers and fields of the forms as well as public
    ''' ones, on instances and on shared members alike.
    ''' </summary>
    Private Const FLAGS As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
    ''' <summary>
    ''' The program's module is looked up by its full name in the assembly that holds the
    ''' Configuration form. Its fields are read with GetField's default binding, so only public
    ''' shared fields are found.
    ''' </summary>
    Private Shared ReadOnly ModGeneral As Type = GetType(BackupUtility.Configuration).Assembly.GetType("BackupUtility.modGeneral")

#Region "Helpers"

    ''' <summary>
    ''' A property is tried before a field of the same name. If neither exists, GetField returns
    ''' Nothing and the call fails with a NullReferenceException rather than a clear message.
    ''' </summary>
    Private Shared Function __Get(obj As Object, strName As String) As Object
        Dim objProperty As PropertyInfo = obj.GetType().GetProperty(strName, FLAGS)
        If objProperty IsNot Nothing Then Return objProperty.GetValue(obj)
        Return obj.GetType().GetField(strName, FLAGS).GetValue(obj)
    End Function

    ''' <summary>
    ''' The method is found by name alone, so an overloaded name makes GetMethod throw. Any
    ''' exception the method raises comes back wrapped in a TargetInvocationException, which the
    ''' Register test relies on.
    ''' </summary>
    Private Shared Function __Call(obj As Object, strName As String, ParamArray args As Object()) As Object
        Return obj.GetType().GetMethod(strName, FLAGS).Invoke(obj, args)
    End Function

    ''' <summary>
    ''' Runs the action while a timer answers each message box (OK, or the answers given in turn:
    ''' "Ok", "Cancel") and the folder dialog (its first folder, OK); returns the messages shown.
    ''' </summary>
    Private Shared Function __WithDialogs(action As Action, ParamArray answers As String()) As List(Of String)
        ' Holds the text of each message box in the order the boxes were shown.
        Dim lstMessages As New List(Of String)
        ' Answers are used one per box, first to last; once they run out, every further box gets
        ' "Ok".
        Dim queAnswers As New Queue(Of String)(answers)
        ' A Windows.Forms timer ticks on this thread's message loop, so it only fires while the
        ' action is pumping messages, as a modal dialog does. The Using block stops it once the
        ' action returns.
        Using tmrAnswer As New Windows.Forms.Timer With {.Interval = 50}
            AddHandler tmrAnswer.Tick,
                Sub()
                    ' The open forms are copied to a list first, because answering a box closes it
                    ' and changes Application.OpenForms during the loop.
                    For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        ' Forms that exist but are hidden, such as the form under test while a
                        ' dialog is up, are skipped.
                        If Not frm.Visible Then Continue For
                        If frm.GetType().Name = "MessageBoxForm" Then
                            lstMessages.Add(CStr(__Get(frm, "msgbox_text")))
                            ' The answer picks the box's handler by name, e.g. "Cancel" calls
                            ' CancelClick, with no sender.
                            __Call(frm, If(queAnswers.Count > 0, queAnswers.Dequeue(), "Ok") & "Click", Nothing, EventArgs.Empty)
                        ElseIf frm.Controls.OfType(Of TreeView)().Any() Then
                            ' Any visible form holding a TreeView is taken to be the folder
                            ' dialog. The first child of its first root node is selected, which
                            ' throws if that root has no children.
                            Dim tvFolders As TreeView = frm.Controls.OfType(Of TreeView)().First()
                            tvFolders.SelectedNode = tvFolders.Nodes(0).Nodes(0)
                            frm.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                        End If
                    Next
                End Sub
            ' Started before the action, because the action blocks in its first modal dialog and
            ' only the timer can end it.
            tmrAnswer.Start()
            action()
        End Using
        Return lstMessages
    End Function

    ''' <summary>The module state a new start of the program has.</summary>
    Private Shared Sub __NewStart()
        ' Together with the two fields below, leaves the program module as a fresh start would, so
        ' no configuration from an earlier test carries over.
        UseClientConfiguration()
        ModGeneral.GetField("objConfig").SetValue(Nothing, New AppConfiguration())
        ModGeneral.GetField("dsConfiguration").SetValue(Nothing, Nothing)
    End Sub

    ''' <summary>The default configuration with the tasks given (name, source, type) in place of its blank one.</summary>
    Private Shared Function __Config(ParamArray arrTasks As String()()) As AppConfiguration
        ' Starts from DefaultConfig, so every table other than the task list keeps its default
        ' row.
        Dim objConfig As AppConfiguration = DefaultConfig()
        Dim dtTasks As DataTable = objConfig.Configuration.Tables("TaskDetails")
        ' The default rows are removed, so the table holds only the tasks given; with no arguments
        ' it ends up empty.
        dtTasks.Rows.Clear()
        For Each arrTask As String() In arrTasks
            Dim drwTask As DataRow = dtTasks.NewRow()
            ' Each task is an array of name, source path and backup type, in that order; a shorter
            ' array throws IndexOutOfRangeException.
            drwTask("TaskName") = arrTask(0) : drwTask("SourcePath") = arrTask(1) : drwTask("BackupType") = arrTask(2)
            dtTasks.Rows.Add(drwTask)
        Next
        Return objConfig
    End Function

    ''' <summary>
    ''' A new start of the Configuration form that begins behind its configuration and registration
    ''' checks: its Load handler is taken off, the program holds the configuration given, and what
    ''' Configuration_Load does after the checks runs.
    ''' </summary>
    Private Shared Function __OpenBehindTheCheck(objConfig As AppConfiguration) As BackupUtility.Configuration
        __NewStart()
        ' Set after __NewStart has cleared it, so the form reads this configuration.
        ModGeneral.GetField("dsConfiguration").SetValue(Nothing, objConfig.Configuration)
        Dim frm As New BackupUtility.Configuration()
        ' RemoveEventHandler matches on target and method, so a new delegate bound to this form's
        ' Configuration_Load unhooks the one its constructor added. Show then runs no Load handler
        ' and so no checks.
        GetType(Form).GetEvent("Load").RemoveEventHandler(frm, [Delegate].CreateDelegate(GetType(EventHandler), frm, "Configuration_Load"))
        frm.Show()
        ' Runs the steps Configuration_Load takes after its checks, in the order listed.
        For Each strStep As String In {"__SetTabIndex", "__DesignGrid", "__LoadConfiguration"}
            __Call(frm, strStep)
        Next
        __Get(frm, "pnlSchedule").Visible = False
        Return frm
    End Function

    Private Shared Function __Save(frm As BackupUtility.Configuration) As List(Of String)
        ' Each box that Save shows is answered OK, and its text is returned.
        Return __WithDialogs(Sub() __Get(frm, "btnSave").PerformClick())
    End Function

    Private Shared Sub __Key(objControl As Control, keyCode As Keys, ParamArray answers As String())
        ' OnKeyDown is called directly, as a real key press would reach it; the answers go to any
        ' confirmation box the key opens.
        __WithDialogs(Sub() __Call(objControl, "OnKeyDown", New KeyEventArgs(keyCode)), answers)
    End Sub

#End Region

    <Fact>
    Public Sub Start_Unregistered_ShowsRegistration_AndExitEndsTheProgram()
        ' Its result is unused; it is called for what it does to the program's configuration
        ' before the start.
        DefaultConfig()
        ' The executable is run from the test folder by a relative name, as a separate process, so
        ' its message loop and exit code are its own.
        Dim objStart As New ProcessStartInfo("mono", "BackupUtility.exe") With {.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory, .UseShellExecute = False}
        Using prcUtility As Process = Process.Start(objStart)
            Try
                ' --sync waits until a visible window named exactly "Registration" exists; the
                ' anchors keep out titles that merely contain the word. If several match, the
                ' first id is taken.
                Dim strWindow As String = __XDoTool("search --sync --onlyvisible --name ^Registration$").Split(CChar(vbLf))(0)
                Dim arrGeometry As String() = __XDoTool("getwindowgeometry --shell " & strWindow).Split(CChar(vbLf))
                ' getwindowgeometry --shell prints KEY=value lines, so only lines with "=" are
                ' kept, each as name and integer.
                Dim dicGeometry = arrGeometry.Where(Function(l) l.Contains("=")).ToDictionary(Function(l) l.Split("="c)(0), Function(l) CInt(l.Split("="c)(1)))
                ' The designer position is scaled to the real size with integer division. A window
                ' 580 wide clicks at X+239; one 870 wide clicks at X+870*239\580 = X+358.
                Dim clickAt = Sub(intX As Integer) __XDoTool(String.Format("mousemove {0} {1} click 1", dicGeometry("X") + dicGeometry("WIDTH") * intX \ 580, dicGeometry("Y") + dicGeometry("HEIGHT") * 259 \ 286))
                ' Gives the form time to draw before the first click.
                Threading.Thread.Sleep(1000)
                ' Save's and Exit's centres, x 239 and 355 at y 259 of the designer's 580 x 286 client
                ' area, scaled as the form is. Save on blank fields shows its message over the dialog.
                clickAt(239)
                Threading.Thread.Sleep(1500)
                ' Closes the message that Save shows over the dialog.
                __XDoTool("key Return")
                Threading.Thread.Sleep(1000)
                clickAt(355)
                ' Returning False means the program is still running three seconds after Exit,
                ' i.e. it is waiting on its message.
                Assert.False(prcUtility.WaitForExit(3000), "ended before its message")
                __XDoTool("key Return")
                ' After the message is dismissed, the program must end by itself within twenty
                ' seconds with exit code 0.
                Assert.True(prcUtility.WaitForExit(20000), "still running after the message")
                Assert.Equal(0, prcUtility.ExitCode)
            Finally
                ' Ends the program if an assertion failed, so it does not outlive the test.
                If Not prcUtility.HasExited Then prcUtility.Kill()
            End Try
        End Using
    End Sub

    Private Shared Function __XDoTool(strArgs As String) As String
        ' Run under timeout so that a call that never finishes, such as a --sync search for a
        ' window that never appears, ends after 60 seconds with a non-zero code and fails the
        ' assertion below.
        Using prcTool As Process = Process.Start(New ProcessStartInfo("timeout", "60 xdotool " & strArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            ' Output is read to the end before waiting for exit, so a full pipe cannot leave both
            ' processes waiting on each other.
            Dim strOutput As String = prcTool.StandardOutput.ReadToEnd()
            prcTool.WaitForExit()
            Assert.True(prcTool.ExitCode = 0, "xdotool " & strArgs)
            Return strOutput.Trim()
        End Using
    End Function

    <Fact>
    Public Sub Registration_ShowsThisMachinesKey_AndMarksEachWrongField()
        Dim objInfo As CompInfo = CompInfo.LocalComputer
        ' Fills RegistrationKey with the key this machine computes, which the form must show.
        objInfo.GetRegisterationInfo()
        Using frm As New BackupUtility.Registration()
            Dim c = Function(strName As String) __Get(frm, strName)
            ' Showing the form must raise no message box.
            Assert.Empty(__WithDialogs(Sub() frm.Show()))
            Assert.NotEqual("", objInfo.RegistrationKey)
            Assert.Equal(objInfo.RegistrationKey, c("txtRegistrationKey").Text)

            ' No activation number is made here: each try carries a wrong one, and says so.
            Dim strActivationMessage As String = "Activation number not matched." & vbNewLine & "Please insert correct activation number and try again"
            ' Each case gives company name, contact person and mobile number, then the error
            ' expected on each of those three fields; an empty expected error means the field
            ' passed.
            For Each arrCase As String() In {
                    ({"", "", "", "Company name should not be blank.", "Contact person should not be blank.", "Mobile No. should not be blank."}),
                    ({"ACME Ltd", "R. Rao", "98765", "Not a valid company name.", "", "Mobile No. must be 10 digits without adding 0 or +91."}),
                    ({"ACME Traders Ltd", "R. Rao", SERIAL, "", "", ""})}
                c("txtCompanyName").Text = arrCase(0)
                c("txtContactPerson").Text = arrCase(1)
                c("txtMobileNo").Text = arrCase(2)
                c("txtActivationKey").Text = "0000"
                ' Starts True, so the assertion below proves that __IsValid itself returned False.
                Dim blnValid As Boolean = True
                ' Every case shows exactly one box, the activation message, even when all fields
                ' are blank; field faults are reported only through errReg.
                Assert.Equal({strActivationMessage}, __WithDialogs(Sub() blnValid = __Call(frm, "__IsValid")))
                Assert.False(blnValid)
                ' GetError returns "" for a field with no error, which matches the blank
                ' expectations.
                Assert.Equal(arrCase(3), c("errReg").GetError(c("txtCompanyName")))
                Assert.Equal(arrCase(4), c("errReg").GetError(c("txtContactPerson")))
                Assert.Equal(arrCase(5), c("errReg").GetError(c("txtMobileNo")))
                ' The company box turns Salmon only when it has an error; otherwise it keeps the
                ' form's normal colour.
                Assert.Equal(If(arrCase(3) = "", Drawing.Color.FromArgb(255, 234, 167), Drawing.Color.Salmon), c("txtCompanyName").BackColor)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Registration_Register_ReachesTheLicenceServer_WhichRefuses()
        ' Begins behind the activation check, which Save runs first: Register, whose refusal Save
        ' reports as "Error in Registration".
        __NewStart()
        ' The registration form reads the default configuration through the module field.
        ModGeneral.GetField("dsConfiguration").SetValue(Nothing, DefaultConfig().Configuration)
        Using frm As New BackupUtility.Registration()
            Dim c = Function(strName As String) __Get(frm, strName)
            __WithDialogs(Sub() frm.Show())
            c("txtCompanyName").Text = "ACME Traders Ltd"
            c("txtContactPerson").Text = "R. Rao"
            c("txtMobileNo").Text = SERIAL
            ' Register is called directly, so Save's activation check is not in the way; the
            ' refusal surfaces as the inner exception of the reflection wrapper.
            Dim ex As Exception = Assert.Throws(Of TargetInvocationException)(Sub() __Call(frm, "Register"))
            Assert.Equal(REFUSAL, ex.InnerException.Message)
        End Using
        ' A setting missing from the .config file gives the default asked for.
        Assert.Equal("none", ModGeneral.GetMethod("GetAppSetting").Invoke(Nothing, {"NoSuchSetting", False, "none", Nothing}))
    End Sub

    <Fact>
    Public Sub OnlineRegistration_FillsRegErrorFromTheRefusal_WithAndWithoutProxy()
        ' One default ProxyConfig table is reused, with its first row changed for each case.
        Dim dtProxy As DataTable = DefaultConfig().Configuration.Tables("ProxyConfig")
        ' Nothing uses the parameterless constructor, "0" a proxy table with the proxy off, and
        ' "1" one with it on. "1" comes last because the default proxy is process-wide and would
        ' otherwise carry into the other cases.
        For Each strUseProxy As String In {Nothing, "0", "1"}
            Dim objReg As OnlineRegistration
            If strUseProxy Is Nothing Then
                objReg = New OnlineRegistration()
            Else
                dtProxy.Rows(0)("UseProxy") = strUseProxy
                dtProxy.Rows(0)("SystemProxy") = "0"
                dtProxy.Rows(0)("ProxyServer") = "127.0.0.1"
                dtProxy.Rows(0)("ProxyPort") = "8731"
                dtProxy.Rows(0)("ProxyAuth") = "1"
                dtProxy.Rows(0)("ProxyAuthUser") = "backup"
                objReg = New OnlineRegistration(dtProxy)
            End If

            ' Even on refusal, the result's first row carries the serial key asked for.
            Dim dsResult As DataSet = objReg.GetRegistrationDetails(LICENCE_URL, SERIAL)
            Assert.Equal(SERIAL, dsResult.Tables(0).Rows(0)("serial_key"))
            ' RegError records which action failed along with the server's code and message.
            Assert.Equal(AppConstants.Synapse_RegActionEnum.FetchBySerialKey, objReg.RegError.Action)
            Assert.Equal(108, CInt(objReg.RegError.ErrorCode))
            Assert.Equal(REFUSAL, objReg.RegError.ErrorMsg)
            If strUseProxy = "1" Then
                Dim objProxy As WebProxy = Assert.IsType(Of WebProxy)(WebRequest.DefaultWebProxy)
                Assert.Equal(New Uri(LICENCE_URL), objProxy.Address)
                Assert.Equal("backup", CType(objProxy.Credentials, NetworkCredential).UserName)
            Else
                Assert.Null(WebRequest.DefaultWebProxy)
            End If

            objReg.CompanyName = "A & B Traders"
            objReg.MobileNo = SERIAL
            objReg.RegistrationId = 7
            ' Register returns a separate reply object that carries the company name and id it was
            ' given, plus the refusal.
            Dim objReply As OnlineRegistration = objReg.Register(LICENCE_URL)
            Assert.Equal(AppConstants.Synapse_RegActionEnum.Register, objReply.RegError.Action)
            Assert.Equal(108, CInt(objReply.RegError.ErrorCode))
            Assert.Equal(REFUSAL, objReply.RegError.ErrorMsg)
            Assert.Equal("A & B Traders", objReply.CompanyName)
            Assert.Equal(7, objReply.RegistrationId)
            ' The request is form-encoded: spaces become "+" and "&" becomes "%26", so "A & B
            ' Traders" goes out as "A+%26+B+Traders".
            Assert.Contains("company_name=A+%26+B+Traders", objReg.RequestText)
        Next
    End Sub

    <Fact>
    Public Sub Configuration_ShowsTheSavedSettingsAndTasks_AndSideButtonsSwitchPages()
        ' Two tasks, so the grid shows them in rows 1 and 2.
        Dim objConfig As AppConfiguration = __Config({"Docs", "/home/docs", "FTP Server"}, {"Pics", "/home/pics", "Google Drive"})
        With objConfig.Configuration
            .Tables("LocalSettings").Rows(0)("ToLocation") = "/srv/backups"
            .Tables("FTPSettings").Rows(0)("FTPIP") = "127.0.0.1"
            .Tables("FTPSettings").Rows(0)("Port") = "2121"
            .Tables("AWSSettings").Rows(0)("BucketName") = "nightly"
            .Tables("AWSSettings").Rows(0)("UseSSL") = "Yes"
            .Tables("GoogleDriveSettings").Rows(0)("FolderName") = "Backups"
        End With

        Using frm As BackupUtility.Configuration = __OpenBehindTheCheck(objConfig)
            Dim c = Function(strName As String) __Get(frm, strName)
            Assert.Equal("/srv/backups", c("txtLocalDestinationFolder").Text)
            Assert.Equal("127.0.0.1", c("txtFTPIPAddress").Text)
            Assert.Equal("2121", c("txtFTPPort").Text)
            Assert.Equal("nightly", c("txtS3Bucket").Text)
            Assert.Equal("Yes", c("cmbS3SSL").Text)
            Assert.Equal("Backups", c("txtGoogleDriveFolder").Text)
            Dim grid As Object = c("grdTaskDetails")
            ' Tasks start at row 1 and one blank row follows them, so two tasks make 1 + 2 + 1 = 4
            ' rows.
            Assert.Equal(4, grid.Rows.Count)
            Assert.Equal("Pics", grid(2, "TaskName"))
            Assert.Equal("/home/pics", grid(2, "SourcePath"))
            Assert.Equal("FTP Server", grid(1, "BackupType"))

            ' Each side button is paired with the tab page it must select; the last pair returns
            ' to the local page.
            For Each objPage In {({c("btnFTP"), c("tbFTP")}), ({c("btnAmazonS3"), c("tbAmazonS3")}), ({c("btnGoogleDrive"), c("tbGoogleDrive")}), ({c("btnTaskList"), c("tbTasks")}), ({c("btnLocal"), c("tbLocal")})}
                CType(objPage(0), Button).PerformClick()
                Assert.Same(objPage(1), c("tbOptions").SelectedTab)
            Next
        End Using

        ' Settings stored as null show as blank fields.
        objConfig = __Config()
        For Each strTable As String In {"LocalSettings", "FTPSettings", "AWSSettings", "GoogleDriveSettings"}
            Dim drwSettings As DataRow = objConfig.Configuration.Tables(strTable).Rows(0)
            For Each dcSetting As DataColumn In drwSettings.Table.Columns
                ' Every column except the id columns is set to null.
                If Not dcSetting.ColumnName.EndsWith("_Id") Then drwSettings(dcSetting) = DBNull.Value
            Next
        Next
        Using frm As BackupUtility.Configuration = __OpenBehindTheCheck(objConfig)
            Assert.Equal("", __Get(frm, "txtFTPUserName").Text)
            ' A null SSL setting shows as "No" rather than blank.
            Assert.Equal("No", __Get(frm, "cmbS3SSL").Text)
        End Using
    End Sub

    <Fact>
    Public Sub TaskGrid_EnterMovesThroughTheRow_F2PicksTheFolder_DeleteAsksFirst()
        Using frm As BackupUtility.Configuration = __OpenBehindTheCheck(__Config())
            Dim c = Function(strName As String) __Get(frm, strName)
            c("btnTaskList").PerformClick()
            Dim grid As Object = c("grdTaskDetails")
            ' With no tasks, the grid has only the row above the tasks and one blank row.
            Assert.Equal(2, grid.Rows.Count)
            grid.Focus()
            ' Typing opens the grid's editor; Enter in the editor ends the edit and reaches the form.
            __Call(grid, "OnKeyPress", New KeyPressEventArgs("D"c))
            Dim txtEditor As TextBox = CType(grid, Control).Controls.OfType(Of TextBox)().First(Function(e) e.Visible)
            txtEditor.AppendText("ocs")
            ' Enter commits the edit and moves the current column from TaskName to BackupType.
            __Key(txtEditor, Keys.Enter)
            Assert.Equal("Docs", grid(1, "TaskName"))
            Assert.Equal(grid.Cols("BackupType").Index, grid.Col)

            __Call(grid, "OnKeyPress", New KeyPressEventArgs("f"c))
            ' "f" opens the type editor; Enter then commits "FTP Server" and moves on to
            ' SourcePath.
            __Key(CType(grid, Control).Controls.OfType(Of ComboBox)().First(Function(e) e.Visible), Keys.Enter)
            Assert.Equal("FTP Server", grid(1, "BackupType"))
            Assert.Equal(grid.Cols("SourcePath").Index, grid.Col)

            ' A typed character does not start an edit in SourcePath; the cell stays empty.
            __Call(grid, "OnKeyPress", New KeyPressEventArgs("x"c))
            Assert.Null(grid(1, "SourcePath"))
            ' F2 opens the folder dialog, which __WithDialogs answers with its first folder.
            __Key(grid, Keys.F2)
            Assert.True(Directory.Exists(grid(1, "SourcePath")), "picked folder: " & grid(1, "SourcePath"))

            ' Enter on SourcePath adds a row, moves to it and goes back to its TaskName column.
            __Key(grid, Keys.Enter)
            Assert.Equal(3, grid.Rows.Count)
            Assert.Equal(2, grid.Row)
            Assert.Equal(grid.Cols("TaskName").Index, grid.Col)

            Assert.Equal({"Are U Sure Want To Delete Row?"}, __WithDialogs(Sub() __Call(grid, "OnKeyDown", New KeyEventArgs(Keys.Delete)), "Cancel"))
            Assert.Equal(3, grid.Rows.Count)
            ' "Ok" deletes the current row, the one Enter added, leaving the Docs task.
            __Key(grid, Keys.Delete, "Ok")
            Assert.Equal(2, grid.Rows.Count)
            Assert.Equal("Docs", grid(1, "TaskName"))
        End Using
    End Sub

    <Fact>
    Public Sub Save_RefusesIncompleteTasksAndBlankDestinations_EachWithItsMessage()
        Dim objConfig As AppConfiguration = __Config()
        ' The file bytes are taken before any Save; the check at the end shows that no refused
        ' Save wrote the file.
        Dim arrSaved As Byte() = File.ReadAllBytes(ConfigFile)
        Using frm As BackupUtility.Configuration = __OpenBehindTheCheck(objConfig)
            Dim c = Function(strName As String) __Get(frm, strName)
            Dim grid As Object = c("grdTaskDetails")
            ' Each case fills task row 1 and every destination field except the one its message
            ' names, so each Save stops at one check. The task checks come first: with all three
            ' fields blank the message is about having no task at all.
            For Each arrCase As String() In {
                    ({"Docs", "", "Local Network", "Source Path should not be balnk"}),
                    ({"", "/home/docs", "Local Network", "Task Name should not be blank"}),
                    ({"Docs", "/home/docs", "", "Please select Backup Type"}),
                    ({"", "", "", "You should enter atleast one task"}),
                    ({"Docs", "/home/docs", "Local Network", "Destination Folder for Local Network Backup should not be blank"}),
                    ({"Docs", "/home/docs", "FTP Server", "Port should not be blank for FTP Server backup"}),
                    ({"Docs", "/home/docs", "Amazon S3", "Bucket Name should not be blank for Amazon S3 backup"}),
                    ({"Docs", "/home/docs", "Google Drive", "Folder Name should not be balnk for Google Drive backup"})}
                grid(1, "TaskName") = arrCase(0)
                grid(1, "SourcePath") = arrCase(1)
                grid(1, "BackupType") = arrCase(2)
                c("txtFTPFolder").Text = "/upload" : c("txtFTPIPAddress").Text = "127.0.0.1" : c("txtFTPPassword").Text = "secret" : c("txtFTPUserName").Text = "backup"
                c("txtS3EndPoint").Text = "http://127.0.0.1:8733" : c("txtS3KeyID").Text = "key" : c("txtS3Secret").Text = "secret"
                c("txtGoogleDriveClientID").Text = "client" : c("txtGoogleDriveSecret").Text = "secret"
                Assert.Equal({arrCase(3)}, __Save(frm))
            Next
        End Using
        Assert.Equal(arrSaved, File.ReadAllBytes(ConfigFile))
    End Sub

    <Fact>
    Public Sub Save_WritesTheConfiguration_AndANewStartReadsItBack()
        Using frm As BackupUtility.Configuration = __OpenBehindTheCheck(__Config())
            Dim c = Function(strName As String) __Get(frm, strName)
            Dim grid As Object = c("grdTaskDetails")
            ' Row 0, two task rows and one blank row; Save stores only the two tasks.
            grid.Rows.Count = 4
            grid(1, "TaskName") = "Docs" : grid(1, "SourcePath") = "/home/docs" : grid(1, "BackupType") = "Local Network"
            grid(2, "TaskName") = "Pics" : grid(2, "SourcePath") = "/home/pics" : grid(2, "BackupType") = "Amazon S3"
            c("txtLocalDestinationFolder").Text = "/srv/backups"
            c("txtS3Bucket").Text = "nightly" : c("txtS3EndPoint").Text = "http://127.0.0.1:8733" : c("txtS3KeyID").Text = "key" : c("txtS3Secret").Text = "secret"
            c("cmbS3SSL").Text = "No"
            Assert.Equal({"Configuration Saved Successfully"}, __Save(frm))
        End Using

        ' A new instance reads the file back from disk, not the form's dataset.
        Dim objSaved As New AppConfiguration()
        Assert.Equal(2, objSaved.Configuration.Tables("TaskDetails").Rows.Count)
        Assert.Equal("Amazon S3", objSaved.Configuration.Tables("TaskDetails").Rows(1)("BackupType"))
        Using frm As BackupUtility.Configuration = __OpenBehindTheCheck(objSaved)
            Dim c = Function(strName As String) __Get(frm, strName)
            Dim grid As Object = c("grdTaskDetails")
            ' Reopened, the two saved tasks again sit between the top row and one blank row.
            Assert.Equal(4, grid.Rows.Count)
            Assert.Equal("Docs", grid(1, "TaskName"))
            Assert.Equal("/home/pics", grid(2, "SourcePath"))
            Assert.Equal("/srv/backups", c("txtLocalDestinationFolder").Text)
            Assert.Equal("nightly", c("txtS3Bucket").Text)
            Assert.Equal("No", c("cmbS3SSL").Text)
        End Using
    End Sub

End Class
