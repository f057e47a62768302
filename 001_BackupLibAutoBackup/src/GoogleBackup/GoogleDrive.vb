Imports System.IO
Imports System.Threading
Imports Google.Apis.Auth.OAuth2
Imports Google.Apis.Drive.v3
Imports Google.Apis.Services
Imports Google.Apis.Upload
Imports Google.Apis.Util.Store

Namespace GoogleBackup
''' <summary>
''' Uploads one file into a Drive folder (found by name, or created) through the Drive v3 client.
''' The sign-in token is kept in GoogleDriveToken beside the program; the appSettings entry
''' GoogleDriveServiceUri, when present, points the client at another Drive endpoint.
''' </summary>
Public Class GoogleDrive
    Private Const FOLDER_MIME_TYPE As String = "application/vnd.google-apps.folder"

    Private __strClientID As String
    Private __strClientSecret As String

    Public Property DisplayFileName As String
    Public Property UploadFilePath As String
    Public Property FolderName As String

    Public Sub New(strClientID As String, strClientSecret As String)
        __strClientID = strClientID
        __strClientSecret = strClientSecret
    End Sub

    ''' <summary>
    ''' Uploads UploadFilePath as DisplayFileName & ".zip" into FolderName; True once the upload completed.
    ''' </summary>
    Public Function UploadFileToDrive() As Boolean
        Try
            Dim objSecrets As New ClientSecrets With {.ClientId = __strClientID, .ClientSecret = __strClientSecret}
            ' Blocks on the task until sign-in finishes. When no token is stored under the key
            ' "user" in GoogleDriveToken, the broker opens a browser sign-in and waits for it. The
            ' True argument makes FileDataStore use that folder path as given, not a folder under
            ' the user's application data.
            Dim objCredential As UserCredential = GoogleWebAuthorizationBroker.AuthorizeAsync(objSecrets, {DriveService.Scope.Drive}, "user", CancellationToken.None,
                                                                                              New FileDataStore(Path.Combine(My.Application.Info.DirectoryPath, "GoogleDriveToken"), True)).Result
            Dim objInitializer As New BaseClientService.Initializer With {.HttpClientInitializer = objCredential, .ApplicationName = "Auto Backup"}
            Dim strServiceUri As String = System.Configuration.ConfigurationManager.AppSettings("GoogleDriveServiceUri")
            If Not String.IsNullOrEmpty(strServiceUri) Then
                ' Set only when the setting is non-empty; otherwise the client keeps its built-in
                ' Drive endpoint.
                objInitializer.BaseUri = strServiceUri
            End If

            Using objService As New DriveService(objInitializer)
                ' Parents holds the single folder id from __FindOrCreateFolder, so the folder
                ' lookup, and any folder creation, happens before the upload starts.
                Dim objFile As New Data.File With {.Name = DisplayFileName & ".zip", .Parents = {__FindOrCreateFolder(objService)}}
                Using objStream As FileStream = File.OpenRead(UploadFilePath)
                    ' Upload reports failure through the progress object it returns, not by
                    ' throwing, so a failed transfer gives False here rather than an exception.
                    Return objService.Files.Create(objFile, objStream, "application/zip").Upload().Status = UploadStatus.Completed
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Private Function __FindOrCreateFolder(objService As DriveService) As String
        Dim objList As FilesResource.ListRequest = objService.Files.List()
        ' Backslashes are doubled before quotes are escaped, so the folder name stays inside the
        ' single-quoted literal of the Drive query. Folders in the trash are left out of the
        ' search.
        objList.Q = "mimeType='" & FOLDER_MIME_TYPE & "' and name='" & FolderName.Replace("\", "\\").Replace("'", "\'") & "' and trashed=false"
        objList.Fields = "files(id, name)"
        Dim lstFolders As IList(Of Data.File) = objList.Execute().Files
        ' When several folders share the name, the file goes into the first one the list returns.
        If lstFolders.Count > 0 Then
            Return lstFolders(0).Id
        End If
        ' The folder is created with no parent, so it lands in the root of My Drive and a later
        ' search by name finds it.
        Return objService.Files.Create(New Data.File With {.Name = FolderName, .MimeType = FOLDER_MIME_TYPE}).Execute().Id
    End Function

End Class
End Namespace
