' Stand-in for Google Drive v3: the calls GoogleDrive makes (files.list by q, files.create, resumable
' upload), with folders as folders and files as files under the store folder given on the command line.
Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web.Script.Serialization

Module DriveStandIn

    Private Const FOLDER_MIME_TYPE As String = "application/vnd.google-apps.folder"

    Private __strStore As String
    Private ReadOnly __objJson As New JavaScriptSerializer()
    ' Upload sessions: id -> (metadata, file receiving the bytes).
    Private ReadOnly __dicSessions As New Dictionary(Of String, KeyValuePair(Of Dictionary(Of String, Object), String))

    Sub Main(args As String())
        __strStore = Path.GetFullPath(args(0))
        Directory.CreateDirectory(__strStore)
        Dim objListener As New HttpListener()
        objListener.Prefixes.Add(If(args.Length > 1, args(1), "http://127.0.0.1:8732/"))
        objListener.Start()
        Console.WriteLine("Drive stand-in on " & objListener.Prefixes.First() & ", store " & __strStore)
        While True
            Dim objContext As HttpListenerContext = objListener.GetContext()
            Try
                __Handle(objContext.Request, objContext.Response)
            Catch ex As Exception
                ' Any exception becomes a 400 carrying the exception text, where Drive answers
                ' with its own codes, such as 404 for an unknown parent id.
                __Reply(objContext.Response, 400, New Dictionary(Of String, Object) From {{"error", New Dictionary(Of String, Object) From {{"code", 400}, {"message", ex.Message}}}})
            End Try
        End While
    End Sub

    Private Sub __Handle(objRequest As HttpListenerRequest, objResponse As HttpListenerResponse)
        Dim strPath As String = objRequest.Url.AbsolutePath.TrimEnd("/"c)
        Console.WriteLine(objRequest.HttpMethod & " " & objRequest.Url.PathAndQuery)
        If objRequest.HttpMethod = "GET" AndAlso strPath = "/drive/v3/files" Then
            ' Every match comes back in one list with no nextPageToken, and paging, field
            ' selection and ordering parameters are ignored, unlike Drive.
            Dim lstFiles = __AllItems().Where(Function(strId) __Matches(strId, If(objRequest.QueryString("q"), ""))).Select(AddressOf __Describe).ToList()
            __Reply(objResponse, 200, New Dictionary(Of String, Object) From {{"kind", "drive#fileList"}, {"incompleteSearch", False}, {"files", lstFiles}})
        ElseIf objRequest.HttpMethod = "POST" AndAlso strPath = "/drive/v3/files" Then
            __Reply(objResponse, 200, __Describe(__Create(__ReadMetadata(objRequest), Nothing)))
        ElseIf objRequest.HttpMethod = "POST" AndAlso strPath = "/upload/drive/v3/files" AndAlso objRequest.QueryString("uploadType") = "resumable" Then
            Dim strSession As String = Guid.NewGuid().ToString("N")
            __dicSessions(strSession) = New KeyValuePair(Of Dictionary(Of String, Object), String)(__ReadMetadata(objRequest), Path.GetTempFileName())
            objResponse.AddHeader("Location", objRequest.Url.GetLeftPart(UriPartial.Path) & "?uploadType=resumable&upload_id=" & strSession)
            __Reply(objResponse, 200, Nothing)
        ElseIf objRequest.HttpMethod = "PUT" AndAlso strPath = "/upload/drive/v3/files" AndAlso __dicSessions.ContainsKey(If(objRequest.QueryString("upload_id"), "")) Then
            __ReceiveChunk(objRequest, objResponse, objRequest.QueryString("upload_id"))
        Else
            __Reply(objResponse, 404, New Dictionary(Of String, Object) From {{"error", New Dictionary(Of String, Object) From {{"code", 404}, {"message", "Not found"}}}})
        End If
    End Sub

    ''' <summary>
    ''' Content-Range "bytes FIRST-LAST/TOTAL" (or "bytes */TOTAL"): the bytes are written at FIRST; a
    ''' complete upload becomes the file, otherwise 308 tells how much has arrived.
    ''' </summary>
    Private Sub __ReceiveChunk(objRequest As HttpListenerRequest, objResponse As HttpListenerResponse, strSession As String)
        Dim objSession = __dicSessions(strSession)
        Dim objRange As Match = Regex.Match(If(objRequest.Headers("Content-Range"), ""), "^bytes (?:(\d+)-\d+|\*)/(\d+|\*)$")
        If Not objRange.Success Then Throw New ArgumentException("Bad Content-Range")
        Dim lngReceived As Long
        Using objTemp As New FileStream(objSession.Value, FileMode.Open, FileAccess.Write)
            If objRange.Groups(1).Success Then
                objTemp.SetLength(Long.Parse(objRange.Groups(1).Value))
                objTemp.Position = objTemp.Length
                __Body(objRequest).CopyTo(objTemp)
            End If
            lngReceived = objTemp.Length
        End Using
        If objRange.Groups(2).Value <> "*" AndAlso lngReceived = Long.Parse(objRange.Groups(2).Value) Then
            __dicSessions.Remove(strSession)
            __Reply(objResponse, 200, __Describe(__Create(objSession.Key, objSession.Value)))
        Else
            If lngReceived > 0 Then objResponse.AddHeader("Range", "bytes=0-" & (lngReceived - 1))
            __Reply(objResponse, 308, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Makes the folder, or the file from the received bytes, in its first parent (or the store's root).
    ''' </summary>
    Private Function __Create(dicMetadata As Dictionary(Of String, Object), strContent As String) As String
        Dim strName As String = dicMetadata("name")
        If strName.Contains("/") OrElse strName = "." OrElse strName = ".." OrElse strName = "" Then Throw New ArgumentException("Bad name " & strName)
        Dim strParent As String = "root"
        If dicMetadata.ContainsKey("parents") AndAlso CType(dicMetadata("parents"), ArrayList).Count > 0 Then strParent = dicMetadata("parents")(0)
        Dim strParentPath As String = __PathOf(strParent)
        If Not Directory.Exists(strParentPath) Then Throw New ArgumentException("File not found: " & strParent)
        ' An existing item of the same name is reused or overwritten, while Drive would create a
        ' second item with its own id.
        Dim strTarget As String = Path.Combine(strParentPath, strName)
        If dicMetadata.ContainsKey("mimeType") AndAlso dicMetadata("mimeType") = FOLDER_MIME_TYPE Then
            Directory.CreateDirectory(strTarget)
        ElseIf strContent Is Nothing Then
            File.WriteAllBytes(strTarget, New Byte() {})
        Else
            File.Copy(strContent, strTarget, True)
            File.Delete(strContent)
        End If
        ' The returned id is the item's path relative to the store, not an opaque id as Drive
        ' issues.
        Return strTarget.Substring(__strStore.Length + 1)
    End Function

    ' An item's id is its path under the store, with "/" separators; "root" is the store itself.
    Private Function __PathOf(strId As String) As String
        If strId = "root" Then Return __strStore
        Dim strPath As String = Path.GetFullPath(Path.Combine(__strStore, strId))
        If Not strPath.StartsWith(__strStore & Path.DirectorySeparatorChar) Then Throw New ArgumentException("File not found: " & strId)
        Return strPath
    End Function

    Private Function __AllItems() As IEnumerable(Of String)
        Return Directory.EnumerateFileSystemEntries(__strStore, "*", SearchOption.AllDirectories).Select(Function(strPath) strPath.Substring(__strStore.Length + 1))
    End Function

    Private Function __Describe(strId As String) As Dictionary(Of String, Object)
        Dim strParent As String = Path.GetDirectoryName(strId)
        ' The mimeType is derived from the item being a folder or ending in ".zip", not kept from
        ' the uploaded metadata as Drive does.
        Return New Dictionary(Of String, Object) From {{"kind", "drive#file"}, {"id", strId}, {"name", Path.GetFileName(strId)},
            {"mimeType", If(Directory.Exists(__PathOf(strId)), FOLDER_MIME_TYPE, If(strId.EndsWith(".zip"), "application/zip", "application/octet-stream"))},
            {"parents", New String() {If(strParent = "", "root", strParent)}}}
    End Function

    ''' <summary>
    ''' The q terms joined by "and": name, mimeType (= or !=), trashed = false, 'ID' in parents.
    ''' </summary>
    Private Function __Matches(strId As String, strQuery As String) As Boolean
        Dim dicItem As Dictionary(Of String, Object) = __Describe(strId)
        ' Only this subset of Drive's query language is understood; or, not, contains and other
        ' fields end in the 400 reply.
        For Each strTerm As String In Regex.Split(strQuery.Trim(), "\s+and\s+").Where(Function(s) s <> "")
            Dim objTerm As Match = Regex.Match(strTerm, "^(name|mimeType)\s*(!?=)\s*'((?:[^'\\]|\\.)*)'$")
            If objTerm.Success Then
                Dim strValue As String = Regex.Replace(objTerm.Groups(3).Value, "\\(.)", "$1")
                If (dicItem(objTerm.Groups(1).Value) = strValue) <> (objTerm.Groups(2).Value = "=") Then Return False
            ElseIf Regex.IsMatch(strTerm, "^trashed\s*=\s*false$") Then
                ' Nothing in the store is trashed.
            ElseIf Regex.IsMatch(strTerm, "^'[^']*'\s+in\s+parents$") Then
                If CType(dicItem("parents"), String())(0) <> strTerm.Split("'"c)(1) Then Return False
            Else
                Throw New ArgumentException("Invalid Value: " & strTerm)
            End If
        Next
        Return True
    End Function

    Private Function __ReadMetadata(objRequest As HttpListenerRequest) As Dictionary(Of String, Object)
        Using objReader As New StreamReader(__Body(objRequest), Encoding.UTF8)
            Dim strBody As String = objReader.ReadToEnd()
            Return If(strBody.Trim() = "", New Dictionary(Of String, Object), __objJson.Deserialize(Of Dictionary(Of String, Object))(strBody))
        End Using
    End Function

    ' The client gzips the bodies it sends.
    Private Function __Body(objRequest As HttpListenerRequest) As Stream
        If objRequest.Headers("Content-Encoding") = "gzip" Then Return New Compression.GZipStream(objRequest.InputStream, Compression.CompressionMode.Decompress)
        Return objRequest.InputStream
    End Function

    Private Sub __Reply(objResponse As HttpListenerResponse, intStatus As Integer, objBody As Object)
        objResponse.StatusCode = intStatus
        Dim bytBody As Byte() = If(objBody Is Nothing, New Byte() {}, Encoding.UTF8.GetBytes(__objJson.Serialize(objBody)))
        If objBody IsNot Nothing Then objResponse.ContentType = "application/json; charset=UTF-8"
        objResponse.ContentLength64 = bytBody.Length
        objResponse.OutputStream.Write(bytBody, 0, bytBody.Length)
        objResponse.Close()
    End Sub

End Module
