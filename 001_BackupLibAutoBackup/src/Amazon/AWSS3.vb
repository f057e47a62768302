' Wraps one AWS S3 client for bucket, folder and file operations: most public methods build an SDK
' request, send it synchronously through the shared client and report the outcome as a returned
' string that is empty on success. Folders are modelled as keys ending in "/", and a file inside
' one has the key "FolderName/FileName". Lookups for download list the whole bucket page by page
' and compare each key, with "FolderName/" removed, against the wanted file name. OpenFile builds
' on the temp-folder DownloadFile overload and then hands the downloaded file to the operating
' system. Every S3 call needs the client, which only the two-argument constructor creates.
Imports Amazon.S3
Imports Amazon.S3.Util.AmazonS3Util
Imports Amazon.S3.Model
Imports System.Collections.ObjectModel
Namespace Amazon
Public Class AWSS3
    Private __AWSAccessKeyId As String
    Private __AWSSecretAccessKey As String
    Private __RequestEndpoint As String
    Private __BucketName As String
    Private __UploadPrefix As String
    Private __UploadHeaders As String
    Private __OverrideContentTypes As String
    Private __SoureFolder As String
    Private __ExcludeFolders As String
    Private __IncludeOnlyFilesRegularExpression As String
    Private __CompareFilesBy As String
    Private __EmailSmtpHost As String
    Private __EmailSmtpUserName As String
    Private __EmailSmtpPassword As String
    Private __EmailFromAddress As String
    Private __EmailRecipients As String
    Private __UseSSL As Boolean
    Private __CalculateMD5ForUpload As Boolean
    Private __SaveTimestampsInMetadata As Boolean
    Private __ShowUploadProgress As Boolean
    Private __IncludeSubFolders As Boolean
    Private __DeleteS3ItemsWhereNotInLocalList As Boolean
    Private __EmailSmtpEnableSsl As Boolean
    Private __UploadSpeedLimitKBps As Integer
    Private __S3ErrorRetries As Integer
    Private __EmailLogCondition As Integer
    Private __EmailSmtpPort As Integer
    ''' <summary>
    ''' The single client all operations share. Only the two-argument constructor assigns it, with
    ''' the region fixed to APSouth1 and not taken from RequestEndpoint, so an instance built with
    ''' the parameterless constructor has no client to call.
    ''' </summary>
    Private WithEvents __objClient As IAmazonS3
#Region "Property"
    ''' <summary>
    ''' Setting either key property after construction changes only the stored field; the client
    ''' keeps the keys it was created with.
    ''' </summary>
    Property AWSAccessKeyId As String
        Get
            Return __AWSAccessKeyId
        End Get
        Set(value As String)
            __AWSAccessKeyId = value
        End Set
    End Property
    Property AWSSecretAccessKey As String
        Get
            Return __AWSSecretAccessKey
        End Get
        Set(value As String)
            __AWSSecretAccessKey = value
        End Set
    End Property
    Property RequestEndpoint As String
        Get
            Return __RequestEndpoint
        End Get
        Set(value As String)
            __RequestEndpoint = value
        End Set
    End Property
    Property BucketName As String
        Get
            Return __BucketName
        End Get
        Set(value As String)
            __BucketName = value
        End Set
    End Property
    Property UploadPrefix As String
        Get
            Return __UploadPrefix
        End Get
        Set(value As String)
            __UploadPrefix = value
        End Set
    End Property
    Property UploadHeaders As String
        Get
            Return __UploadHeaders
        End Get
        Set(value As String)
            __UploadHeaders = value
        End Set
    End Property
    Property OverrideContentTypes As String
        Get
            Return __OverrideContentTypes
        End Get
        Set(value As String)
            __OverrideContentTypes = value
        End Set
    End Property
    Property SoureFolder As String
        Get
            Return __SoureFolder
        End Get
        Set(value As String)
            __SoureFolder = value
        End Set
    End Property
#End Region
#Region "Implementation"
    ''' <summary>
    ''' Runs the license check and throws when it fails. No client is created here, so the S3
    ''' methods need an instance from the keyed constructor.
    ''' </summary>
    Public Sub New()
        Try
            If Not __IsValidLicense() Then
                Throw New Exception("Could not find Valid License")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub New(strAccessKeyID As String, strSecretAccessKey As String)
        Try
            ' The license check comes before the keys are stored or the client is built, so a
            ' failed check leaves the instance without a client.
            If Not __IsValidLicense() Then
                Throw New Exception("Could not find valid license")
            End If
            __AWSAccessKeyId = strAccessKeyID
            __AWSSecretAccessKey = strSecretAccessKey
            __objClient = New AmazonS3Client(strAccessKeyID, strSecretAccessKey, Global.Amazon.RegionEndpoint.APSouth1)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Function __IsValidLicense()
        Try
            Dim blnIsValidLicense As Boolean
            Return blnIsValidLicense
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Create Bucket on S3
    ''' </summary>
    ''' <param name="BucketName"></param>
    ''' <returns></returns>
    Public Function CreateBucket(BucketName As String) As String
        ' Empty means success. S3 errors are turned into messages, and any other exception type
        ' falls to the outer handler, which also returns an empty string.
        Dim strMsg As String = ""
        Try
            Try
                Dim putBucketRequest As New PutBucketRequest With {
                                .BucketName = BucketName,
                                .UseClientRegion = True
                               }
                __objClient.PutBucket(putBucketRequest)
            Catch amazonS3Exception As AmazonS3Exception
                ' A bucket the caller already owns is reported as a message rather than treated as
                ' a failure to create.
                If (amazonS3Exception.ErrorCode = "BucketAlreadyOwnedByYou") Then
                    strMsg = "Bucket already exists"
                ElseIf Not IsNothing(amazonS3Exception.ErrorCode) AndAlso (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId") _
              Or amazonS3Exception.ErrorCode.Equals("InvalidSecurity")) Then
                    strMsg = "Check the provided AWS Credentials."
                Else
                    strMsg = String.Format("Error occurred. Message:'{0}' when writing an object",
                                           amazonS3Exception.Message)
                End If
            End Try
        Catch ex As Exception
            strMsg = ""
        End Try
        Return strMsg
    End Function
    ''' <summary>
    ''' Create folder inside bucket
    ''' </summary>
    ''' <param name="BucketName"></param>
    ''' <param name="FolderName"></param>
    ''' <returns></returns>
    Public Function CreateFolder(BucketName As String, FolderName() As String) As String
        Dim strMsg As String = ""
        Try
            Try
                Dim FoldNames As String = ""
                ' The existence check comes first so a missing bucket gives a plain message
                ' instead of an S3 error.
                If Not DoesS3BucketExistV2(__objClient, BucketName) Then
                    strMsg = "Bucket does not exist"
                Else
                    ' Each name gets a trailing "/", so {"docs","reports"} becomes the key
                    ' "docs/reports/". An empty array gives an empty key.
                    For i As Integer = 0 To FolderName.Length - 1
                        FoldNames += FolderName(i) & "/"
                    Next
                    Dim putReq As New Global.Amazon.S3.Model.PutObjectRequest
                    With putReq
                        .BucketName = BucketName
                        .StorageClass = S3StorageClass.Standard
                        .ServerSideEncryptionMethod = ServerSideEncryptionMethod.None
                        ' An empty object whose key ends in "/" is what S3 tools show as a folder;
                        ' nothing is uploaded under it here.
                        .Key = FoldNames
                        .ContentBody = String.Empty
                    End With
                    __objClient.PutObject(putReq)
                End If
            Catch ex As Exception
                strMsg = ex.Message
            End Try
        Catch ex As Exception
            strMsg = ex.Message
        End Try
        Return strMsg
    End Function
    ''' <summary>
    ''' Add the File to the S3 Folder
    ''' </summary>
    ''' <param name="FileName"></param>
    ''' <param name="BucketName"></param>
    ''' <param name="FolderName"></param>
    ''' <returns></returns>
    Public Function AddFilesToFolder(FileName As String, BucketName As String, FolderName As String) As String
        Dim strMsg As String = ""
        Try
            Try
                ' When the bucket is missing, the method only calls CreateFolder, which runs its
                ' own bucket check and returns its message. The file is not uploaded in that case.
                If Not DoesS3BucketExistV2(__objClient, BucketName) Then
                    Dim CreateFolderName() As String = FolderName.Split("/"c)
                    strMsg = CreateFolder(BucketName, CreateFolderName)
                Else
                    Dim fileInfo As New System.IO.FileInfo(FileName)
                    ' The key is the folder plus the local file's bare name. For example,
                    ' "docs/reports" and "C:\x\a.pdf" give "docs/reports/a.pdf". Backslashes in
                    ' FolderName are not converted here, unlike in the delete and download
                    ' methods.
                    Dim FullFileName As String = String.Format("{0}/{1}", FolderName, fileInfo.Name)
                    'Upload toS3
                    Dim putReq As New PutObjectRequest
                    putReq.BucketName = BucketName
                    putReq.Key = FullFileName
                    ' FilePath makes the SDK read the local file itself; a missing file surfaces
                    ' as an exception whose message is returned.
                    putReq.FilePath = FileName
                    __objClient.PutObject(putReq)
                End If
            Catch ex As Exception
                strMsg = ex.Message
            End Try
        Catch ex As Exception
            strMsg = ex.Message
        End Try
        Return strMsg
    End Function
    ''' <summary>
    ''' List the Files inside the folder
    ''' </summary>
    ''' <param name="BucketName"></param>
    ''' <param name="FolderName"></param>
    ''' <returns>Observable Collection of FileName</returns>
    Public Function ListingFiles(BucketName As String, Optional FolderName As String = "/") As ObservableCollection(Of String)
        ' Returns names relative to FolderName. With the default "/", every key in the bucket is
        ' returned unchanged.
        Dim lstFiles As New ObservableCollection(Of String)
        Dim strSRC As String = "/"
        'check the last string of the SRC and adding "/"
        If Not FolderName.EndsWith(strSRC) Then
            FolderName = String.Format("{0}{1}", FolderName, strSRC)
        End If
        Try
            Try
                ' The request has no prefix, so the whole bucket is listed and filtered here on
                ' the client side.
                Dim request = New Global.Amazon.S3.Model.ListObjectsRequest With {.BucketName = BucketName}
                Do
                    Dim response = __objClient.ListObjects(request)
                    For i As Integer = 0 To response.S3Objects.Count - 1
                        Dim entry = response.S3Objects(i)
                        If FolderName <> "/" Then
                            If entry.Key.StartsWith(FolderName) Then
                                Dim strName As String = Replace(entry.Key, FolderName, "")
                                ' The folder marker itself ("docs/") reduces to an empty name and
                                ' is skipped. Keys in subfolders keep their remaining path, such
                                ' as "sub/b.txt".
                                If Not strName = "" Then lstFiles.Add(strName)
                            End If
                        Else
                            lstFiles.Add(entry.Key)
                        End If
                    Next
                    ' Keeps paging from NextMarker while S3 reports a truncated result; setting
                    ' the request to Nothing ends the loop.
                    If response.IsTruncated Then
                        request.Marker = response.NextMarker
                    Else
                        request = Nothing
                    End If
                Loop While Not IsNothing(request)
            Catch ex As AmazonS3Exception
            End Try
        Catch ex As Exception
        End Try
        Return lstFiles
    End Function
    ''' <summary>
    ''' Delete the File from the Folder
    ''' </summary>
    ''' <param name="BucketName"></param>
    ''' <param name="FolderName"></param>
    ''' <param name="KeyName"></param>
    ''' <returns></returns>
    Public Function DeleteFileFromFolder(BucketName As String, FolderName As String, KeyName As String) As String
        Dim strMsg As String = ""
        Try
            Try
                If Not DoesS3BucketExistV2(__objClient, BucketName) Then
                    strMsg = "Bucket does not exist"
                Else
                    ' Only the folder part gets backslashes converted to "/"; KeyName is used as
                    ' given.
                    FolderName = FolderName.Replace("\", "/")
                    Dim Dreq As New Global.Amazon.S3.Model.DeleteObjectRequest
                    Dreq.BucketName = BucketName
                    ' Builds the key "FolderName/KeyName", for example "docs" and "a.txt" give
                    ' "docs/a.txt".
                    Dreq.Key = String.Format("{0}/{1}", FolderName, KeyName)
                    __objClient.DeleteObject(Dreq)
                End If
            Catch ex As AmazonS3Exception
                strMsg = ex.Message
            End Try
        Catch ex As Exception
            strMsg = ex.Message
        End Try
        Return strMsg
    End Function
    ''' <summary>
    ''' Delete the Folder
    ''' </summary>
    ''' <param name="BucketName"></param>
    ''' <param name="FolderName"></param>
    ''' <returns></returns>
    Public Function DeleteFolder(BucketName As String, FolderName As String) As Boolean
        Try
            ' Adds the trailing "/" so the key matches the marker object that CreateFolder writes.
            If Not FolderName.EndsWith("/") Then
                FolderName += "/"
            End If
            Dim Dreq As New Global.Amazon.S3.Model.DeleteObjectRequest
            Dreq.BucketName = BucketName
            ' Only the marker object is deleted; objects whose keys start with the folder prefix
            ' stay in the bucket.
            Dreq.Key = FolderName
            __objClient.DeleteObject(Dreq)
            ' S3 does not report an error for deleting a key that does not exist, so True does not
            ' prove the folder was there. Exceptions that are not AmazonS3Exception propagate to
            ' the caller.
            Return True
        Catch ex As AmazonS3Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Get the Files inside folder
    ''' </summary>
    ''' <param name="BucketName"></param>
    ''' <param name="FolderName"></param>
    ''' <param name="FileName"></param>
    ''' <param name="Target"></param>
    ''' <returns></returns>
    Public Function GetFileFromFolder(BucketName As String, FolderName As String, FileName As String, Target As String) As String
        Dim strMsg As String = ""
        Try
            Try
                If Not DoesS3BucketExistV2(__objClient, BucketName) Then
                    strMsg = "Bucket does not exist"
                Else
                    Dim request = New Global.Amazon.S3.Model.ListObjectsRequest With {.BucketName = BucketName}
                    Do
                        Dim response = __objClient.ListObjects(request)
                        For i As Integer = 0 To response.S3Objects.Count - 1
                            Dim entry = response.S3Objects(i)
                            ' A key matches when removing "FolderName/" leaves exactly FileName.
                            ' For example, FolderName "docs" and FileName "a.txt" match
                            ' "docs/a.txt". The first match in listing order is downloaded.
                            If Replace(entry.Key, FolderName + "/", "") = FileName Then
                                Dim objrequest As New Global.Amazon.S3.Model.GetObjectRequest
                                objrequest.BucketName = BucketName
                                objrequest.Key = entry.Key
                                Using fileContent As Global.Amazon.S3.Model.GetObjectResponse = __objClient.GetObject(objrequest)
                                    ' Target is joined to FileName without a separator, so it must
                                    ' end with one, such as "C:\tmp\". An existing file at that
                                    ' path is overwritten.
                                    fileContent.WriteResponseStreamToFile(Target + FileName)
                                End Using
                                ' Leaves both loops once the first match is written, skipping any
                                ' further pages.
                                GoTo GCloseLoop
                            End If
                        Next
                        If response.IsTruncated Then
                            request.Marker = response.NextMarker
                        Else
                            request = Nothing
                        End If
                    Loop While Not IsNothing(request)
                End If
GCloseLoop:
            Catch ex As AmazonS3Exception
                strMsg = ex.Message
            End Try
        Catch ex As Exception
            strMsg = ex.Message
        End Try
        Return strMsg
    End Function
    ''' <summary>
    ''' Download the File from S3 to Temp folder of the System and Open it
    ''' </summary>
    ''' <param name="BucketName"></param>
    ''' <param name="FolderName"></param>
    ''' <param name="FileName"></param>
    ''' <returns></returns>
    Public Function OpenFile(BucketName As String, FolderName As String, FileName As String) As String
        ' Delegates to the temp-folder overload of DownloadFile, so the file lands at GetTempPath
        ' plus FileName.
        Dim strStatus = DownloadFile(BucketName, FolderName, FileName)
        ' No matching key downloads nothing, so there is no file to open.
        If strStatus = "" AndAlso Not System.IO.File.Exists(System.IO.Path.GetTempPath() & FileName) Then strStatus = "File does not exist"
        If strStatus = "" Then
            ' Starts the file through the shell, so it opens in whatever program is associated
            ' with its extension. Mono 6.8's shell start never reaches the desktop's opener for a
            ' document, so on Unix the file goes to xdg-open directly.
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                ' The path is wrapped in quotes so that a temp path or file name containing spaces
                ' reaches xdg-open as one argument.
                Process.Start("xdg-open", """" & System.IO.Path.GetTempPath() & FileName & """")
            Else
                Process.Start(System.IO.Path.GetTempPath() & FileName)
            End If
        End If
        ' Returns as soon as the process is started; it does not wait for the file to be opened or
        ' closed.
        Return strStatus
    End Function
    ''' <summary>
    ''' Copying the File from one source to Dest folder
    ''' </summary>
    ''' <param name="BucketName"></param>
    ''' <param name="FolderFile"></param>
    ''' <param name="DestinationFolder"></param>
    ''' <returns></returns>
    Public Function CopyingObject(BucketName As String, FolderFile As String, DestinationFolder As String) As String
        Dim strMsg As String = ""
        Try
            ' Source and destination stay in the same bucket. Both keys are full object keys with
            ' backslashes converted to "/".
            Dim copyObjectRequest As New CopyObjectRequest
            With copyObjectRequest
                .SourceBucket = BucketName
                .SourceKey = FolderFile.Replace("\", "/")
                .DestinationBucket = BucketName
                ' The copy is written to exactly this key. A bare folder name such as "archive"
                ' becomes an object named "archive", not a file inside that folder.
                .DestinationKey = DestinationFolder.Replace("\", "/")
            End With
            ' Only AmazonS3Exception is turned into a message; any other exception propagates to
            ' the caller.
            __objClient.CopyObject(copyObjectRequest)
        Catch ex As AmazonS3Exception
            strMsg = ex.Message
        End Try
        Return strMsg
    End Function
    ''' <summary>
    ''' Download the File to the temp Folder
    ''' </summary>
    ''' <param name="BucketName"></param>
    ''' <param name="FolderName"></param>
    ''' <param name="FileName"></param>
    ''' <returns></returns>
    Public Function DownloadFile(BucketName As String, FolderName As String, FileName As String) As String
        Dim strMsg As String = ""
        ' GetTempPath ends with a directory separator, which is what lets the file name be joined
        ' to it by plain concatenation.
        Dim strTargetPath As String = System.IO.Path.GetTempPath()
        ' Converting backslashes lets a Windows-style folder path such as "docs\reports" match S3
        ' keys like "docs/reports/a.txt".
        FolderName = FolderName.Replace("\", "/")
        Try
            Try
                If Not DoesS3BucketExistV2(__objClient, BucketName) Then
                    strMsg = "Bucket does not exist"
                Else
                    Dim request = New Global.Amazon.S3.Model.ListObjectsRequest With {.BucketName = BucketName}
                    Do
                        Dim response = __objClient.ListObjects(request)
                        For i As Integer = 0 To response.S3Objects.Count - 1
                            Dim entry = response.S3Objects(i)
                            ' Uses the same matching rule as GetFileFromFolder; the first key
                            ' whose remainder equals FileName is the one downloaded.
                            If Replace(entry.Key, FolderName + "/", "") = FileName Then
                                Dim objrequest As New Global.Amazon.S3.Model.GetObjectRequest

                                objrequest.BucketName = BucketName
                                objrequest.Key = entry.Key
                                Using fileContent As Global.Amazon.S3.Model.GetObjectResponse = __objClient.GetObject(objrequest)
                                    ' Writes to the temp folder under the bare file name,
                                    ' overwriting any earlier download with the same name.
                                    ' OpenFile relies on this path.
                                    fileContent.WriteResponseStreamToFile(strTargetPath + FileName)
                                End Using
                                GoTo GCloseLoop
                            End If
                        Next
                        If response.IsTruncated Then
                            request.Marker = response.NextMarker
                        Else
                            request = Nothing
                        End If
                    Loop While Not IsNothing(request)
                End If
GCloseLoop:
            Catch ex As AmazonS3Exception

                strMsg = ex.Message
            End Try
        Catch ex As Exception
            strMsg = ex.Message
        End Try
        Return strMsg
    End Function
    ''' <summary>
    ''' Download File 
    ''' </summary>
    ''' <param name="BucketName"></param>
    ''' <param name="FolderName"></param>
    ''' <param name="FileName"></param>
    ''' <param name="TargetPath"></param>
    ''' <returns></returns>
    Public Function DownloadFile(BucketName As String, FolderName As String, FileName As String, TargetPath As String) As String
        Dim strMsg As String = ""
        ' Works like GetFileFromFolder, except that backslashes in FolderName are converted to "/"
        ' before matching.
        FolderName = FolderName.Replace("\", "/")
        Try
            Try
                If Not DoesS3BucketExistV2(__objClient, BucketName) Then
                    strMsg = "Bucket does not exist"
                Else
                    Dim request = New Global.Amazon.S3.Model.ListObjectsRequest With {.BucketName = BucketName}
                    Do
                        Dim response = __objClient.ListObjects(request)
                        For i As Integer = 0 To response.S3Objects.Count - 1
                            Dim entry = response.S3Objects(i)
                            If Replace(entry.Key, FolderName + "/", "") = FileName Then
                                Dim objrequest As New Global.Amazon.S3.Model.GetObjectRequest
                                objrequest.BucketName = BucketName
                                objrequest.Key = entry.Key
                                Using fileContent As Global.Amazon.S3.Model.GetObjectResponse = __objClient.GetObject(objrequest)
                                    ' TargetPath and FileName are joined without a separator, so
                                    ' TargetPath needs a trailing one.
                                    fileContent.WriteResponseStreamToFile(TargetPath + FileName)
                                End Using
                                ' Stops the search after the first matching key has been written.
                                GoTo GCloseLoop
                            End If
                        Next
                        If response.IsTruncated Then
                            request.Marker = response.NextMarker
                        Else
                            request = Nothing
                        End If
                    Loop While Not IsNothing(request)
                End If
GCloseLoop:
            Catch ex As AmazonS3Exception
                strMsg = ex.Message
            End Try
        Catch ex As Exception
            strMsg = ex.Message
        End Try
        ' Empty on success and also when no key matched. Otherwise the result is the message from
        ' the bucket check or from the exception.
        Return strMsg
    End Function
#End Region
End Class
End Namespace
