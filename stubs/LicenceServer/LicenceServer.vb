' Stand-in for the licence/registration server: answers OnlineRegistration's form posts on this machine and always refuses.
Imports System.IO
Imports System.Net
Imports System.Text

''' <summary>
''' Listens on http://127.0.0.1:8731/ (or the prefix given as the first argument). Every post gets
''' the XML reply OnlineRegistration reads: one record with the action, a refusal error code and
''' message, and the posted fields echoed back. No registration is ever accepted.
''' </summary>
Module LicenceServer

    ''' <summary>The refusal: not one of the codes the registration dialog knows (101 to 107).</summary>
    Public Const REFUSED_CODE As Integer = 108
    Public Const REFUSED_MESSAGE As String = "Registration refused: this licence server issues no licences."

    Private ReadOnly __arrEchoedFields As String() = {"registration_id", "application_name", "company_name", "contact_person", "email_id", "mobile_no", "is_demo", "serial_key", "registration_key", "activation_key"}

    Sub Main(args As String())
        Dim strPrefix As String = If(args.Length > 0, args(0), "http://127.0.0.1:8731/")
        Dim objListener As New HttpListener()
        objListener.Prefixes.Add(strPrefix)
        objListener.Start()
        Console.WriteLine("licence server stand-in listening on " & strPrefix)
        Do
            Dim objContext As HttpListenerContext = objListener.GetContext()
            Try
                Dim dicFields As Dictionary(Of String, String) = __ReadForm(objContext.Request)
                Dim arrReply As Byte() = Encoding.UTF8.GetBytes(__Reply(dicFields).ToString())
                Console.WriteLine(objContext.Request.HttpMethod & " " & objContext.Request.RawUrl & " action=" & __Field(dicFields, "action") & " -> refused")
                objContext.Response.ContentType = "text/xml; charset=utf-8"
                objContext.Response.ContentLength64 = arrReply.Length
                objContext.Response.OutputStream.Write(arrReply, 0, arrReply.Length)
            Catch ex As Exception
                Console.WriteLine("error: " & ex.Message)
                objContext.Response.StatusCode = 500
            Finally
                objContext.Response.Close()
            End Try
        Loop
    End Sub

    ''' <summary>The fields of an application/x-www-form-urlencoded body.</summary>
    Private Function __ReadForm(objRequest As HttpListenerRequest) As Dictionary(Of String, String)
        Dim dicFields As New Dictionary(Of String, String)
        Dim strBody As String
        Using objReader As New StreamReader(objRequest.InputStream, Encoding.UTF8)
            strBody = objReader.ReadToEnd()
        End Using
        For Each strPair As String In strBody.Split("&"c)
            If strPair = "" Then Continue For
            Dim intEquals As Integer = strPair.IndexOf("="c)
            Dim strKey As String = If(intEquals < 0, strPair, strPair.Substring(0, intEquals))
            Dim strValue As String = If(intEquals < 0, "", strPair.Substring(intEquals + 1))
            dicFields(WebUtility.UrlDecode(strKey)) = WebUtility.UrlDecode(strValue)
        Next
        Return dicFields
    End Function

    Private Function __Field(dicFields As Dictionary(Of String, String), strName As String) As String
        Dim strValue As String = Nothing
        Return If(dicFields.TryGetValue(strName, strValue), strValue, "")
    End Function

    ''' <summary>
    ''' One record: action 1 for fetch_by_serial_key (whose "registration_id" field carries the
    ''' serial key, echoed as serial_key), 2 for register, -1 otherwise; then the refusal.
    ''' </summary>
    Private Function __Reply(dicFields As Dictionary(Of String, String)) As XDocument
        Dim objRecord As New XElement("result")
        Select Case __Field(dicFields, "action")
            Case "fetch_by_serial_key"
                objRecord.Add(New XElement("action", 1))
                objRecord.Add(New XElement("serial_key", __Field(dicFields, "registration_id")))
                objRecord.Add(New XElement("application_name", __Field(dicFields, "application_name")))
            Case "register"
                objRecord.Add(New XElement("action", 2))
                For Each strName As String In __arrEchoedFields
                    If dicFields.ContainsKey(strName) Then objRecord.Add(New XElement(strName, dicFields(strName)))
                Next
            Case Else
                objRecord.Add(New XElement("action", -1))
        End Select
        objRecord.Add(New XElement("is_active", 0))
        objRecord.Add(New XElement("error_code", REFUSED_CODE))
        objRecord.Add(New XElement("error", REFUSED_MESSAGE))
        objRecord.Add(New XElement("other", ""))
        Return New XDocument(New XDeclaration("1.0", "utf-8", Nothing), New XElement("registration", objRecord))
    End Function

End Module
