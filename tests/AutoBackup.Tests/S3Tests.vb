Imports System.Reflection
Imports Amazon.S3
Imports BackupLib.AutoBackup.Amazon

''' <summary>
''' AWSS3 against the S3 stand-in that scripts/test.sh starts on 127.0.0.1:8733 (listing pages of
''' two keys, so that listings of three keys or more page). The constructors refuse without a
''' licence, so each test begins behind that check: an AWSS3 made without a constructor, its client
''' pointed at the stand-in.
''' </summary>
Public Class S3Tests

    ''' <summary>
    ''' Each xUnit test runs on a new instance of this class, so every test gets its own AWSS3, its
    ''' own bucket name and its own local folder.
    ''' </summary>
    Private ReadOnly __objS3 As AWSS3
    ''' <summary>
    ''' Guid format N gives 32 hex digits without hyphens, so the name is 43 lower-case characters,
    ''' within S3's bucket-name rules.
    ''' </summary>
    Private ReadOnly __strBucket As String = "autobackup-" & Guid.NewGuid().ToString("N")
    Private ReadOnly __strFolder As String = NewTempFolder()

    Public Sub New()
        ' GetUninitializedObject runs neither a constructor nor field initializers, so the licence
        ' check is skipped and every field of the AWSS3 starts at its default.
        __objS3 = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(AWSS3)), AWSS3)
        ' ForcePathStyle puts the bucket name in the request path, not the host name, which a
        ' server reached by bare IP address needs.
        Dim objConfig As New AmazonS3Config With {.ServiceURL = "http://127.0.0.1:8733", .ForcePathStyle = True}
        ' The client is set by reflection on the non-public property __objClient; if that member
        ' is renamed or made a field, GetProperty returns Nothing and setup throws.
        GetType(AWSS3).GetProperty("__objClient", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(__objS3, New AmazonS3Client("backup-key", "backup-secret", objConfig))
    End Sub

    ''' <summary>
    ''' Uploads a new local file through AddFilesToFolder; its content is its name.
    ''' </summary>
    Private Sub AddFile(ByVal FileName As String, ByVal FolderName As String)
        Dim strFile As String = Path.Combine(__strFolder, FileName)
        File.WriteAllText(strFile, FileName)
        ' An empty string is the success result of AddFilesToFolder; failures come back as message
        ' text, as the missing-bucket test shows.
        Assert.Equal("", __objS3.AddFilesToFolder(strFile, __strBucket, FolderName))
    End Sub

    <Fact>
    Public Sub Constructors_RefuseWithoutLicence()
        Assert.Equal("Could not find Valid License", Assert.ThrowsAny(Of Exception)(Function() New AWSS3()).Message)
        Assert.Equal("Could not find valid license", Assert.ThrowsAny(Of Exception)(Function() New AWSS3("key", "secret")).Message)
    End Sub

    <Fact>
    Public Sub CreateBucketFolderAddFilesAndList()
        Assert.Equal("", __objS3.CreateBucket(__strBucket))
        Assert.Equal("Bucket already exists", __objS3.CreateBucket(__strBucket))
        ' Only the deepest folder gets a placeholder key, backups/daily/; the whole-bucket listing
        ' below shows no backups/ key.
        Assert.Equal("", __objS3.CreateFolder(__strBucket, {"backups", "daily"}))
        AddFile("a.zip", "backups/daily")
        AddFile("b.zip", "backups")

        ' Without a trailing slash the folder still works as a prefix, and its own placeholder is
        ' left out, so only a.zip remains.
        Assert.Equal({"a.zip"}, __objS3.ListingFiles(__strBucket, "backups/daily"))
        ' Names come back relative to the folder and include nested keys; three keys make two
        ' pages at two keys a page, so the listing must follow onto the second page.
        Assert.Equal({"b.zip", "daily/", "daily/a.zip"}, __objS3.ListingFiles(__strBucket, "backups/"))
        Assert.Equal({"backups/b.zip", "backups/daily/", "backups/daily/a.zip"}, __objS3.ListingFiles(__strBucket))
    End Sub

    <Fact>
    Public Sub GetDownloadAndOpen_FindTheFirstKeyOfEachPage()
        ' A fresh suffix keeps these names apart from files other runs left in the temp path or
        ' the opened folder.
        Dim strId As String = Guid.NewGuid().ToString("N")
        __objS3.CreateBucket(__strBucket)
        ' Keys in order: a (first of page one), b, c (first of page two), d.
        For Each strName As String In {"a", "b", "c", "d"}
            ' With the suffix shared, the keys sort by first letter, so a starts page one and c
            ' starts page two.
            AddFile(strName & strId & ".zip", "backups")
        Next
        ' The trailing slash matters: the reads below join the folder and the file name by plain
        ' concatenation.
        Dim strTarget As String = NewTempFolder() & "/"
        Dim strOpened As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "opened", "d" & strId & ".zip")

        Assert.Equal("", __objS3.GetFileFromFolder(__strBucket, "backups", "a" & strId & ".zip", strTarget))
        Assert.Equal("", __objS3.DownloadFile(__strBucket, "backups", "c" & strId & ".zip", strTarget))
        Assert.Equal("", __objS3.DownloadFile(__strBucket, "backups", "a" & strId & ".zip"))
        Assert.Equal("", __objS3.OpenFile(__strBucket, "backups", "d" & strId & ".zip"))

        Assert.Equal("a" & strId & ".zip", File.ReadAllText(strTarget & "a" & strId & ".zip"))
        Assert.Equal("c" & strId & ".zip", File.ReadAllText(strTarget & "c" & strId & ".zip"))
        Assert.Equal("a" & strId & ".zip", File.ReadAllText(Path.GetTempPath() & "a" & strId & ".zip"))
        ' The desktop's opener (xdg-open) runs apart from the test; its handler copies what it opens.
        For intWait As Integer = 1 To 100
            ' Polls at most 100 times at 100 ms, about ten seconds; if the copy never appears, the
            ' read after the loop throws and fails the test.
            If File.Exists(strOpened) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal("d" & strId & ".zip", File.ReadAllText(strOpened))
        File.Delete(Path.GetTempPath() & "a" & strId & ".zip")
        File.Delete(Path.GetTempPath() & "d" & strId & ".zip")
    End Sub

    <Fact>
    Public Sub CopyingObject_CopiesWithinTheBucket()
        __objS3.CreateBucket(__strBucket)
        AddFile("a.zip", "backups")
        Dim strTarget As String = NewTempFolder() & "/"

        Assert.Equal("", __objS3.CopyingObject(__strBucket, "backups\a.zip", "archive\2024\a.zip"))
        ' Backslash separators reach the same keys as forward slashes: the source was uploaded
        ' under backups, and the copy is read back through a backslash folder.
        Assert.Equal("", __objS3.DownloadFile(__strBucket, "archive\2024", "a.zip", strTarget))
        Assert.Equal("a.zip", File.ReadAllText(strTarget & "a.zip"))
    End Sub

    <Fact>
    Public Sub DeleteFileFromFolderAndDeleteFolder()
        __objS3.CreateBucket(__strBucket)
        __objS3.CreateFolder(__strBucket, {"backups", "daily"})
        AddFile("a.zip", "backups/daily")
        AddFile("b.zip", "backups/daily")

        Assert.Equal("", __objS3.DeleteFileFromFolder(__strBucket, "backups\daily", "a.zip"))
        Assert.Equal({"daily/", "daily/b.zip"}, __objS3.ListingFiles(__strBucket, "backups"))
        ' Only the folder's own placeholder goes; the keys under it stay.
        Assert.True(__objS3.DeleteFolder(__strBucket, "backups/daily"))
        Assert.Equal({"daily/b.zip"}, __objS3.ListingFiles(__strBucket, "backups"))
    End Sub

    <Fact>
    Public Sub MissingBucketAndMissingKey()
        Dim strTarget As String = NewTempFolder() & "/"
        Dim strMissing As String = Guid.NewGuid().ToString("N") & ".zip"
        ' No CreateBucket has run for this instance's new bucket name, so every call here reports
        ' the missing bucket, even where the key is missing too.
        Assert.Equal("Bucket does not exist", __objS3.CreateFolder(__strBucket, {"backups"}))
        File.WriteAllText(strTarget & "a.zip", "a.zip")
        Assert.Equal("Bucket does not exist", __objS3.AddFilesToFolder(strTarget & "a.zip", __strBucket, "backups"))
        Assert.Equal("Bucket does not exist", __objS3.OpenFile(__strBucket, "backups", strMissing))
        Assert.Equal("Bucket does not exist", __objS3.DeleteFileFromFolder(__strBucket, "backups", "a.zip"))
        Assert.Equal("Bucket does not exist", __objS3.GetFileFromFolder(__strBucket, "backups", "a.zip", strTarget))
        Assert.Equal("Bucket does not exist", __objS3.DownloadFile(__strBucket, "backups", "a.zip"))
        Assert.Equal("Bucket does not exist", __objS3.DownloadFile(__strBucket, "backups", "a.zip", strTarget))
        Assert.Empty(__objS3.ListingFiles(__strBucket, "backups"))
        Assert.False(__objS3.DeleteFolder(__strBucket, "backups"))

        __objS3.CreateBucket(__strBucket)
        AddFile("a.zip", "backups")
        Assert.Equal("The specified key does not exist.", __objS3.CopyingObject(__strBucket, "backups/b.zip", "archive/b.zip"))
        ' A file that is not there is no error: nothing is written.
        Assert.Equal("", __objS3.GetFileFromFolder(__strBucket, "backups", "b.zip", strTarget))
        Assert.False(File.Exists(strTarget & "b.zip"))
        ' OpenFile, unlike GetFileFromFolder, reports a missing key as an error.
        Assert.Equal("File does not exist", __objS3.OpenFile(__strBucket, "backups", strMissing))
    End Sub

End Class
