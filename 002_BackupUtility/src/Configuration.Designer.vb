<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Configuration
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Configuration))
        Me.pnlCompany = New System.Windows.Forms.Panel()
        Me.tbOptions = New System.Windows.Forms.TabControl()
        Me.tbLocal = New System.Windows.Forms.TabPage()
        Me.btnSelectFolder = New System.Windows.Forms.Button()
        Me.txtLocalDestinationFolder = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.tbFTP = New System.Windows.Forms.TabPage()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtFTPUserName = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtFTPPassword = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtFTPPort = New System.Windows.Forms.TextBox()
        Me.txtFTPIPAddress = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtFTPFolder = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tbAmazonS3 = New System.Windows.Forms.TabPage()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtS3Bucket = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtS3KeyID = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtS3Secret = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cmbS3SSL = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtS3EndPoint = New System.Windows.Forms.TextBox()
        Me.tbGoogleDrive = New System.Windows.Forms.TabPage()
        Me.txtGoogleDriveFolder = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtGoogleDriveSecret = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtGoogleDriveClientID = New System.Windows.Forms.TextBox()
        Me.tbTasks = New System.Windows.Forms.TabPage()
        Me.pnlSchedule = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.gbMonthly = New System.Windows.Forms.GroupBox()
        Me.cmbMonthWeek = New System.Windows.Forms.ComboBox()
        Me.cmbWeekDay = New System.Windows.Forms.ComboBox()
        Me.rdMonthWeek = New System.Windows.Forms.RadioButton()
        Me.udMonthDay = New System.Windows.Forms.NumericUpDown()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.rdMonthDay = New System.Windows.Forms.RadioButton()
        Me.chkMonth12 = New System.Windows.Forms.CheckBox()
        Me.chkMonth11 = New System.Windows.Forms.CheckBox()
        Me.chkMonth10 = New System.Windows.Forms.CheckBox()
        Me.chkMonth9 = New System.Windows.Forms.CheckBox()
        Me.chkMonth8 = New System.Windows.Forms.CheckBox()
        Me.chkMonth7 = New System.Windows.Forms.CheckBox()
        Me.chkMonth6 = New System.Windows.Forms.CheckBox()
        Me.chkMonth5 = New System.Windows.Forms.CheckBox()
        Me.chkMonth4 = New System.Windows.Forms.CheckBox()
        Me.chkMonth3 = New System.Windows.Forms.CheckBox()
        Me.chkMonth2 = New System.Windows.Forms.CheckBox()
        Me.chkMonth1 = New System.Windows.Forms.CheckBox()
        Me.gbWeekly = New System.Windows.Forms.GroupBox()
        Me.chkWDay6 = New System.Windows.Forms.CheckBox()
        Me.chkWDay5 = New System.Windows.Forms.CheckBox()
        Me.chkWDay4 = New System.Windows.Forms.CheckBox()
        Me.chkWDay3 = New System.Windows.Forms.CheckBox()
        Me.chkWDay2 = New System.Windows.Forms.CheckBox()
        Me.chkWDay1 = New System.Windows.Forms.CheckBox()
        Me.chkWDay0 = New System.Windows.Forms.CheckBox()
        Me.gbDaily = New System.Windows.Forms.GroupBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.cmbRepeat = New System.Windows.Forms.ComboBox()
        Me.udRepeat = New System.Windows.Forms.NumericUpDown()
        Me.chkRepeat = New System.Windows.Forms.CheckBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.udRepeatDays = New System.Windows.Forms.NumericUpDown()
        Me.lblRepeatDays = New System.Windows.Forms.Label()
        Me.dtpScheduleTime = New System.Windows.Forms.DateTimePicker()
        Me.cmbOccurance = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.grdTaskDetails = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.txtServerName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtTimeOut = New System.Windows.Forms.TextBox()
        Me.pnlSettings = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnLocal = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnTaskList = New System.Windows.Forms.Button()
        Me.btnGoogleDrive = New System.Windows.Forms.Button()
        Me.btnAmazonS3 = New System.Windows.Forms.Button()
        Me.btnFTP = New System.Windows.Forms.Button()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.pnlCompany.SuspendLayout()
        Me.tbOptions.SuspendLayout()
        Me.tbLocal.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.tbFTP.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.tbAmazonS3.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.tbGoogleDrive.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.tbTasks.SuspendLayout()
        Me.pnlSchedule.SuspendLayout()
        Me.gbMonthly.SuspendLayout()
        CType(Me.udMonthDay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbWeekly.SuspendLayout()
        Me.gbDaily.SuspendLayout()
        CType(Me.udRepeat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udRepeatDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel9.SuspendLayout()
        CType(Me.grdTaskDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSettings.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlCompany
        '
        Me.pnlCompany.BackColor = System.Drawing.Color.Transparent
        Me.pnlCompany.Controls.Add(Me.tbOptions)
        Me.pnlCompany.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCompany.Location = New System.Drawing.Point(181, 0)
        Me.pnlCompany.Name = "pnlCompany"
        Me.pnlCompany.Size = New System.Drawing.Size(810, 415)
        Me.pnlCompany.TabIndex = 34
        '
        'tbOptions
        '
        Me.tbOptions.Controls.Add(Me.tbLocal)
        Me.tbOptions.Controls.Add(Me.tbFTP)
        Me.tbOptions.Controls.Add(Me.tbAmazonS3)
        Me.tbOptions.Controls.Add(Me.tbGoogleDrive)
        Me.tbOptions.Controls.Add(Me.tbTasks)
        Me.tbOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbOptions.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbOptions.Location = New System.Drawing.Point(0, 0)
        Me.tbOptions.Margin = New System.Windows.Forms.Padding(0)
        Me.tbOptions.Name = "tbOptions"
        Me.tbOptions.Padding = New System.Drawing.Point(0, 0)
        Me.tbOptions.SelectedIndex = 0
        Me.tbOptions.Size = New System.Drawing.Size(810, 415)
        Me.tbOptions.TabIndex = 19
        '
        'tbLocal
        '
        Me.tbLocal.BackColor = System.Drawing.Color.Transparent
        Me.tbLocal.Controls.Add(Me.btnSelectFolder)
        Me.tbLocal.Controls.Add(Me.txtLocalDestinationFolder)
        Me.tbLocal.Controls.Add(Me.Label22)
        Me.tbLocal.Controls.Add(Me.Panel5)
        Me.tbLocal.Location = New System.Drawing.Point(4, 25)
        Me.tbLocal.Margin = New System.Windows.Forms.Padding(0)
        Me.tbLocal.Name = "tbLocal"
        Me.tbLocal.Size = New System.Drawing.Size(802, 386)
        Me.tbLocal.TabIndex = 0
        Me.tbLocal.Text = "Local/NetWork"
        '
        'btnSelectFolder
        '
        Me.btnSelectFolder.Location = New System.Drawing.Point(747, 61)
        Me.btnSelectFolder.Name = "btnSelectFolder"
        Me.btnSelectFolder.Size = New System.Drawing.Size(31, 23)
        Me.btnSelectFolder.TabIndex = 30
        Me.btnSelectFolder.Text = "..."
        Me.btnSelectFolder.UseVisualStyleBackColor = True
        '
        'txtLocalDestinationFolder
        '
        Me.txtLocalDestinationFolder.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(167, Byte), Integer))
        Me.txtLocalDestinationFolder.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLocalDestinationFolder.Location = New System.Drawing.Point(134, 61)
        Me.txtLocalDestinationFolder.Name = "txtLocalDestinationFolder"
        Me.txtLocalDestinationFolder.ReadOnly = True
        Me.txtLocalDestinationFolder.Size = New System.Drawing.Size(607, 23)
        Me.txtLocalDestinationFolder.TabIndex = 28
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label22.Location = New System.Drawing.Point(35, 62)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(93, 16)
        Me.Label22.TabIndex = 29
        Me.Label22.Text = "Destination :"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Label17)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(802, 40)
        Me.Panel5.TabIndex = 27
        '
        'Label17
        '
        Me.Label17.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label17.Font = New System.Drawing.Font("Verdana", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.DarkCyan
        Me.Label17.Location = New System.Drawing.Point(0, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(802, 40)
        Me.Label17.TabIndex = 13
        Me.Label17.Text = "Local / Network Settings"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbFTP
        '
        Me.tbFTP.BackColor = System.Drawing.Color.Transparent
        Me.tbFTP.Controls.Add(Me.Panel6)
        Me.tbFTP.Controls.Add(Me.txtFTPUserName)
        Me.tbFTP.Controls.Add(Me.Label4)
        Me.tbFTP.Controls.Add(Me.txtFTPPassword)
        Me.tbFTP.Controls.Add(Me.Label9)
        Me.tbFTP.Controls.Add(Me.Label5)
        Me.tbFTP.Controls.Add(Me.txtFTPPort)
        Me.tbFTP.Controls.Add(Me.txtFTPIPAddress)
        Me.tbFTP.Controls.Add(Me.Label7)
        Me.tbFTP.Controls.Add(Me.txtFTPFolder)
        Me.tbFTP.Controls.Add(Me.Label6)
        Me.tbFTP.Location = New System.Drawing.Point(4, 25)
        Me.tbFTP.Margin = New System.Windows.Forms.Padding(0)
        Me.tbFTP.Name = "tbFTP"
        Me.tbFTP.Size = New System.Drawing.Size(802, 386)
        Me.tbFTP.TabIndex = 1
        Me.tbFTP.Text = "FTP"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Label18)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(802, 40)
        Me.Panel6.TabIndex = 28
        '
        'Label18
        '
        Me.Label18.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label18.Font = New System.Drawing.Font("Verdana", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.DarkCyan
        Me.Label18.Location = New System.Drawing.Point(0, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(802, 40)
        Me.Label18.TabIndex = 13
        Me.Label18.Text = "FTP Settings"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtFTPUserName
        '
        Me.txtFTPUserName.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(167, Byte), Integer))
        Me.txtFTPUserName.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFTPUserName.Location = New System.Drawing.Point(134, 61)
        Me.txtFTPUserName.Name = "txtFTPUserName"
        Me.txtFTPUserName.Size = New System.Drawing.Size(276, 23)
        Me.txtFTPUserName.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(38, 61)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(89, 16)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "User Name :"
        '
        'txtFTPPassword
        '
        Me.txtFTPPassword.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(167, Byte), Integer))
        Me.txtFTPPassword.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFTPPassword.Location = New System.Drawing.Point(134, 96)
        Me.txtFTPPassword.Name = "txtFTPPassword"
        Me.txtFTPPassword.Size = New System.Drawing.Size(276, 23)
        Me.txtFTPPassword.TabIndex = 3
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(79, 203)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(46, 16)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Port :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(44, 96)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(81, 16)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Password :"
        '
        'txtFTPPort
        '
        Me.txtFTPPort.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(167, Byte), Integer))
        Me.txtFTPPort.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFTPPort.Location = New System.Drawing.Point(134, 202)
        Me.txtFTPPort.Name = "txtFTPPort"
        Me.txtFTPPort.Size = New System.Drawing.Size(100, 23)
        Me.txtFTPPort.TabIndex = 15
        '
        'txtFTPIPAddress
        '
        Me.txtFTPIPAddress.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(167, Byte), Integer))
        Me.txtFTPIPAddress.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFTPIPAddress.Location = New System.Drawing.Point(134, 131)
        Me.txtFTPIPAddress.Name = "txtFTPIPAddress"
        Me.txtFTPIPAddress.Size = New System.Drawing.Size(276, 23)
        Me.txtFTPIPAddress.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(38, 132)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(89, 16)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "IP Address :"
        '
        'txtFTPFolder
        '
        Me.txtFTPFolder.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(167, Byte), Integer))
        Me.txtFTPFolder.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFTPFolder.Location = New System.Drawing.Point(134, 168)
        Me.txtFTPFolder.Name = "txtFTPFolder"
        Me.txtFTPFolder.Size = New System.Drawing.Size(276, 23)
        Me.txtFTPFolder.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(66, 169)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(59, 16)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Folder :"
        '
        'tbAmazonS3
        '
        Me.tbAmazonS3.BackColor = System.Drawing.Color.Transparent
        Me.tbAmazonS3.Controls.Add(Me.Panel7)
        Me.tbAmazonS3.Controls.Add(Me.txtS3Bucket)
        Me.tbAmazonS3.Controls.Add(Me.Label16)
        Me.tbAmazonS3.Controls.Add(Me.txtS3KeyID)
        Me.tbAmazonS3.Controls.Add(Me.Label14)
        Me.tbAmazonS3.Controls.Add(Me.txtS3Secret)
        Me.tbAmazonS3.Controls.Add(Me.Label15)
        Me.tbAmazonS3.Controls.Add(Me.cmbS3SSL)
        Me.tbAmazonS3.Controls.Add(Me.Label10)
        Me.tbAmazonS3.Controls.Add(Me.Label8)
        Me.tbAmazonS3.Controls.Add(Me.txtS3EndPoint)
        Me.tbAmazonS3.Location = New System.Drawing.Point(4, 25)
        Me.tbAmazonS3.Margin = New System.Windows.Forms.Padding(0)
        Me.tbAmazonS3.Name = "tbAmazonS3"
        Me.tbAmazonS3.Size = New System.Drawing.Size(802, 386)
        Me.tbAmazonS3.TabIndex = 2
        Me.tbAmazonS3.Text = "Amazon S3"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Label19)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(0, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(802, 40)
        Me.Panel7.TabIndex = 28
        '
        'Label19
        '
        Me.Label19.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label19.Font = New System.Drawing.Font("Verdana", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.DarkCyan
        Me.Label19.Location = New System.Drawing.Point(0, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(802, 40)
        Me.Label19.TabIndex = 13
        Me.Label19.Text = "Amazon S3 Settings"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtS3Bucket
        '
        Me.txtS3Bucket.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(167, Byte), Integer))
        Me.txtS3Bucket.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtS3Bucket.Location = New System.Drawing.Point(134, 131)
        Me.txtS3Bucket.Name = "txtS3Bucket"
        Me.txtS3Bucket.Size = New System.Drawing.Size(276, 23)
        Me.txtS3Bucket.TabIndex = 26
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(67, 134)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(64, 16)
        Me.Label16.TabIndex = 25
        Me.Label16.Text = "Bucket :"
        '
        'txtS3KeyID
        '
        Me.txtS3KeyID.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(167, Byte), Integer))
        Me.txtS3KeyID.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtS3KeyID.Location = New System.Drawing.Point(134, 61)
        Me.txtS3KeyID.Name = "txtS3KeyID"
        Me.txtS3KeyID.Size = New System.Drawing.Size(276, 23)
        Me.txtS3KeyID.TabIndex = 21
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(69, 64)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(62, 16)
        Me.Label14.TabIndex = 22
        Me.Label14.Text = "Key ID :"
        '
        'txtS3Secret
        '
        Me.txtS3Secret.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(167, Byte), Integer))
        Me.txtS3Secret.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtS3Secret.Location = New System.Drawing.Point(134, 96)
        Me.txtS3Secret.Name = "txtS3Secret"
        Me.txtS3Secret.Size = New System.Drawing.Size(276, 23)
        Me.txtS3Secret.TabIndex = 24
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(68, 99)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(63, 16)
        Me.Label15.TabIndex = 23
        Me.Label15.Text = "Secret :"
        '
        'cmbS3SSL
        '
        Me.cmbS3SSL.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbS3SSL.FormattingEnabled = True
        Me.cmbS3SSL.Items.AddRange(New Object() {"No", "Yes"})
        Me.cmbS3SSL.Location = New System.Drawing.Point(134, 166)
        Me.cmbS3SSL.Name = "cmbS3SSL"
        Me.cmbS3SSL.Size = New System.Drawing.Size(79, 24)
        Me.cmbS3SSL.TabIndex = 20
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(58, 170)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(73, 16)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "Use SSL :"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(47, 206)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(81, 16)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "End Point :"
        '
        'txtS3EndPoint
        '
        Me.txtS3EndPoint.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(167, Byte), Integer))
        Me.txtS3EndPoint.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtS3EndPoint.Location = New System.Drawing.Point(134, 202)
        Me.txtS3EndPoint.Name = "txtS3EndPoint"
        Me.txtS3EndPoint.Size = New System.Drawing.Size(276, 23)
        Me.txtS3EndPoint.TabIndex = 15
        '
        'tbGoogleDrive
        '
        Me.tbGoogleDrive.BackColor = System.Drawing.Color.Transparent
        Me.tbGoogleDrive.Controls.Add(Me.txtGoogleDriveFolder)
        Me.tbGoogleDrive.Controls.Add(Me.Label11)
        Me.tbGoogleDrive.Controls.Add(Me.Panel8)
        Me.tbGoogleDrive.Controls.Add(Me.txtGoogleDriveSecret)
        Me.tbGoogleDrive.Controls.Add(Me.Label13)
        Me.tbGoogleDrive.Controls.Add(Me.Label12)
        Me.tbGoogleDrive.Controls.Add(Me.txtGoogleDriveClientID)
        Me.tbGoogleDrive.Location = New System.Drawing.Point(4, 25)
        Me.tbGoogleDrive.Margin = New System.Windows.Forms.Padding(0)
        Me.tbGoogleDrive.Name = "tbGoogleDrive"
        Me.tbGoogleDrive.Size = New System.Drawing.Size(802, 386)
        Me.tbGoogleDrive.TabIndex = 3
        Me.tbGoogleDrive.Text = "Google Drive"
        '
        'txtGoogleDriveFolder
        '
        Me.txtGoogleDriveFolder.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(167, Byte), Integer))
        Me.txtGoogleDriveFolder.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGoogleDriveFolder.Location = New System.Drawing.Point(134, 132)
        Me.txtGoogleDriveFolder.Name = "txtGoogleDriveFolder"
        Me.txtGoogleDriveFolder.Size = New System.Drawing.Size(311, 23)
        Me.txtGoogleDriveFolder.TabIndex = 30
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(28, 135)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(100, 16)
        Me.Label11.TabIndex = 29
        Me.Label11.Text = "Folder Name :"
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.Label20)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.Location = New System.Drawing.Point(0, 0)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(802, 40)
        Me.Panel8.TabIndex = 28
        '
        'Label20
        '
        Me.Label20.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label20.Font = New System.Drawing.Font("Verdana", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.DarkCyan
        Me.Label20.Location = New System.Drawing.Point(0, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(802, 40)
        Me.Label20.TabIndex = 13
        Me.Label20.Text = "Google Drive Settings"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtGoogleDriveSecret
        '
        Me.txtGoogleDriveSecret.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(167, Byte), Integer))
        Me.txtGoogleDriveSecret.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGoogleDriveSecret.Location = New System.Drawing.Point(134, 96)
        Me.txtGoogleDriveSecret.Name = "txtGoogleDriveSecret"
        Me.txtGoogleDriveSecret.Size = New System.Drawing.Size(311, 23)
        Me.txtGoogleDriveSecret.TabIndex = 5
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(65, 99)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(63, 16)
        Me.Label13.TabIndex = 4
        Me.Label13.Text = "Secret :"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(53, 64)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(75, 16)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "Client ID :"
        '
        'txtGoogleDriveClientID
        '
        Me.txtGoogleDriveClientID.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(167, Byte), Integer))
        Me.txtGoogleDriveClientID.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGoogleDriveClientID.Location = New System.Drawing.Point(134, 61)
        Me.txtGoogleDriveClientID.Name = "txtGoogleDriveClientID"
        Me.txtGoogleDriveClientID.Size = New System.Drawing.Size(311, 23)
        Me.txtGoogleDriveClientID.TabIndex = 1
        '
        'tbTasks
        '
        Me.tbTasks.Controls.Add(Me.Label27)
        Me.tbTasks.Controls.Add(Me.pnlSchedule)
        Me.tbTasks.Controls.Add(Me.Panel9)
        Me.tbTasks.Controls.Add(Me.grdTaskDetails)
        Me.tbTasks.Location = New System.Drawing.Point(4, 25)
        Me.tbTasks.Margin = New System.Windows.Forms.Padding(0)
        Me.tbTasks.Name = "tbTasks"
        Me.tbTasks.Size = New System.Drawing.Size(802, 386)
        Me.tbTasks.TabIndex = 4
        Me.tbTasks.Text = "Backup Tasks"
        Me.tbTasks.UseVisualStyleBackColor = True
        '
        'pnlSchedule
        '
        Me.pnlSchedule.Controls.Add(Me.btnClose)
        Me.pnlSchedule.Controls.Add(Me.gbMonthly)
        Me.pnlSchedule.Controls.Add(Me.gbWeekly)
        Me.pnlSchedule.Controls.Add(Me.gbDaily)
        Me.pnlSchedule.Controls.Add(Me.dtpScheduleTime)
        Me.pnlSchedule.Controls.Add(Me.cmbOccurance)
        Me.pnlSchedule.Controls.Add(Me.Label23)
        Me.pnlSchedule.Location = New System.Drawing.Point(19, 66)
        Me.pnlSchedule.Name = "pnlSchedule"
        Me.pnlSchedule.Size = New System.Drawing.Size(764, 285)
        Me.pnlSchedule.TabIndex = 29
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(71, Byte), Integer))
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(181, Byte), Integer), CType(CType(67, Byte), Integer))
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(594, 16)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(157, 35)
        Me.btnClose.TabIndex = 38
        Me.btnClose.Text = "  Save && Exit"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'gbMonthly
        '
        Me.gbMonthly.Controls.Add(Me.cmbMonthWeek)
        Me.gbMonthly.Controls.Add(Me.cmbWeekDay)
        Me.gbMonthly.Controls.Add(Me.rdMonthWeek)
        Me.gbMonthly.Controls.Add(Me.udMonthDay)
        Me.gbMonthly.Controls.Add(Me.Label26)
        Me.gbMonthly.Controls.Add(Me.rdMonthDay)
        Me.gbMonthly.Controls.Add(Me.chkMonth12)
        Me.gbMonthly.Controls.Add(Me.chkMonth11)
        Me.gbMonthly.Controls.Add(Me.chkMonth10)
        Me.gbMonthly.Controls.Add(Me.chkMonth9)
        Me.gbMonthly.Controls.Add(Me.chkMonth8)
        Me.gbMonthly.Controls.Add(Me.chkMonth7)
        Me.gbMonthly.Controls.Add(Me.chkMonth6)
        Me.gbMonthly.Controls.Add(Me.chkMonth5)
        Me.gbMonthly.Controls.Add(Me.chkMonth4)
        Me.gbMonthly.Controls.Add(Me.chkMonth3)
        Me.gbMonthly.Controls.Add(Me.chkMonth2)
        Me.gbMonthly.Controls.Add(Me.chkMonth1)
        Me.gbMonthly.Location = New System.Drawing.Point(335, 59)
        Me.gbMonthly.Name = "gbMonthly"
        Me.gbMonthly.Size = New System.Drawing.Size(416, 209)
        Me.gbMonthly.TabIndex = 26
        Me.gbMonthly.TabStop = False
        Me.gbMonthly.Text = "Monthly"
        '
        'cmbMonthWeek
        '
        Me.cmbMonthWeek.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMonthWeek.Enabled = False
        Me.cmbMonthWeek.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbMonthWeek.FormattingEnabled = True
        Me.cmbMonthWeek.Location = New System.Drawing.Point(296, 108)
        Me.cmbMonthWeek.Name = "cmbMonthWeek"
        Me.cmbMonthWeek.Size = New System.Drawing.Size(100, 22)
        Me.cmbMonthWeek.TabIndex = 101
        '
        'cmbWeekDay
        '
        Me.cmbWeekDay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWeekDay.Enabled = False
        Me.cmbWeekDay.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbWeekDay.FormattingEnabled = True
        Me.cmbWeekDay.Location = New System.Drawing.Point(296, 136)
        Me.cmbWeekDay.Name = "cmbWeekDay"
        Me.cmbWeekDay.Size = New System.Drawing.Size(100, 22)
        Me.cmbWeekDay.TabIndex = 100
        '
        'rdMonthWeek
        '
        Me.rdMonthWeek.AutoSize = True
        Me.rdMonthWeek.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdMonthWeek.Location = New System.Drawing.Point(241, 109)
        Me.rdMonthWeek.Name = "rdMonthWeek"
        Me.rdMonthWeek.Size = New System.Drawing.Size(49, 18)
        Me.rdMonthWeek.TabIndex = 99
        Me.rdMonthWeek.Text = "Th&e"
        Me.rdMonthWeek.UseVisualStyleBackColor = True
        '
        'udMonthDay
        '
        Me.udMonthDay.Location = New System.Drawing.Point(296, 23)
        Me.udMonthDay.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.udMonthDay.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udMonthDay.Name = "udMonthDay"
        Me.udMonthDay.Size = New System.Drawing.Size(49, 23)
        Me.udMonthDay.TabIndex = 98
        Me.udMonthDay.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(256, 57)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(111, 14)
        Me.Label26.TabIndex = 97
        Me.Label26.Text = "of the month(s)"
        '
        'rdMonthDay
        '
        Me.rdMonthDay.AutoSize = True
        Me.rdMonthDay.Checked = True
        Me.rdMonthDay.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdMonthDay.Location = New System.Drawing.Point(239, 25)
        Me.rdMonthDay.Name = "rdMonthDay"
        Me.rdMonthDay.Size = New System.Drawing.Size(51, 18)
        Me.rdMonthDay.TabIndex = 96
        Me.rdMonthDay.TabStop = True
        Me.rdMonthDay.Text = "&Day"
        Me.rdMonthDay.UseVisualStyleBackColor = True
        '
        'chkMonth12
        '
        Me.chkMonth12.AutoSize = True
        Me.chkMonth12.Location = New System.Drawing.Point(110, 173)
        Me.chkMonth12.Name = "chkMonth12"
        Me.chkMonth12.Size = New System.Drawing.Size(92, 20)
        Me.chkMonth12.TabIndex = 95
        Me.chkMonth12.Text = "December"
        Me.chkMonth12.UseVisualStyleBackColor = True
        '
        'chkMonth11
        '
        Me.chkMonth11.AutoSize = True
        Me.chkMonth11.Location = New System.Drawing.Point(110, 144)
        Me.chkMonth11.Name = "chkMonth11"
        Me.chkMonth11.Size = New System.Drawing.Size(92, 20)
        Me.chkMonth11.TabIndex = 94
        Me.chkMonth11.Text = "November"
        Me.chkMonth11.UseVisualStyleBackColor = True
        '
        'chkMonth10
        '
        Me.chkMonth10.AutoSize = True
        Me.chkMonth10.Location = New System.Drawing.Point(110, 115)
        Me.chkMonth10.Name = "chkMonth10"
        Me.chkMonth10.Size = New System.Drawing.Size(80, 20)
        Me.chkMonth10.TabIndex = 93
        Me.chkMonth10.Text = "October"
        Me.chkMonth10.UseVisualStyleBackColor = True
        '
        'chkMonth9
        '
        Me.chkMonth9.AutoSize = True
        Me.chkMonth9.Location = New System.Drawing.Point(110, 86)
        Me.chkMonth9.Name = "chkMonth9"
        Me.chkMonth9.Size = New System.Drawing.Size(98, 20)
        Me.chkMonth9.TabIndex = 92
        Me.chkMonth9.Text = "September"
        Me.chkMonth9.UseVisualStyleBackColor = True
        '
        'chkMonth8
        '
        Me.chkMonth8.AutoSize = True
        Me.chkMonth8.Location = New System.Drawing.Point(110, 57)
        Me.chkMonth8.Name = "chkMonth8"
        Me.chkMonth8.Size = New System.Drawing.Size(73, 20)
        Me.chkMonth8.TabIndex = 91
        Me.chkMonth8.Text = "August"
        Me.chkMonth8.UseVisualStyleBackColor = True
        '
        'chkMonth7
        '
        Me.chkMonth7.AutoSize = True
        Me.chkMonth7.Location = New System.Drawing.Point(110, 28)
        Me.chkMonth7.Name = "chkMonth7"
        Me.chkMonth7.Size = New System.Drawing.Size(52, 20)
        Me.chkMonth7.TabIndex = 90
        Me.chkMonth7.Text = "July"
        Me.chkMonth7.UseVisualStyleBackColor = True
        '
        'chkMonth6
        '
        Me.chkMonth6.AutoSize = True
        Me.chkMonth6.Location = New System.Drawing.Point(19, 173)
        Me.chkMonth6.Name = "chkMonth6"
        Me.chkMonth6.Size = New System.Drawing.Size(49, 20)
        Me.chkMonth6.TabIndex = 89
        Me.chkMonth6.Text = "Jun"
        Me.chkMonth6.UseVisualStyleBackColor = True
        '
        'chkMonth5
        '
        Me.chkMonth5.AutoSize = True
        Me.chkMonth5.Location = New System.Drawing.Point(19, 144)
        Me.chkMonth5.Name = "chkMonth5"
        Me.chkMonth5.Size = New System.Drawing.Size(54, 20)
        Me.chkMonth5.TabIndex = 88
        Me.chkMonth5.Text = "May"
        Me.chkMonth5.UseVisualStyleBackColor = True
        '
        'chkMonth4
        '
        Me.chkMonth4.AutoSize = True
        Me.chkMonth4.Location = New System.Drawing.Point(19, 115)
        Me.chkMonth4.Name = "chkMonth4"
        Me.chkMonth4.Size = New System.Drawing.Size(55, 20)
        Me.chkMonth4.TabIndex = 87
        Me.chkMonth4.Text = "April"
        Me.chkMonth4.UseVisualStyleBackColor = True
        '
        'chkMonth3
        '
        Me.chkMonth3.AutoSize = True
        Me.chkMonth3.Location = New System.Drawing.Point(19, 86)
        Me.chkMonth3.Name = "chkMonth3"
        Me.chkMonth3.Size = New System.Drawing.Size(67, 20)
        Me.chkMonth3.TabIndex = 86
        Me.chkMonth3.Text = "March"
        Me.chkMonth3.UseVisualStyleBackColor = True
        '
        'chkMonth2
        '
        Me.chkMonth2.AutoSize = True
        Me.chkMonth2.Location = New System.Drawing.Point(19, 57)
        Me.chkMonth2.Name = "chkMonth2"
        Me.chkMonth2.Size = New System.Drawing.Size(85, 20)
        Me.chkMonth2.TabIndex = 85
        Me.chkMonth2.Text = "February"
        Me.chkMonth2.UseVisualStyleBackColor = True
        '
        'chkMonth1
        '
        Me.chkMonth1.AutoSize = True
        Me.chkMonth1.Location = New System.Drawing.Point(19, 28)
        Me.chkMonth1.Name = "chkMonth1"
        Me.chkMonth1.Size = New System.Drawing.Size(78, 20)
        Me.chkMonth1.TabIndex = 84
        Me.chkMonth1.Text = "January"
        Me.chkMonth1.UseVisualStyleBackColor = True
        '
        'gbWeekly
        '
        Me.gbWeekly.Controls.Add(Me.chkWDay6)
        Me.gbWeekly.Controls.Add(Me.chkWDay5)
        Me.gbWeekly.Controls.Add(Me.chkWDay4)
        Me.gbWeekly.Controls.Add(Me.chkWDay3)
        Me.gbWeekly.Controls.Add(Me.chkWDay2)
        Me.gbWeekly.Controls.Add(Me.chkWDay1)
        Me.gbWeekly.Controls.Add(Me.chkWDay0)
        Me.gbWeekly.Location = New System.Drawing.Point(222, 59)
        Me.gbWeekly.Name = "gbWeekly"
        Me.gbWeekly.Size = New System.Drawing.Size(100, 209)
        Me.gbWeekly.TabIndex = 25
        Me.gbWeekly.TabStop = False
        Me.gbWeekly.Text = "Weekly"
        '
        'chkWDay6
        '
        Me.chkWDay6.AutoSize = True
        Me.chkWDay6.Location = New System.Drawing.Point(18, 179)
        Me.chkWDay6.Name = "chkWDay6"
        Me.chkWDay6.Size = New System.Drawing.Size(50, 20)
        Me.chkWDay6.TabIndex = 105
        Me.chkWDay6.Tag = "0"
        Me.chkWDay6.Text = "Sat"
        Me.chkWDay6.UseVisualStyleBackColor = True
        '
        'chkWDay5
        '
        Me.chkWDay5.AutoSize = True
        Me.chkWDay5.Location = New System.Drawing.Point(18, 153)
        Me.chkWDay5.Name = "chkWDay5"
        Me.chkWDay5.Size = New System.Drawing.Size(43, 20)
        Me.chkWDay5.TabIndex = 104
        Me.chkWDay5.Tag = "0"
        Me.chkWDay5.Text = "Fri"
        Me.chkWDay5.UseVisualStyleBackColor = True
        '
        'chkWDay4
        '
        Me.chkWDay4.AutoSize = True
        Me.chkWDay4.Location = New System.Drawing.Point(18, 127)
        Me.chkWDay4.Name = "chkWDay4"
        Me.chkWDay4.Size = New System.Drawing.Size(52, 20)
        Me.chkWDay4.TabIndex = 103
        Me.chkWDay4.Tag = "0"
        Me.chkWDay4.Text = "Thu"
        Me.chkWDay4.UseVisualStyleBackColor = True
        '
        'chkWDay3
        '
        Me.chkWDay3.AutoSize = True
        Me.chkWDay3.Location = New System.Drawing.Point(18, 101)
        Me.chkWDay3.Name = "chkWDay3"
        Me.chkWDay3.Size = New System.Drawing.Size(55, 20)
        Me.chkWDay3.TabIndex = 102
        Me.chkWDay3.Tag = "0"
        Me.chkWDay3.Text = "Wed"
        Me.chkWDay3.UseVisualStyleBackColor = True
        '
        'chkWDay2
        '
        Me.chkWDay2.AutoSize = True
        Me.chkWDay2.Location = New System.Drawing.Point(18, 75)
        Me.chkWDay2.Name = "chkWDay2"
        Me.chkWDay2.Size = New System.Drawing.Size(51, 20)
        Me.chkWDay2.TabIndex = 101
        Me.chkWDay2.Tag = "0"
        Me.chkWDay2.Text = "Tue"
        Me.chkWDay2.UseVisualStyleBackColor = True
        '
        'chkWDay1
        '
        Me.chkWDay1.AutoSize = True
        Me.chkWDay1.Location = New System.Drawing.Point(18, 49)
        Me.chkWDay1.Name = "chkWDay1"
        Me.chkWDay1.Size = New System.Drawing.Size(54, 20)
        Me.chkWDay1.TabIndex = 100
        Me.chkWDay1.Tag = "0"
        Me.chkWDay1.Text = "Mon"
        Me.chkWDay1.UseVisualStyleBackColor = True
        '
        'chkWDay0
        '
        Me.chkWDay0.AutoSize = True
        Me.chkWDay0.Location = New System.Drawing.Point(18, 25)
        Me.chkWDay0.Name = "chkWDay0"
        Me.chkWDay0.Size = New System.Drawing.Size(52, 20)
        Me.chkWDay0.TabIndex = 99
        Me.chkWDay0.Tag = "0"
        Me.chkWDay0.Text = "Sun"
        Me.chkWDay0.UseVisualStyleBackColor = True
        '
        'gbDaily
        '
        Me.gbDaily.Controls.Add(Me.Label25)
        Me.gbDaily.Controls.Add(Me.cmbRepeat)
        Me.gbDaily.Controls.Add(Me.udRepeat)
        Me.gbDaily.Controls.Add(Me.chkRepeat)
        Me.gbDaily.Controls.Add(Me.Label24)
        Me.gbDaily.Controls.Add(Me.udRepeatDays)
        Me.gbDaily.Controls.Add(Me.lblRepeatDays)
        Me.gbDaily.Location = New System.Drawing.Point(12, 59)
        Me.gbDaily.Name = "gbDaily"
        Me.gbDaily.Size = New System.Drawing.Size(198, 209)
        Me.gbDaily.TabIndex = 24
        Me.gbDaily.TabStop = False
        Me.gbDaily.Text = "Daily"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(7, 87)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(61, 16)
        Me.Label25.TabIndex = 88
        Me.Label25.Text = "Every : "
        '
        'cmbRepeat
        '
        Me.cmbRepeat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRepeat.Enabled = False
        Me.cmbRepeat.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbRepeat.FormattingEnabled = True
        Me.cmbRepeat.Location = New System.Drawing.Point(73, 118)
        Me.cmbRepeat.Name = "cmbRepeat"
        Me.cmbRepeat.Size = New System.Drawing.Size(108, 22)
        Me.cmbRepeat.TabIndex = 87
        '
        'udRepeat
        '
        Me.udRepeat.Enabled = False
        Me.udRepeat.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.udRepeat.Location = New System.Drawing.Point(73, 84)
        Me.udRepeat.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.udRepeat.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udRepeat.Name = "udRepeat"
        Me.udRepeat.Size = New System.Drawing.Size(56, 22)
        Me.udRepeat.TabIndex = 86
        Me.udRepeat.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkRepeat
        '
        Me.chkRepeat.AutoSize = True
        Me.chkRepeat.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRepeat.Location = New System.Drawing.Point(10, 57)
        Me.chkRepeat.Name = "chkRepeat"
        Me.chkRepeat.Size = New System.Drawing.Size(103, 18)
        Me.chkRepeat.TabIndex = 84
        Me.chkRepeat.Text = "Repeat Task"
        Me.chkRepeat.UseVisualStyleBackColor = True
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(134, 25)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(51, 16)
        Me.Label24.TabIndex = 5
        Me.Label24.Text = "day(s)"
        '
        'udRepeatDays
        '
        Me.udRepeatDays.Location = New System.Drawing.Point(74, 22)
        Me.udRepeatDays.Maximum = New Decimal(New Integer() {365, 0, 0, 0})
        Me.udRepeatDays.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udRepeatDays.Name = "udRepeatDays"
        Me.udRepeatDays.Size = New System.Drawing.Size(56, 23)
        Me.udRepeatDays.TabIndex = 4
        Me.udRepeatDays.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblRepeatDays
        '
        Me.lblRepeatDays.AutoSize = True
        Me.lblRepeatDays.Location = New System.Drawing.Point(7, 24)
        Me.lblRepeatDays.Name = "lblRepeatDays"
        Me.lblRepeatDays.Size = New System.Drawing.Size(61, 16)
        Me.lblRepeatDays.TabIndex = 3
        Me.lblRepeatDays.Text = "Every : "
        '
        'dtpScheduleTime
        '
        Me.dtpScheduleTime.CustomFormat = "dd-MMM-yyyy HH:mm:ss"
        Me.dtpScheduleTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpScheduleTime.Location = New System.Drawing.Point(226, 28)
        Me.dtpScheduleTime.Name = "dtpScheduleTime"
        Me.dtpScheduleTime.Size = New System.Drawing.Size(200, 23)
        Me.dtpScheduleTime.TabIndex = 23
        '
        'cmbOccurance
        '
        Me.cmbOccurance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOccurance.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbOccurance.FormattingEnabled = True
        Me.cmbOccurance.Items.AddRange(New Object() {"No", "Yes"})
        Me.cmbOccurance.Location = New System.Drawing.Point(101, 28)
        Me.cmbOccurance.Name = "cmbOccurance"
        Me.cmbOccurance.Size = New System.Drawing.Size(104, 24)
        Me.cmbOccurance.TabIndex = 22
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label23.Location = New System.Drawing.Point(25, 32)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(51, 16)
        Me.Label23.TabIndex = 21
        Me.Label23.Text = "Type :"
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.Label21)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel9.Location = New System.Drawing.Point(0, 0)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(802, 40)
        Me.Panel9.TabIndex = 28
        '
        'Label21
        '
        Me.Label21.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label21.Font = New System.Drawing.Font("Verdana", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.DarkCyan
        Me.Label21.Location = New System.Drawing.Point(0, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(802, 40)
        Me.Label21.TabIndex = 13
        Me.Label21.Text = "Backup Tasks"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grdTaskDetails
        '
        Me.grdTaskDetails.BackColor = System.Drawing.Color.White
        Me.grdTaskDetails.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.grdTaskDetails.Cursor = System.Windows.Forms.Cursors.Default
        Me.grdTaskDetails.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdTaskDetails.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grdTaskDetails.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.grdTaskDetails.Location = New System.Drawing.Point(12, 57)
        Me.grdTaskDetails.Name = "grdTaskDetails"
        Me.grdTaskDetails.Rows.Count = 1
        Me.grdTaskDetails.Rows.DefaultSize = 20
        Me.grdTaskDetails.Size = New System.Drawing.Size(782, 305)
        Me.grdTaskDetails.StyleInfo = resources.GetString("grdTaskDetails.StyleInfo")
        Me.grdTaskDetails.TabIndex = 10
        '
        'txtPort
        '
        Me.txtPort.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPort.Location = New System.Drawing.Point(268, 46)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(186, 23)
        Me.txtPort.TabIndex = 1
        '
        'txtServerName
        '
        Me.txtServerName.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtServerName.Location = New System.Drawing.Point(268, 13)
        Me.txtServerName.Name = "txtServerName"
        Me.txtServerName.Size = New System.Drawing.Size(186, 23)
        Me.txtServerName.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(201, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Port :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(185, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Server :"
        '
        'txtTimeOut
        '
        Me.txtTimeOut.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTimeOut.Location = New System.Drawing.Point(268, 79)
        Me.txtTimeOut.Name = "txtTimeOut"
        Me.txtTimeOut.Size = New System.Drawing.Size(186, 23)
        Me.txtTimeOut.TabIndex = 2
        '
        'pnlSettings
        '
        Me.pnlSettings.Controls.Add(Me.Label3)
        Me.pnlSettings.Controls.Add(Me.Label2)
        Me.pnlSettings.Controls.Add(Me.Label1)
        Me.pnlSettings.Controls.Add(Me.txtTimeOut)
        Me.pnlSettings.Controls.Add(Me.txtPort)
        Me.pnlSettings.Controls.Add(Me.txtServerName)
        Me.pnlSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSettings.Location = New System.Drawing.Point(181, 0)
        Me.pnlSettings.Name = "pnlSettings"
        Me.pnlSettings.Size = New System.Drawing.Size(810, 415)
        Me.pnlSettings.TabIndex = 33
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(79, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Timeout (Mileseconds) :"
        '
        'btnLocal
        '
        Me.btnLocal.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnLocal.FlatAppearance.BorderSize = 0
        Me.btnLocal.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(181, Byte), Integer), CType(CType(67, Byte), Integer))
        Me.btnLocal.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLocal.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLocal.ForeColor = System.Drawing.Color.White
        Me.btnLocal.Image = CType(resources.GetObject("btnLocal.Image"), System.Drawing.Image)
        Me.btnLocal.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnLocal.Location = New System.Drawing.Point(0, 160)
        Me.btnLocal.Name = "btnLocal"
        Me.btnLocal.Size = New System.Drawing.Size(181, 35)
        Me.btnLocal.TabIndex = 27
        Me.btnLocal.Text = "  Local"
        Me.btnLocal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnLocal.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnLocal.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(71, Byte), Integer))
        Me.Panel1.Controls.Add(Me.btnExit)
        Me.Panel1.Controls.Add(Me.btnSave)
        Me.Panel1.Controls.Add(Me.btnTaskList)
        Me.Panel1.Controls.Add(Me.btnGoogleDrive)
        Me.Panel1.Controls.Add(Me.btnAmazonS3)
        Me.Panel1.Controls.Add(Me.btnFTP)
        Me.Panel1.Controls.Add(Me.btnLocal)
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(181, 415)
        Me.Panel1.TabIndex = 32
        '
        'btnExit
        '
        Me.btnExit.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnExit.FlatAppearance.BorderSize = 0
        Me.btnExit.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(181, Byte), Integer), CType(CType(67, Byte), Integer))
        Me.btnExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExit.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.ForeColor = System.Drawing.Color.White
        Me.btnExit.Image = CType(resources.GetObject("btnExit.Image"), System.Drawing.Image)
        Me.btnExit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExit.Location = New System.Drawing.Point(0, 370)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(181, 35)
        Me.btnExit.TabIndex = 37
        Me.btnExit.Text = "  Exit"
        Me.btnExit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(71, Byte), Integer))
        Me.btnSave.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(181, Byte), Integer), CType(CType(67, Byte), Integer))
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.Location = New System.Drawing.Point(0, 335)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(181, 35)
        Me.btnSave.TabIndex = 36
        Me.btnSave.Text = "  Save"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnTaskList
        '
        Me.btnTaskList.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnTaskList.FlatAppearance.BorderSize = 0
        Me.btnTaskList.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(181, Byte), Integer), CType(CType(67, Byte), Integer))
        Me.btnTaskList.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTaskList.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTaskList.ForeColor = System.Drawing.Color.White
        Me.btnTaskList.Image = CType(resources.GetObject("btnTaskList.Image"), System.Drawing.Image)
        Me.btnTaskList.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTaskList.Location = New System.Drawing.Point(0, 300)
        Me.btnTaskList.Name = "btnTaskList"
        Me.btnTaskList.Size = New System.Drawing.Size(181, 35)
        Me.btnTaskList.TabIndex = 35
        Me.btnTaskList.Text = "  Backup Tasks"
        Me.btnTaskList.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTaskList.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnTaskList.UseVisualStyleBackColor = True
        '
        'btnGoogleDrive
        '
        Me.btnGoogleDrive.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnGoogleDrive.FlatAppearance.BorderSize = 0
        Me.btnGoogleDrive.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(181, Byte), Integer), CType(CType(67, Byte), Integer))
        Me.btnGoogleDrive.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGoogleDrive.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGoogleDrive.ForeColor = System.Drawing.Color.White
        Me.btnGoogleDrive.Image = CType(resources.GetObject("btnGoogleDrive.Image"), System.Drawing.Image)
        Me.btnGoogleDrive.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnGoogleDrive.Location = New System.Drawing.Point(0, 265)
        Me.btnGoogleDrive.Name = "btnGoogleDrive"
        Me.btnGoogleDrive.Size = New System.Drawing.Size(181, 35)
        Me.btnGoogleDrive.TabIndex = 34
        Me.btnGoogleDrive.Text = "  Google Drive"
        Me.btnGoogleDrive.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnGoogleDrive.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnGoogleDrive.UseVisualStyleBackColor = True
        '
        'btnAmazonS3
        '
        Me.btnAmazonS3.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnAmazonS3.FlatAppearance.BorderSize = 0
        Me.btnAmazonS3.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(181, Byte), Integer), CType(CType(67, Byte), Integer))
        Me.btnAmazonS3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAmazonS3.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAmazonS3.ForeColor = System.Drawing.Color.White
        Me.btnAmazonS3.Image = CType(resources.GetObject("btnAmazonS3.Image"), System.Drawing.Image)
        Me.btnAmazonS3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAmazonS3.Location = New System.Drawing.Point(0, 230)
        Me.btnAmazonS3.Name = "btnAmazonS3"
        Me.btnAmazonS3.Size = New System.Drawing.Size(181, 35)
        Me.btnAmazonS3.TabIndex = 33
        Me.btnAmazonS3.Text = "  Amazon S3"
        Me.btnAmazonS3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAmazonS3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAmazonS3.UseVisualStyleBackColor = True
        '
        'btnFTP
        '
        Me.btnFTP.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnFTP.FlatAppearance.BorderSize = 0
        Me.btnFTP.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(181, Byte), Integer), CType(CType(67, Byte), Integer))
        Me.btnFTP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFTP.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFTP.ForeColor = System.Drawing.Color.White
        Me.btnFTP.Image = CType(resources.GetObject("btnFTP.Image"), System.Drawing.Image)
        Me.btnFTP.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFTP.Location = New System.Drawing.Point(0, 195)
        Me.btnFTP.Name = "btnFTP"
        Me.btnFTP.Size = New System.Drawing.Size(181, 35)
        Me.btnFTP.TabIndex = 32
        Me.btnFTP.Text = "  FTP"
        Me.btnFTP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFTP.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnFTP.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 117)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(181, 43)
        Me.Panel4.TabIndex = 26
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Panel2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(181, 117)
        Me.Panel3.TabIndex = 25
        '
        'Panel2
        '
        Me.Panel2.BackgroundImage = CType(resources.GetObject("Panel2.BackgroundImage"), System.Drawing.Image)
        Me.Panel2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel2.Location = New System.Drawing.Point(36, 12)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(97, 90)
        Me.Panel2.TabIndex = 24
        '
        'Label27
        '
        Me.Label27.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label27.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.ForeColor = System.Drawing.Color.Green
        Me.Label27.Location = New System.Drawing.Point(0, 362)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(802, 24)
        Me.Label27.TabIndex = 30
        Me.Label27.Text = "Press F2 to select Source Path"
        '
        'Configuration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(991, 415)
        Me.Controls.Add(Me.pnlCompany)
        Me.Controls.Add(Me.pnlSettings)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Configuration"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Backup Configuration Utility"
        Me.pnlCompany.ResumeLayout(False)
        Me.tbOptions.ResumeLayout(False)
        Me.tbLocal.ResumeLayout(False)
        Me.tbLocal.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.tbFTP.ResumeLayout(False)
        Me.tbFTP.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.tbAmazonS3.ResumeLayout(False)
        Me.tbAmazonS3.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.tbGoogleDrive.ResumeLayout(False)
        Me.tbGoogleDrive.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.tbTasks.ResumeLayout(False)
        Me.pnlSchedule.ResumeLayout(False)
        Me.pnlSchedule.PerformLayout()
        Me.gbMonthly.ResumeLayout(False)
        Me.gbMonthly.PerformLayout()
        CType(Me.udMonthDay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbWeekly.ResumeLayout(False)
        Me.gbWeekly.PerformLayout()
        Me.gbDaily.ResumeLayout(False)
        Me.gbDaily.PerformLayout()
        CType(Me.udRepeat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udRepeatDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel9.ResumeLayout(False)
        CType(Me.grdTaskDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSettings.ResumeLayout(False)
        Me.pnlSettings.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlCompany As System.Windows.Forms.Panel
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents txtServerName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtTimeOut As System.Windows.Forms.TextBox
    Friend WithEvents pnlSettings As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnLocal As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents txtFTPPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtFTPUserName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtFTPFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtFTPIPAddress As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtFTPPort As System.Windows.Forms.TextBox
    Friend WithEvents tbOptions As System.Windows.Forms.TabControl
    Friend WithEvents tbLocal As System.Windows.Forms.TabPage
    Friend WithEvents tbFTP As System.Windows.Forms.TabPage
    Friend WithEvents tbAmazonS3 As System.Windows.Forms.TabPage
    Friend WithEvents tbGoogleDrive As System.Windows.Forms.TabPage
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnTaskList As System.Windows.Forms.Button
    Friend WithEvents btnGoogleDrive As System.Windows.Forms.Button
    Friend WithEvents btnAmazonS3 As System.Windows.Forms.Button
    Friend WithEvents btnFTP As System.Windows.Forms.Button
    Friend WithEvents tbTasks As System.Windows.Forms.TabPage
    Friend WithEvents grdTaskDetails As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cmbS3SSL As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtS3EndPoint As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtGoogleDriveClientID As System.Windows.Forms.TextBox
    Friend WithEvents txtGoogleDriveSecret As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtS3KeyID As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtS3Secret As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtS3Bucket As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents txtLocalDestinationFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents pnlSchedule As System.Windows.Forms.Panel
    Friend WithEvents dtpScheduleTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents cmbOccurance As System.Windows.Forms.ComboBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents gbDaily As System.Windows.Forms.GroupBox
    Friend WithEvents gbMonthly As System.Windows.Forms.GroupBox
    Friend WithEvents gbWeekly As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents udRepeatDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblRepeatDays As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents cmbRepeat As System.Windows.Forms.ComboBox
    Friend WithEvents udRepeat As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkRepeat As System.Windows.Forms.CheckBox
    Friend WithEvents chkWDay6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkWDay5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkWDay4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkWDay3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkWDay2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkWDay1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkWDay0 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth12 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth11 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth10 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth9 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth8 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth7 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth1 As System.Windows.Forms.CheckBox
    Friend WithEvents udMonthDay As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents rdMonthDay As System.Windows.Forms.RadioButton
    Friend WithEvents cmbMonthWeek As System.Windows.Forms.ComboBox
    Friend WithEvents cmbWeekDay As System.Windows.Forms.ComboBox
    Friend WithEvents rdMonthWeek As System.Windows.Forms.RadioButton
    Friend WithEvents btnSelectFolder As System.Windows.Forms.Button
    Friend WithEvents txtGoogleDriveFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
End Class
