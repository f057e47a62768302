Imports BackupLib.AutoBackup.Core

''' <summary>
''' MailClient against the SMTP server that scripts/test.sh starts on 127.0.0.1:2525 (aiosmtpd,
''' keeping each message it receives in the maildir beside the tests).
''' </summary>
Public Class MailTests

    Private Const SmtpPort As Integer = 2525
    ''' <summary>
    ''' Each message the server receives is a separate file in this folder.
    ''' </summary>
    Private ReadOnly __strMailDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "maildir", "new")

    ''' <summary>
    ''' xUnit makes a new instance for each test, so clearing here leaves only the current test's
    ''' messages.
    ''' </summary>
    Public Sub New()
        If Directory.Exists(__strMailDir) Then
            For Each strFile As String In Directory.GetFiles(__strMailDir)
                File.Delete(strFile)
            Next
        End If
    End Sub

    Private Function ReceivedMessages() As String()
        Return Directory.GetFiles(__strMailDir).Select(Function(f) File.ReadAllText(f)).ToArray()
    End Function

    ''' <summary>
    ''' Runs a send that fails, closing any message box shown for the failure (modal under Xvfb);
    ''' returns how many boxes were shown.
    ''' </summary>
    Private Function ClosingMessageBoxes(ByVal Send As Action) As Integer
        ' Counts every form the closer thread finds open and closes.
        Dim intShown As Integer = 0
        Dim blnDone As Boolean = False
        Dim objCloser As New Threading.Thread(
            Sub()
                Do Until blnDone
                    ' Each open form is closed through Invoke on its own thread, and the loop
                    ' polls every 50 ms until the send is over.
                    For Each frmBox As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().ToArray()
                        intShown += 1
                        frmBox.Invoke(Sub() frmBox.Close())
                    Next
                    Threading.Thread.Sleep(50)
                Loop
            End Sub)
        objCloser.Start()
        Try
            Send()
        Finally
            ' Set in Finally, so the closer thread stops and is joined even if the send throws.
            blnDone = True
            objCloser.Join()
        End Try
        Return intShown
    End Function

    <Fact>
    Public Sub SendEmail_DeliversToOneRecipientWithCcAndAttachment()
        Dim strAttachment As String = Path.Combine(NewTempFolder(), "report.txt")
        File.WriteAllText(strAttachment, "backup report")
        Dim objMail As New MailClient()
        Assert.True(objMail.SendEmail("127.0.0.1", "backup@example.com", "Auto Backup", "ops@example.com", "Ops", "secret", SmtpPort, "", "boss@example.com", "Backup done", "<b>done</b>", strAttachment))

        Dim strMessage As String = Assert.Single(ReceivedMessages())
        ' The server lists each message's envelope recipients in X-RcptTo, so the cc address
        ' travels with the main one.
        Assert.Contains("X-RcptTo: ops@example.com, boss@example.com", strMessage)
        Assert.Contains("From: ""Auto Backup"" <backup@example.com>", strMessage)
        Assert.Contains("Subject: Backup done", strMessage)
        Assert.Contains("filename=report.txt", strMessage)
        ' The attachment's content is sent Base64-encoded.
        Assert.Contains(Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("backup report")), strMessage)
        Assert.Equal("", objMail.Log)
        ' The attachment is let go once sent, and the next mail without attachments carries none.
        Using fsAttachment As New FileStream(strAttachment, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        End Using
        ' With "SSPL" in place of a file path, this mail must carry no attachment.
        Assert.True(objMail.SendEmail("127.0.0.1", "backup@example.com", "Auto Backup", "ops@example.com", "Ops", "secret", SmtpPort, "", "", "Backup again", "done", "SSPL"))
        Assert.DoesNotContain("filename=report.txt", ReceivedMessages().Single(Function(m) m.Contains("Subject: Backup again")))
    End Sub

    <Fact>
    Public Sub SendEmail_SendsOneMessageToEachOfSeveralRecipients()
        Dim objMail As New MailClient()
        ' Addresses and names are split on ";"; each main recipient gets their own message, and
        ' both cc addresses go on each.
        Assert.True(objMail.SendEmail("127.0.0.1", "backup@example.com", "Auto Backup", "ops@example.com;admin@example.com", "Ops;Admin", "secret", SmtpPort, "no", "boss@example.com;audit@example.com", "Backup done", "done", "SSPL"))

        ' The recipient lists are sorted, so the order in which messages arrive does not matter.
        Dim strRecipients As String() = ReceivedMessages().Select(Function(m) Text.RegularExpressions.Regex.Match(m, "X-RcptTo: (.*)").Groups(1).Value.Trim()).OrderBy(Function(r) r).ToArray()
        Assert.Equal({"admin@example.com, boss@example.com, audit@example.com", "ops@example.com, boss@example.com, audit@example.com"}, strRecipients)
    End Sub

    <Fact>
    Public Sub SendEmail_FailedSendsAreLoggedAndReported()
        Dim strLogFolder As String = AppDomain.CurrentDomain.BaseDirectory
        ' Logs already present are noted so that the one this send writes can be picked out.
        Dim strOldLogs As String() = Directory.GetFiles(strLogFolder, "*.log")
        Dim objMail As New MailClient()
        Dim blnSent As Boolean = True
        ' An address that cannot be parsed makes the send fail; zero means no message box was
        ' shown for it.
        Assert.Equal(0, ClosingMessageBoxes(Sub() blnSent = objMail.SendEmail("127.0.0.1", "backup@example.com", "Auto Backup", "not an address", "Ops", "secret", SmtpPort, "no", "", "Backup done", "done", "SSPL")))
        Assert.False(blnSent)
        Assert.StartsWith("ERROR: Send email via Web failed. Method: SingleEmail, Parameters: not an address", objMail.Log)
        ' The log holds the error together with a stack trace from System.Net.Mail.
        Assert.Contains("at System.Net.Mail.", objMail.Log)
        Dim strLog As String = Assert.Single(Directory.GetFiles(strLogFolder, "*.log").Except(strOldLogs))
        Assert.Equal(objMail.Log, File.ReadAllText(strLog))
        ' Removed so that the second part finds only its own new log.
        File.Delete(strLog)

        ' With several recipients a failed one is logged and reported, and the others still get the message.
        objMail = New MailClient()
        ' A comma-separated list goes through the MultipleEmail path; the bad address fails, yet
        ' the valid one is still sent.
        Assert.Equal(0, ClosingMessageBoxes(Sub() blnSent = objMail.SendEmail("127.0.0.1", "backup@example.com", "Auto Backup", "not an address,ops@example.com", "Ops", "secret", SmtpPort, "no", "", "Backup done", "done", "SSPL")))
        Assert.False(blnSent)
        Assert.StartsWith("ERROR: Send email via Web failed. Method: MultipleEmail", objMail.Log)
        Assert.Contains("X-RcptTo: ops@example.com", Assert.Single(ReceivedMessages()))
        File.Delete(Assert.Single(Directory.GetFiles(strLogFolder, "*.log").Except(strOldLogs)))
    End Sub

End Class
