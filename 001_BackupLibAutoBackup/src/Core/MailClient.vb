Imports System.Net
Imports System.Net.Mail
Imports System.Text

Namespace Core
''' <summary>
''' Sends HTML mail over SMTP and keeps a log of the most recent SendEmail call. The Log property
''' reads that log, and SendEmail also writes it to a file next to the application whenever it holds
''' any text.
''' </summary>
Public Class MailClient
    ''' <summary>
    ''' Holds Nothing until the first SendEmail call, and Log reports that as an empty string; each
    ''' SendEmail call replaces it.
    ''' </summary>
    Private __sbLogText As StringBuilder
    ''' <summary>
    ''' Paths for the current send, set by SendEmail and read by __SendSMTPMail for every
    ''' recipient's message; Nothing means no attachments.
    ''' </summary>
    Private __arrAttachments As String()

    Public ReadOnly Property Log As String
        Get
            If __sbLogText Is Nothing Then
                Return ""
            Else
                Return __sbLogText.ToString
            End If
        End Get
    End Property

    Public Sub New()
        __sbLogText = Nothing
    End Sub

    Public Sub New(ByVal Settings As DataTable, ByVal ProxySettings As DataTable)
        __sbLogText = Nothing
    End Sub

    ''' <summary>
    ''' Returns True only when every recipient was sent to; otherwise it returns False, including
    ''' when the catch runs and the function falls through to the default Boolean value.
    ''' </summary>
    Public Function SendEmail(ByVal MailServer As String, ByVal FromEmail As String, ByVal FromName As String,
           ByVal ToEmail As String, ByVal ToName As String, ByVal Password As String, ByVal Port As Integer, ByVal Secure As String, ByVal CCMail As String, ByVal Subject As String, ByVal Message As String,
           ByVal Attachments As String) As Boolean
        Try
            __arrAttachments = Nothing
            ' The marker "SSPL" means no attachments; any other value is split on commas, so
            ' "a.pdf,b.txt" gives two paths.
            If Attachments <> "SSPL" Then
                __arrAttachments = Attachments.Split(","c)
            End If

            ' A new buffer per call keeps Log and the log file limited to this send; it must exist
            ' before __SendEmail because AppendLog appends to it.
            __sbLogText = New StringBuilder

            Return __SendEmail(MailServer, FromEmail, FromName, ToEmail, ToName, Password, Port, Secure, CCMail, Subject, Message)
        Catch ex As Exception
            AppendLog("Send Email failed.", True)
            AppendLog(ex.Message + vbNewLine + ex.StackTrace)
        Finally
            ' Finally also runs after the Return above, so errors logged during a send that still
            ' returns are written too; a successful send with nothing logged leaves no file, and a
            ' failure to write the file is swallowed so it cannot replace the result.
            Try
                If Not __sbLogText Is Nothing AndAlso __sbLogText.ToString.Length > 0 Then
                    FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath + "\" + Now.ToString("ddMMyyyyHHmmssfff") + ".log", __sbLogText.ToString, False, Encoding.UTF8)
                End If
            Catch ex As Exception

            End Try
        End Try
    End Function

    Private Function __SendEmail(ByVal MailServer As String, ByVal FromEmail As String, ByVal FromName As String,
           ByVal ToEmail As String, ByVal ToName As String, ByVal Password As String, ByVal Port As Integer, ByVal Secure As String, ByVal CCMail As String, ByVal Subject As String, ByVal Message As String) As Boolean

        ' Semicolons become commas because __SendMailBySMTP splits recipients on commas, so
        ' "a@x;b@y" becomes "a@x,b@y".
        If ToEmail.Contains(";") Then
            ToName = Replace(ToName, ";", ",")
            ToName = ToName.ToString

            ToEmail = Replace(ToEmail, ";", ",")
        End If

        ' CC is not split per recipient; the whole list goes onto every message.
        If CCMail.Contains(";") Then
            CCMail = Replace(CCMail, ";", ",")
        End If

        Return __SendMailBySMTP(MailServer, FromEmail, FromName, ToEmail, ToName, Password, Port, Secure, CCMail, Subject, Message)
    End Function

    ''' <summary>
    ''' Depends on SendEmail having created __sbLogText first.
    ''' </summary>
    Private Sub AppendLog(ByVal Message As String, Optional ByVal IsError As Boolean = False)
        If IsError Then
            __sbLogText.Append("ERROR: " + Message + vbNewLine)
        Else
            __sbLogText.Append(Message + vbNewLine)
        End If
    End Sub

    ''' <summary>
    ''' With a comma in ToEmail, each address gets its own message and a failure for one is logged
    ''' while the loop continues. A single address is one send that returns False on failure.
    ''' </summary>
    Private Function __SendMailBySMTP(ByVal MailServer As String, ByVal FromEmail As String, ByVal FromName As String,
        ByVal ToEmail As String, ByVal ToName As String, ByVal Password As String, ByVal Port As Integer, ByVal Secure As String,
        ByVal CCMail As String, ByVal Subject As String, ByVal Message As String) As Boolean

        Dim strTarget As String

        Try
            strTarget = ""

            If ToEmail.Contains(",") Then
                Dim strToMails() As String = New String() {}
                Dim strToMailNames() As String = New String() {} 'FOR SMTP
                Dim iCount As Integer = 0

                strToMails = ToEmail.Split(","c)
                strToMailNames = ToName.Split(","c)

                'MULTIPLE MAILS (SMTP)
                For Each strToMail In strToMails
                    'SEND EMAIL 
                    Try
                        __SendSMTPMail(MailServer, FromEmail, FromName, strToMail, ToName, Password, Port, Secure, CCMail, Subject, Message)
                    Catch ex As Exception

                        ' Nothing in the shown code assigns strTarget before this point, so the
                        ' Else branch runs and the log records the whole ToEmail value.
                        If strTarget <> "" And strTarget.IndexOf("&smtp_user") > 0 Then
                            strTarget = Mid(strTarget, 1, strTarget.IndexOf("&smtp_user"))
                        Else
                            strTarget = ToEmail
                        End If

                        AppendLog("Send email via Web failed. Method: MultipleEmail, Parameters: " + strTarget, True)
                        AppendLog(ex.Message + vbNewLine + ex.StackTrace)

                        ' Counts failed recipients; for example, three addresses with one failure
                        ' send two messages and still return False.
                        iCount += 1
                    End Try
                Next

                If iCount > 0 Then Return False
            Else
                'SINGLE MAIL (SMTP)

                'SEND EMAIL
                Try
                    __SendSMTPMail(MailServer, FromEmail, FromName, ToEmail, ToName, Password, Port, Secure, CCMail, Subject, Message)
                Catch ex As Exception
                    If strTarget <> "" And strTarget.IndexOf("&smtp_user") > 0 Then
                        strTarget = Mid(strTarget, 1, strTarget.IndexOf("&smtp_user"))
                    Else
                        strTarget = ToEmail
                    End If

                    AppendLog("Send email via Web failed. Method: SingleEmail, Parameters: " + strTarget, True)
                    AppendLog(ex.Message + vbNewLine + ex.StackTrace)

                    'RETURN ERROR TO PREVENT DATABASE UPDATE KNOW TARGET.
                    Return False
                End Try
            End If
        Catch ex As Exception
            ' Catches errors outside the per-send blocks, such as Split on a Nothing ToName.
            AppendLog(ex.Message + vbNewLine + ex.StackTrace)
            Return False
        End Try

        Return True
    End Function


    ''' <summary>
    ''' Builds and sends one message and lets any exception reach the caller, so a True result means
    ''' Send completed.
    ''' </summary>
    Private Function __SendSMTPMail(ByVal MailServer As String, ByVal FromEmail As String, ByVal FromName As String,
        ByVal ToEmail As String, ByVal ToName As String, ByVal Password As String, ByVal Port As Integer, ByVal Secure As String, ByVal CCMail As String, ByVal Subject As String,
        ByVal MessageBody As String) As Boolean

        Try
            ' The attachments are disposed as well, which closes their files (Mono's MailMessage does
            ' not dispose them itself).
            Using SMTPClient As New SmtpClient(), MailMessage As New MailMessage(), MailAttachments As AttachmentCollection = MailMessage.Attachments

                'SMTPCLIENT
                SMTPClient.Credentials = New NetworkCredential(FromEmail, Password)
                ' The credentials set above log in with the sender address as the user name.
                SMTPClient.Port = Port
                SMTPClient.Host = MailServer

                ' SSL is off only when Secure is blank or lowercases to exactly "no"; "NO" turns
                ' it off, but " no " keeps it on because only the length check trims.
                SMTPClient.EnableSsl = IIf(Secure.Trim.Length = 0 Or Secure.ToLower = "no", False, True)

                'MAILMESSAGE
                MailMessage.From = New MailAddress(FromEmail, FromName)
                MailMessage.To.Add(ToEmail)

                If Not CCMail Is Nothing AndAlso CCMail.Length > 0 Then
                    MailMessage.CC.Add(CCMail)
                End If

                MailMessage.Subject = Subject
                MailMessage.SubjectEncoding = Encoding.UTF8

                MailMessage.Body = MessageBody
                MailMessage.BodyEncoding = Encoding.UTF8

                'SET THIS TO TRUE TO SEND HTML CONTENT
                MailMessage.IsBodyHtml = True

                'ATTACHMENT
                If Not __arrAttachments Is Nothing AndAlso __arrAttachments.Count > 0 Then
                    ' Each Attachment opens its file here, so a missing path throws before
                    ' anything is sent.
                    For Each strAttachment As String In __arrAttachments
                        MailMessage.Attachments.Add(New Attachment(strAttachment))
                    Next
                End If

                ' Reads the attachment files while sending; the Using block then releases them.
                SMTPClient.Send(MailMessage)

                Return True
            End Using
        Catch ex As Exception
            Throw
        End Try
    End Function

End Class
End Namespace
