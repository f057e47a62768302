' Stand-in for Amazon S3: the calls AWSS3 makes (PutBucket, GetBucketAcl, ListObjects, PutObject,
' CopyObject, GetObject, DeleteObject), path-style over HTTP; each bucket is a folder and each object a file.
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions

Public Module S3StandIn

    Private __strRoot As String
    Private __intPageSize As Integer

    ''' <summary>
    ''' S3StandIn.exe PREFIX FOLDER [PAGESIZE]: serves on PREFIX (e.g. http://127.0.0.1:8733/), keeps the
    ''' buckets in FOLDER and lists at most PAGESIZE keys a page (S3's 1000 when not given).
    ''' </summary>
    Public Sub Main(ByVal Args As String())
        __strRoot = Args(1)
        __intPageSize = If(Args.Length > 2, CInt(Args(2)), 1000)
        Directory.CreateDirectory(__strRoot)
        Dim objListener As New HttpListener()
        objListener.Prefixes.Add(Args(0))
        objListener.Start()
        Console.WriteLine("S3 stand-in on " & Args(0))
        Do
            Dim objContext As HttpListenerContext = objListener.GetContext()
            Try
                __Handle(objContext)
            Catch ex As Exception
                __Reply(objContext, 500, __Error("InternalError", ex.Message))
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' No request is authenticated here: any Authorization header, or none, is accepted, whereas S3
    ''' answers a missing or wrong signature with 403.
    ''' </summary>
    Private Sub __Handle(ByVal Context As HttpListenerContext)
        Dim objRequest As HttpListenerRequest = Context.Request
        Dim strPath As String = objRequest.RawUrl.Split("?"c)(0).TrimStart("/"c)
        Dim strQuery As String = If(objRequest.RawUrl.Contains("?"), objRequest.RawUrl.Substring(objRequest.RawUrl.IndexOf("?"c) + 1), "")
        Dim strBucket As String = Uri.UnescapeDataString(strPath.Split("/"c)(0))
        Dim strKey As String = If(strPath.Contains("/"), Uri.UnescapeDataString(strPath.Substring(strPath.IndexOf("/"c) + 1)), "")
        Dim strBucketFolder As String = Path.Combine(__strRoot, strBucket)

        If strKey = "" AndAlso objRequest.HttpMethod = "PUT" Then
            If Directory.Exists(strBucketFolder) Then
                __Reply(Context, 409, __Error("BucketAlreadyOwnedByYou", "Your previous request to create the named bucket succeeded and you already own it."))
            Else
                ' Any bucket name is accepted here, unlike S3, which rejects names that break its
                ' bucket naming rules.
                Directory.CreateDirectory(strBucketFolder)
                __Reply(Context, 200, Nothing)
            End If
        ElseIf Not Directory.Exists(strBucketFolder) Then
            __Reply(Context, 404, __Error("NoSuchBucket", "The specified bucket does not exist"))
        ElseIf strKey = "" AndAlso strQuery.Split("&"c).Contains("acl") Then
            ' The owner is the caller's access key: this stand-in has no other accounts.
            Dim strOwner As String = Regex.Match(objRequest.Headers("Authorization") & "", "Credential=([^/]*)").Groups(1).Value
            __Reply(Context, 200, <AccessControlPolicy>
                                      <Owner><ID><%= strOwner %></ID><DisplayName><%= strOwner %></DisplayName></Owner>
                                      <AccessControlList>
                                          <Grant>
                                              <Grantee xmlns:xsi="http://www.w3.org/2001/XMLSchema-instance" xsi:type="CanonicalUser"><ID><%= strOwner %></ID><DisplayName><%= strOwner %></DisplayName></Grantee>
                                              <Permission>FULL_CONTROL</Permission>
                                          </Grant>
                                      </AccessControlList>
                                  </AccessControlPolicy>)
        ElseIf strKey = "" Then
            __List(Context, strBucket, strBucketFolder, strQuery)
        Else
            Dim strFile As String = __ObjectFile(strBucketFolder, strKey)
            Select Case objRequest.HttpMethod
                Case "PUT"
                    If objRequest.Headers("x-amz-copy-source") IsNot Nothing Then
                        __Copy(Context, strFile)
                    Else
                        ' A Content-MD5 header is not checked here, whereas S3 rejects a body
                        ' whose digest does not match it.
                        File.WriteAllBytes(strFile, __ReadBody(objRequest))
                        Context.Response.AddHeader("ETag", __ETag(strFile))
                        __Reply(Context, 200, Nothing)
                    End If
                Case "GET"
                    If Not File.Exists(strFile) Then
                        __Reply(Context, 404, __Error("NoSuchKey", "The specified key does not exist."))
                    Else
                        ' A Range header is ignored and the whole object is sent with 200, unlike
                        ' S3, which answers a range with 206 and only the bytes asked for.
                        Dim bytContent As Byte() = File.ReadAllBytes(strFile)
                        Context.Response.ContentType = "application/octet-stream"
                        Context.Response.AddHeader("ETag", __ETag(strFile))
                        Context.Response.AddHeader("Last-Modified", File.GetLastWriteTimeUtc(strFile).ToString("r"))
                        Context.Response.ContentLength64 = bytContent.Length
                        Context.Response.OutputStream.Write(bytContent, 0, bytContent.Length)
                        Context.Response.Close()
                    End If
                Case "DELETE"
                    File.Delete(strFile)
                    __Reply(Context, 204, Nothing)
                ' HEAD on an object gets 405 here, where S3 returns the object's headers without a
                ' body.
                Case Else
                    __Reply(Context, 405, __Error("MethodNotAllowed", "The specified method is not allowed against this resource."))
            End Select
        End If
    End Sub

    ''' <summary>
    ''' ListObjects (version 1): keys in order after the marker, a page at a time. As S3 does without a
    ''' delimiter, no NextMarker is sent: the next page starts after the last key listed.
    ''' </summary>
    Private Sub __List(ByVal Context As HttpListenerContext, ByVal BucketName As String, ByVal BucketFolder As String, ByVal Query As String)
        ' Only marker and prefix are read here. max-keys and delimiter are ignored, so the page
        ' size is always the one given at startup and no CommonPrefixes come back, unlike S3.
        Dim strMarker As String = ""
        Dim strPrefix As String = ""
        For Each strPair As String In Query.Split("&"c)
            Dim strValue As String = Uri.UnescapeDataString(strPair.Substring(strPair.IndexOf("="c) + 1).Replace("+", " "))
            If strPair.StartsWith("marker=") Then strMarker = strValue
            If strPair.StartsWith("prefix=") Then strPrefix = strValue
        Next
        Dim lstKeys As List(Of String) = Directory.GetFiles(BucketFolder).Select(Function(f) Uri.UnescapeDataString(Path.GetFileName(f))) _
            .Where(Function(k) k.StartsWith(strPrefix, StringComparison.Ordinal) AndAlso String.CompareOrdinal(k, strMarker) > 0) _
            .OrderBy(Function(k) k, StringComparer.Ordinal).ToList()
        Dim lstPage As List(Of String) = lstKeys.Take(__intPageSize).ToList()
        __Reply(Context, 200, <ListBucketResult>
                                  <Name><%= BucketName %></Name>
                                  <Prefix><%= strPrefix %></Prefix>
                                  <Marker><%= strMarker %></Marker>
                                  <MaxKeys><%= __intPageSize %></MaxKeys>
                                  <IsTruncated><%= If(lstKeys.Count > lstPage.Count, "true", "false") %></IsTruncated>
                                  <%= From strKey In lstPage Let strFile = __ObjectFile(BucketFolder, strKey) Select
                                      <Contents>
                                          <Key><%= strKey %></Key>
                                          <LastModified><%= File.GetLastWriteTimeUtc(strFile).ToString("yyyy-MM-ddTHH:mm:ss.fffZ") %></LastModified>
                                          <ETag><%= __ETag(strFile) %></ETag>
                                          <Size><%= New FileInfo(strFile).Length %></Size>
                                          <StorageClass>STANDARD</StorageClass>
                                      </Contents> %>
                              </ListBucketResult>)
    End Sub

    ''' <summary>
    ''' CopyObject: x-amz-copy-source names the source as bucket/key, URL-encoded.
    ''' </summary>
    Private Sub __Copy(ByVal Context As HttpListenerContext, ByVal TargetFile As String)
        Dim strSource As String = Uri.UnescapeDataString(Context.Request.Headers("x-amz-copy-source").Split("?"c)(0)).TrimStart("/"c)
        Dim strSourceFolder As String = Path.Combine(__strRoot, strSource.Split("/"c)(0))
        Dim strSourceFile As String = __ObjectFile(strSourceFolder, strSource.Substring(strSource.IndexOf("/"c) + 1))
        If Not Directory.Exists(strSourceFolder) Then
            __Reply(Context, 404, __Error("NoSuchBucket", "The specified bucket does not exist"))
        ElseIf Not File.Exists(strSourceFile) Then
            __Reply(Context, 404, __Error("NoSuchKey", "The specified key does not exist."))
        Else
            File.Copy(strSourceFile, TargetFile, True)
            __Reply(Context, 200, <CopyObjectResult>
                                      <LastModified><%= File.GetLastWriteTimeUtc(TargetFile).ToString("yyyy-MM-ddTHH:mm:ss.fffZ") %></LastModified>
                                      <ETag><%= __ETag(TargetFile) %></ETag>
                                  </CopyObjectResult>)
        End If
    End Sub

    ''' <summary>
    ''' The request body; an aws-chunked body (the SDK's signed chunks, with a checksum trailer) is
    ''' decoded to its data.
    ''' </summary>
    Private Function __ReadBody(ByVal Request As HttpListenerRequest) As Byte()
        Dim objBody As New MemoryStream()
        Request.InputStream.CopyTo(objBody)
        Dim bytBody As Byte() = objBody.ToArray()
        If Not (Request.Headers("x-amz-content-sha256") & "").StartsWith("STREAMING-") Then Return bytBody

        ' Chunk signatures are skipped here rather than verified as S3 verifies them; only each
        ' chunk's hex size before the semicolon is used.
        Dim objData As New MemoryStream()
        Dim intAt As Integer = 0
        Do
            Dim intLineEnd As Integer = Array.IndexOf(bytBody, CByte(10), intAt)
            Dim strHeader As String = Encoding.ASCII.GetString(bytBody, intAt, intLineEnd - intAt).Trim()
            Dim intSize As Integer = Convert.ToInt32(strHeader.Split(";"c)(0), 16)
            If intSize = 0 Then Exit Do
            objData.Write(bytBody, intLineEnd + 1, intSize)
            intAt = intLineEnd + 1 + intSize + 2
        Loop
        Return objData.ToArray()
    End Function

    Private Function __ObjectFile(ByVal BucketFolder As String, ByVal Key As String) As String
        Return Path.Combine(BucketFolder, Uri.EscapeDataString(Key))
    End Function

    Private Function __ETag(ByVal FileName As String) As String
        Using objMD5 As MD5 = MD5.Create()
            Return """" & BitConverter.ToString(objMD5.ComputeHash(File.ReadAllBytes(FileName))).Replace("-", "").ToLower() & """"
        End Using
    End Function

    Private Function __Error(ByVal Code As String, ByVal Message As String) As XElement
        Return <Error><Code><%= Code %></Code><Message><%= Message %></Message><RequestId><%= Guid.NewGuid().ToString("N") %></RequestId></Error>
    End Function

    Private Sub __Reply(ByVal Context As HttpListenerContext, ByVal Status As Integer, ByVal Body As XElement)
        Context.Response.StatusCode = Status
        If Body IsNot Nothing Then
            Dim bytBody As Byte() = Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""UTF-8""?>" & Body.ToString(SaveOptions.DisableFormatting))
            Context.Response.ContentType = "application/xml"
            Context.Response.ContentLength64 = bytBody.Length
            Context.Response.OutputStream.Write(bytBody, 0, bytBody.Length)
        End If
        Context.Response.Close()
    End Sub

End Module
