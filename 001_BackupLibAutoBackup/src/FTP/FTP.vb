Imports System.IO
Imports System.Net

Namespace FTP
''' <summary>
''' Uploads files to an FTP server through the framework's FtpWebRequest; the requests of one
''' instance share one connection group, which CloseConnection closes.
''' </summary>
Public Class FTP
    Private __strAddress As String
    Private __intPort As Integer
    Private __objCredentials As NetworkCredential
    Private __strConnectionGroup As String = Guid.NewGuid().ToString("N")

    ''' <summary>
    ''' The remote folder that UploadFile writes into; it starts as the remote folder given to New.
    ''' </summary>
    Public Property CurrentDirectory As String

    Public Sub New(strAddress As String, strRemoteFolder As String, strUserName As String, strPassword As String, intPort As Integer)
        __strAddress = strAddress
        __intPort = intPort
        __objCredentials = New NetworkCredential(strUserName, strPassword)
        CurrentDirectory = strRemoteFolder
    End Sub

    ''' <summary>
    ''' Logs in and asks for the working folder; a refused login throws the server's answer.
    ''' </summary>
    Public Function Login() As Boolean
        Try
            Using objResponse As FtpWebResponse = __CreateRequest("", WebRequestMethods.Ftp.PrintWorkingDirectory).GetResponse()
                Return objResponse.StatusCode = FtpStatusCode.PathnameCreated
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Stores the local file under its own name in CurrentDirectory.
    ''' </summary>
    Public Sub UploadFile(strFilePath As String)
        Try
            Dim strFolder As String = CurrentDirectory.Trim("/"c)
            If strFolder <> "" Then strFolder &= "/"
            Dim objRequest As FtpWebRequest = __CreateRequest(strFolder & Path.GetFileName(strFilePath), WebRequestMethods.Ftp.UploadFile)
            Using objSource As FileStream = File.OpenRead(strFilePath), objTarget As Stream = objRequest.GetRequestStream()
                objSource.CopyTo(objTarget)
            End Using
            objRequest.GetResponse().Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Sub CloseConnection()
        ServicePointManager.FindServicePoint(__ServerUri("")).CloseConnectionGroup(__strConnectionGroup)
    End Sub

    Private Function __CreateRequest(strRemotePath As String, strMethod As String) As FtpWebRequest
        Dim objRequest As FtpWebRequest = WebRequest.Create(__ServerUri(strRemotePath))
        objRequest.Method = strMethod
        objRequest.Credentials = __objCredentials
        objRequest.UseBinary = True
        objRequest.UsePassive = True
        objRequest.ConnectionGroupName = __strConnectionGroup
        Return objRequest
    End Function

    Private Function __ServerUri(strRemotePath As String) As Uri
        Return New Uri("ftp://" & __strAddress & ":" & __intPort & "/" & strRemotePath)
    End Function

End Class
End Namespace
