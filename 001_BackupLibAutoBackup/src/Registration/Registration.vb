' Registers a copy of the program with a web service and gathers machine identity for its
' registration key. GetRegistrationDetails and Register build url-encoded POST bodies and send
' them through __CreateWebRequest. That method first applies the proxy table to the process-wide
' WebRequest.DefaultWebProxy and then stores the live request in __objRequest, which the caller
' reads the response from. Each XML reply is loaded into a DataSet by __ParseResult. Its first row
' is read both by __ParseError, for the outcome codes, and by FetchFields, for the record values.
' CompInfo reads the domain or workgroup join state through netapi32 and builds a hardware string
' from WMI processor and network-adapter values.
Imports System.Runtime.InteropServices
Imports System.Net.WebRequestMethods
Imports System.ComponentModel
Imports BackupLib.AutoBackup.Core.AppConstants
Imports BackupLib.AutoBackup.Core.CommonFunctions
Imports System.Management
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports System.Web
Imports System.Net
Imports System.Data

Namespace Registration
''' <summary>
''' Holds one registration record whose fields mirror the first row of a service reply. Every call
''' overwrites __objRequest, RequestText and RequestOutput, so those members only describe the most
''' recent request.
''' </summary>
Public NotInheritable Class OnlineRegistration

#Region "Public Member Declarations"

    ''' <summary>
    ''' Can be set only through the write-only IsDuplicate property and is read only when Register
    ''' posts it. __LoadDefaultValues resets it to Unspecified.
    ''' </summary>
    Private __enmIsDuplicate As Synapse_BooleanEnum
    ''' <summary>
    ''' Filled from the first reply row by __ParseError. It is Nothing when the reply held no usable
    ''' row, and __LoadDefaultValues does not reset it.
    ''' </summary>
    Private __objRegError As RegistrationError
    Private __dtExpiryDate As Date
    Private __strActivationKey As String
    Private __strRegistrationKey As String
    Private __strSerialKey As String
    Private __strMobileNo As String
    Private __strEmailId As String
    Private __strContactPerson As String
    Private __enmIsDemo As Synapse_BooleanEnum
    Private __strAdditionalInfo As String
    Private __strApplicationName As String
    Private __enmIsActive As Synapse_BooleanEnum
    ''' <summary>
    ''' MinuteLimit and CompanyPrefix are never filled from a reply, and FetchFields resets them to
    ''' 0 and "" through __LoadDefaultValues.
    ''' </summary>
    Private __intMinuteLimit As Integer
    Private __strCompanyPrefix As String
    Private __dtRegistrationDate As Date
    Private __strCompanyName As String
    ''' <summary>
    ''' Only the first row is read, in __BindProxyIfRequired, before each request. Nothing means
    ''' requests go out with no proxy.
    ''' </summary>
    Private __dtProxySettings As DataTable
    Private __intRegistrationId As Integer

#End Region

#Region "Protected Member Declarations"

    ''' <summary>
    ''' Raw response text of the last call. It is cleared at the start of each call, so a failed
    ''' call leaves it empty rather than holding an older reply.
    ''' </summary>
    Private __strRequestOutput As String
    ''' <summary>
    ''' The url-encoded body of the last request, or empty when that request had no fields.
    ''' </summary>
    Private __strRequestText As String
    ''' <summary>
    ''' Created per call by __CreateWebRequest, and read by the caller right afterwards to get the
    ''' response.
    ''' </summary>
    Private __objRequest As HttpWebRequest
    Private __blnProxyBind As Boolean

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Assigning a new table affects the next request, because the proxy is rebound from this table
    ''' every time a request is created.
    ''' </summary>
    Public Property ProxySettings() As DataTable
        Set(ByVal values As DataTable)
            __dtProxySettings = values
        End Set
        Get
            Return __dtProxySettings
        End Get
    End Property

    Public Property RegistrationId() As Integer
        Set(ByVal values As Integer)
            __intRegistrationId = values
        End Set
        Get
            Return __intRegistrationId
        End Get
    End Property

    Public Property CompanyName() As String
        Set(ByVal values As String)
            __strCompanyName = values
        End Set
        Get
            Return __strCompanyName
        End Get
    End Property

    Public Property RegistrationDate() As Date
        Set(ByVal values As Date)
            __dtRegistrationDate = values
        End Set
        Get
            Return __dtRegistrationDate
        End Get
    End Property

    Public Property CompanyPrefix() As String
        Set(ByVal values As String)
            __strCompanyPrefix = values
        End Set
        Get
            Return __strCompanyPrefix
        End Get
    End Property

    Public Property MinuteLimit() As Integer
        Set(ByVal values As Integer)
            __intMinuteLimit = values
        End Set
        Get
            Return __intMinuteLimit
        End Get
    End Property

    Public Property IsActive() As Synapse_BooleanEnum
        Set(ByVal values As Synapse_BooleanEnum)
            __enmIsActive = values
        End Set
        Get
            Return __enmIsActive
        End Get
    End Property

    Public Property ApplicationName() As String
        Set(ByVal values As String)
            __strApplicationName = values
        End Set
        Get
            Return __strApplicationName
        End Get
    End Property

    Public Property AdditionalInfo() As String
        Set(ByVal values As String)
            __strAdditionalInfo = values
        End Set
        Get
            Return __strAdditionalInfo
        End Get
    End Property

    ''' <summary>
    ''' Posted by Register as the numeric value of the enum, and filled back from the reply's
    ''' is_demo column.
    ''' </summary>
    Public Property IsDemo() As Synapse_BooleanEnum
        Set(ByVal values As Synapse_BooleanEnum)
            __enmIsDemo = values
        End Set
        Get
            Return __enmIsDemo
        End Get
    End Property

    Public Property ContactPerson() As String
        Set(ByVal values As String)
            __strContactPerson = values
        End Set
        Get
            Return __strContactPerson
        End Get
    End Property

    Public Property EmailId() As String
        Set(ByVal values As String)
            __strEmailId = values
        End Set
        Get
            Return __strEmailId
        End Get
    End Property

    Public Property MobileNo() As String
        Set(ByVal values As String)
            __strMobileNo = values
        End Set
        Get
            Return __strMobileNo
        End Get
    End Property

    Public Property SerialKey() As String
        Set(ByVal values As String)
            __strSerialKey = values
        End Set
        Get
            Return __strSerialKey
        End Get
    End Property

    Public Property RegistrationKey() As String
        Set(ByVal values As String)
            __strRegistrationKey = values
        End Set
        Get
            Return __strRegistrationKey
        End Get
    End Property

    Public Property ActivationKey() As String
        Set(ByVal values As String)
            __strActivationKey = values
        End Set
        Get
            Return __strActivationKey
        End Get
    End Property

    Public Property ExpiryDate() As Date
        Set(ByVal values As Date)
            __dtExpiryDate = values
        End Set
        Get
            Return __dtExpiryDate
        End Get
    End Property

    Public Property RegError() As RegistrationError
        Set(ByVal values As RegistrationError)
            __objRegError = values
        End Set
        Get
            Return __objRegError
        End Get
    End Property

    ''' <summary>
    ''' Write-only because the value is only needed as input to Register, which reads the backing
    ''' field directly.
    ''' </summary>
    Public WriteOnly Property IsDuplicate() As Synapse_BooleanEnum
        Set(ByVal values As Synapse_BooleanEnum)
            __enmIsDuplicate = values
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The setter is Protected, and the class is NotInheritable, so only this class writes the
    ''' response text.
    ''' </summary>
    Public Property RequestOutput() As String
        Protected Set(value As String)
            __strRequestOutput = value
        End Set
        Get
            Return __strRequestOutput
        End Get
    End Property

    Public Property RequestText() As String
        Protected Set(value As String)
            __strRequestText = value
        End Set
        Get
            Return __strRequestText
        End Get
    End Property

    ''' <summary>
    ''' With no proxy table, every request made by this instance clears the process-wide default
    ''' proxy and connects directly.
    ''' </summary>
    Sub New()
        __dtProxySettings = Nothing
        __LoadDefaultValues()
    End Sub

    ''' <summary>
    ''' The table is kept by reference and read again on every request, so later edits to its first
    ''' row take effect on the next call.
    ''' </summary>
    Sub New(ByVal ProxySettings As DataTable)

        __dtProxySettings = ProxySettings
        __LoadDefaultValues()

    End Sub

    ''' <summary>
    ''' Posts the FETCH_BY_SERIAL_KEY action with the serial key sent in the registration_id field,
    ''' then parses the XML reply. RegError on this instance is always refreshed. The record
    ''' properties are overwritten, after being reset, only when BindProperties is True. Either way,
    ''' the parsed DataSet is returned so the caller can read other columns.
    ''' </summary>
    Public Function GetRegistrationDetails(ByVal URL As String, ByVal strSerialKey As String, Optional ByVal BindProperties As Boolean = False) As DataSet

        Dim dsResult As DataSet = Nothing

        Try

            Dim NVC As Collections.Specialized.NameValueCollection = Nothing
            Dim strResponse As String = ""

            ' Cleared first so that, if the request throws, RequestOutput does not still show the
            ' previous call's reply.
            RequestOutput = ""

            NVC = New Collections.Specialized.NameValueCollection

            NVC.Add("action", Register_Actions.FETCH_BY_SERIAL_KEY)
            NVC.Add("registration_id", strSerialKey)
            NVC.Add("application_name", "Auto_Backup")

            ' This must run before GetResponse, because it assigns __objRequest and writes the
            ' request body that GetResponse completes.
            __CreateWebRequest(URL, "POST", "", NVC)

            ' GetResponse raises WebException for HTTP error statuses, and the Catch passes it on
            ' to the caller.
            Using objWebResponse As HttpWebResponse = __objRequest.GetResponse()

                Using objStream As Stream = objWebResponse.GetResponseStream

                    ' The body is always decoded as UTF-8, whatever charset the server declares.
                    Using objReader As StreamReader = New StreamReader(objStream, System.Text.Encoding.UTF8)

                        strResponse = objReader.ReadToEnd()
                        RequestOutput = strResponse

                    End Using

                End Using

            End Using

            dsResult = __ParseResult(strResponse)

            ' The outcome codes come from the same first row as the record values, so one reply
            ' carries both.
            __objRegError = __ParseError(dsResult)

            If BindProperties Then
                FetchFields(dsResult)
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return dsResult

    End Function

    ''' <summary>
    ''' Posts every current property with the REGISTER action, but does not update this instance. A
    ''' new OnlineRegistration is filled from the reply and returned. That new object has no proxy
    ''' table and empty RequestText and RequestOutput, while this instance keeps the request and
    ''' reply text. If the reply has no row, the returned object holds defaults and a RegError of
    ''' Nothing.
    ''' </summary>
    Public Function Register(ByVal URL As String) As OnlineRegistration

        Dim objReg As OnlineRegistration = Nothing

        Try

            Dim NVC As Collections.Specialized.NameValueCollection = Nothing
            Dim strResponse As String = ""

            RequestOutput = ""

            NVC = New Collections.Specialized.NameValueCollection

            NVC.Add("action", Register_Actions.REGISTER)
            ' The integer and enum values are added as text. With default values, for example,
            ' registration_id is sent as "0".
            NVC.Add("registration_id", RegistrationId)
            NVC.Add("application_name", "Auto_Backup")
            NVC.Add("company_name", CompanyName)
            NVC.Add("contact_person", ContactPerson)
            NVC.Add("email_id", EmailId)
            NVC.Add("mobile_no", MobileNo)
            NVC.Add("is_demo", IsDemo)
            ' The backing field is used because IsDuplicate has no getter.
            NVC.Add("is_duplicate", __enmIsDuplicate)
            NVC.Add("serial_key", SerialKey)
            NVC.Add("registration_key", RegistrationKey)
            NVC.Add("activation_key", ActivationKey)

            __CreateWebRequest(URL, "POST", "", NVC)

            Using objWebResponse As HttpWebResponse = __objRequest.GetResponse()

                Using objStream As Stream = objWebResponse.GetResponseStream

                    Using objReader As StreamReader = New StreamReader(objStream, System.Text.Encoding.UTF8)

                        strResponse = objReader.ReadToEnd()
                        RequestOutput = strResponse

                    End Using

                End Using

            End Using

            ' Built with the parameterless constructor, so any later request from this returned
            ' object would clear the default proxy.
            objReg = New OnlineRegistration

            Dim dsResult As DataSet

            ' Private members of the new instance are reachable here because the calling code is
            ' in the same class.
            dsResult = objReg.__ParseResult(strResponse)

            objReg.__objRegError = objReg.__ParseError(dsResult)

            objReg.FetchFields(dsResult)

        Catch ex As Exception
            Throw ex
        End Try

        Return objReg

    End Function

    ''' <summary>
    ''' Copies the first row of the first table into the record properties and returns True.
    ''' __LoadDefaultValues runs before validation, so an invalid or empty DataSet returns False and
    ''' leaves the record cleared rather than stale. Missing columns fall back to the defaults given
    ''' here. For example, a reply without is_active becomes -1, which maps to Unspecified.
    ''' </summary>
    Public Function FetchFields(ByVal dsResult As DataSet) As Boolean

        Dim blnRetVal As Boolean = False

        Try

            Dim drRegInfo As DataRow = Nothing

            __LoadDefaultValues()

            If IsValidDataSet(dsResult, False) = False Then Return False

            'IsValidDataSet already validates for rowcount
            drRegInfo = dsResult.Tables(0).Rows(0)

            CompanyName = BindDBValue(drRegInfo, "company_name", "")
            RegistrationDate = BindDBDate(drRegInfo, "last_registered_time", "yyyy-MM-dd")
            ApplicationName = BindDBValue(drRegInfo, "application_name", "")
            AdditionalInfo = BindDBValue(drRegInfo, "additional_info", "")
            ' The -1 default is not a Yes or No value, so a missing or unrecognised is_demo
            ' becomes Unspecified.
            IsDemo = __BindRegBooleanValue(BindDBValue(drRegInfo, "is_demo", -1))
            ContactPerson = BindDBValue(drRegInfo, "contact_person", "")
            EmailId = BindDBValue(drRegInfo, "email_id", "")
            MobileNo = BindDBValue(drRegInfo, "mobile_no", "")
            SerialKey = BindDBValue(drRegInfo, "serial_key", "")
            RegistrationKey = BindDBValue(drRegInfo, "registration_key", "")
            ActivationKey = BindDBValue(drRegInfo, "activation_key", "")
            ' Both dates are parsed with the yyyy-MM-dd pattern.
            ExpiryDate = BindDBDate(drRegInfo, "expiry_date", "yyyy-MM-dd")
            IsActive = __BindRegBooleanValue(BindDBValue(drRegInfo, "is_active", -1))
            ' The 0 default matches the reset value, so a reply without registration_id leaves
            ' RegistrationId at 0.
            RegistrationId = BindDBValue(drRegInfo, "registration_id", 0)

            blnRetVal = True

        Catch ex As Exception
            Throw ex
        End Try

        Return blnRetVal

    End Function

    ''' <summary>
    ''' Accepts only the integer values of No and Yes, and maps anything else to Unspecified. For
    ''' example, 5 or -1 gives Unspecified.
    ''' </summary>
    Private Function __BindRegBooleanValue(ByVal Value As Integer) As Synapse_BooleanEnum

        Dim RetVal As Synapse_BooleanEnum = Synapse_BooleanEnum.Unspecified

        Try

            Select Case Value

                Case Synapse_BooleanEnum.No
                    RetVal = Synapse_BooleanEnum.No
                Case Synapse_BooleanEnum.Yes
                    RetVal = Synapse_BooleanEnum.Yes
                Case Else : RetVal = Synapse_BooleanEnum.Unspecified

            End Select

        Catch ex As Exception
            Throw ex
        End Try

        Return RetVal

    End Function

    ''' <summary>
    ''' Returns Nothing for an invalid or empty DataSet. Otherwise it reads the action, error_code,
    ''' error and other columns of the first row, using -1 for missing codes and "" for missing
    ''' texts.
    ''' </summary>
    Friend Function __ParseError(ByVal dsResult As DataSet) As RegistrationError

        Dim objRegError As RegistrationError = Nothing

        Try

            Dim drRegInfo As DataRow = Nothing

            If IsValidDataSet(dsResult, False) = False Then Return Nothing

            objRegError = New RegistrationError

            'IsValidDataSet already validates for rowcount
            drRegInfo = dsResult.Tables(0).Rows(0)

            objRegError.Action = BindDBValue(drRegInfo, "action", -1)
            objRegError.ErrorCode = BindDBValue(drRegInfo, "error_code", -1)
            objRegError.ErrorMsg = BindDBValue(drRegInfo, "error", "")
            objRegError.Other = BindDBValue(drRegInfo, "other", "")

        Catch ex As Exception
            Throw ex
        End Try

        Return objRegError

    End Function

    ''' <summary>
    ''' DataSet.ReadXml infers tables from the element structure of the reply. Text that is not
    ''' well-formed XML throws, and the exception reaches the caller.
    ''' </summary>
    Private Function __ParseResult(ByVal strOutput As String) As DataSet

        Dim dsRetVal As DataSet = Nothing

        Try

            dsRetVal = New DataSet
            dsRetVal.ReadXml(New StringReader(strOutput))

        Catch ex As Exception
            Throw ex
        End Try

        Return dsRetVal

    End Function

    ''' <summary>
    ''' Resets only the record fields. The proxy table, RegError, the request and the request and
    ''' reply texts are left as they are.
    ''' </summary>
    Private Sub __LoadDefaultValues()

        __enmIsActive = Synapse_BooleanEnum.Unspecified
        __enmIsDemo = Synapse_BooleanEnum.Unspecified
        __dtExpiryDate = Date.MinValue
        __dtRegistrationDate = Date.MinValue
        __intMinuteLimit = 0
        __intRegistrationId = 0
        __strActivationKey = ""
        __strAdditionalInfo = ""
        __strApplicationName = ""
        __strCompanyName = ""
        __strCompanyPrefix = ""
        __strContactPerson = ""
        __strEmailId = ""
        __strMobileNo = ""
        __strRegistrationKey = ""
        __strSerialKey = ""

        __enmIsDuplicate = Synapse_BooleanEnum.Unspecified

    End Sub

    ''' <summary>
    ''' Binds the proxy, creates the request and writes the form body when fields are given. The
    ''' request is stored in __objRequest and not sent for its response here. The caller calls
    ''' GetResponse next.
    ''' </summary>
    Private Sub __CreateWebRequest(ByVal URL As String, ByVal Method As String, Optional ByVal Referer As String = "", Optional ByVal Fields As Collections.Specialized.NameValueCollection = Nothing)

        Dim arrFields As Byte() = {}
        Dim strFields As String = ""

        RequestText = ""

        ' Runs before WebRequest.Create because a new request takes WebRequest.DefaultWebProxy as
        ' its proxy when it is created.
        __BindProxyIfRequired()

        __objRequest = CType(WebRequest.Create(URL), HttpWebRequest)
        __objRequest.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.0; en-US; rv:1.9.0.5) Gecko/2008120122 Firefox/3.0.5"
        __objRequest.ContentType = "application/x-www-form-urlencoded"
        __objRequest.Accept = "*/*"
        ' Redirects are not followed, so a redirect reply is read as it stands instead of the
        ' target page.
        __objRequest.AllowAutoRedirect = False
        __objRequest.ProtocolVersion = HttpVersion.Version11
        ' With KeepAlive off, the connection is closed after each call.
        __objRequest.KeepAlive = False
        ' Both timeouts are in milliseconds. 1,000,000,000 ms is about 11.6 days, so in practice a
        ' slow server is waited on almost indefinitely.
        __objRequest.Timeout = 1000000000
        __objRequest.ReadWriteTimeout = 1000000000
        ' The callback accepts a certificate only when there are no SSL policy errors.
        __objRequest.ServerCertificateValidationCallback =
            New System.Net.Security.RemoteCertificateValidationCallback(Function(sender, certificate, chain, policyErrors) policyErrors = System.Net.Security.SslPolicyErrors.None)

        ' Callers in this class pass "", so no Referer header is sent.
        If Referer <> "" Then __objRequest.Referer = Referer

        __objRequest.Method = Method

        ' When Fields is Nothing, no body is written and ContentLength is left unset.
        If Fields IsNot Nothing Then

            ' Create a string like "val1=xxx&val2=yyy"
            strFields = __ToQueryString(Fields)

            RequestText = strFields

            ' ContentLength must match the encoded byte count. Because UrlEncode output is ASCII,
            ' a 27-character body is also 27 bytes.
            arrFields = System.Text.Encoding.UTF8.GetBytes(strFields)
            __objRequest.ContentLength = arrFields.Length

            ' Push request to the wire.
            Using objReqStream As Stream = __objRequest.GetRequestStream()

                ' Writing the body here means GetResponse afterwards only has to wait for the
                ' reply.
                objReqStream.Write(arrFields, 0, arrFields.Length)

                objReqStream.Close()

            End Using

        End If

    End Sub

    ''' <summary>
    ''' Url-encodes each key and value and joins the pairs with "&amp;". For example, company_name
    ''' "A&amp;B" and mobile_no "1 2" give "company_name=A%26B&amp;mobile_no=1+2". A key added twice
    ''' sends its values joined by commas, which is how the NameValueCollection indexer returns
    ''' them. An empty collection gives "".
    ''' </summary>
    Private Function __ToQueryString(ByVal Fields As Collections.Specialized.NameValueCollection) As String

        Dim RetVal As String = ""
        Dim Key As String = ""

        For Each Key In Fields.AllKeys
            RetVal &= HttpUtility.UrlEncode(Key) & "=" & HttpUtility.UrlEncode(Fields(Key)) & "&"
        Next

        ' A literal "&" inside a value is encoded as %26, so only the trailing separator is
        ' removed here.
        RetVal = RetVal.TrimEnd("&")

        Return RetVal

    End Function

    ''' <summary>
    ''' Sets the process-wide WebRequest.DefaultWebProxy from the first row of the proxy table. With
    ''' no table, or UseProxy not parsed as Yes, the proxy is Nothing and connections are direct.
    ''' With SystemProxy set to Yes, the system proxy is used. Otherwise a WebProxy is built from
    ''' ProxyServer and ProxyPort, with optional credentials. The setting is shared, so it also
    ''' affects other requests in the process.
    ''' </summary>
    Private Sub __BindProxyIfRequired()

        ' An Integer despite its prefix. It is reused for the UseProxy and SystemProxy values.
        Dim blnUseProxy As Integer = 0
        Dim objNetCredential As NetworkCredential = Nothing

        'Set default proxy if proxy settings are not there
        If __dtProxySettings Is Nothing Then
            WebRequest.DefaultWebProxy = Nothing
            Exit Sub
        End If

        'Use Proxy
        If IsDBSettingAvailable("UseProxy", __dtProxySettings) AndAlso _
            Integer.TryParse(__dtProxySettings.Rows(0)("UseProxy"), blnUseProxy) AndAlso _
            blnUseProxy = Synapse_BooleanEnum.Yes Then

            ' Reset before it is reused to parse SystemProxy.
            blnUseProxy = 0
            'If use proxy is enabled then system proxy is checked
            If IsDBSettingAvailable("SystemProxy", __dtProxySettings) AndAlso _
                Integer.TryParse(__dtProxySettings.Rows(0)("SystemProxy"), blnUseProxy) AndAlso _
                blnUseProxy = Synapse_BooleanEnum.Yes Then

                WebRequest.DefaultWebProxy = WebRequest.GetSystemWebProxy

            Else

                ' ProxyServer is read without an availability check, so the table must hold that
                ' column whenever UseProxy is Yes and SystemProxy is not.
                Dim strProxy As String = ""

                'Proxy server name
                strProxy = __dtProxySettings.Rows(0)("ProxyServer")

                'Proxy port
                If IsDBSettingAvailable("ProxyPort", __dtProxySettings) AndAlso _
                    __dtProxySettings.Rows(0)("ProxyPort").ToString.Trim <> "" Then

                    ' The port is appended only when it is not blank. For example, server "host"
                    ' and port 8080 give "host:8080".
                    strProxy &= ":" & __dtProxySettings.Rows(0)("ProxyPort")

                End If

                Dim objWebProxy As New WebProxy(strProxy)

                'Proxy Authentication
                Dim intAuth As Integer = 0
                ' Credentials are attached only when ProxyAuth parses to Yes. Each of the user
                ' name, password and domain is set only when its column exists.
                If IsDBSettingAvailable("ProxyAuth", __dtProxySettings) AndAlso _
                    Integer.TryParse(__dtProxySettings.Rows(0)("ProxyAuth"), intAuth) AndAlso _
                    intAuth = Synapse_BooleanEnum.Yes Then

                    objNetCredential = New NetworkCredential

                    'Proxy Authentication User Name
                    If __dtProxySettings.Columns.Contains("ProxyAuthUser") Then
                        objNetCredential.UserName = __dtProxySettings.Rows(0)("ProxyAuthUser")
                    End If

                    'Proxy Authentication Password
                    If __dtProxySettings.Columns.Contains("ProxyAuthPwd") Then
                        objNetCredential.Password = __dtProxySettings.Rows(0)("ProxyAuthPwd")
                    End If

                    'Proxy Domain Name
                    If __dtProxySettings.Columns.Contains("ProxyDomain") Then
                        objNetCredential.Domain = __dtProxySettings.Rows(0)("ProxyDomain")
                    End If

                    objWebProxy.Credentials = objNetCredential

                End If

                ' Replaces the process-wide default, so the request created next uses this proxy.
                WebRequest.DefaultWebProxy = objWebProxy

            End If

        Else

            ' UseProxy is missing, not numeric or not Yes, so requests connect directly.
            WebRequest.DefaultWebProxy = Nothing

        End If

        __blnProxyBind = True

    End Sub

#Region "Registration Error Class"

    ''' <summary>
    ''' Class to hold error information after a registration operation
    ''' </summary>
    Public NotInheritable Class RegistrationError

        ''' <summary>
        ''' Action and ErrorCode are filled by __ParseError from integer columns, using -1 when a
        ''' column is missing.
        ''' </summary>
        Private __enmAction As Synapse_RegActionEnum
        Private __enmErrorCode As Synapse_RegErrorCodeEnums
        Private __strOther As String
        Private __strErrorMsg As String

        Public Property ErrorMsg() As String
            Set(ByVal values As String)
                __strErrorMsg = values
            End Set
            Get
                Return __strErrorMsg
            End Get
        End Property

        Public Property Other() As String
            Set(ByVal values As String)
                __strOther = values
            End Set
            Get
                Return __strOther
            End Get
        End Property

        Public Property ErrorCode() As Synapse_RegErrorCodeEnums
            Set(ByVal values As Synapse_RegErrorCodeEnums)
                __enmErrorCode = values
            End Set
            Get
                Return __enmErrorCode
            End Get
        End Property

        Public Property Action() As Synapse_RegActionEnum
            Set(ByVal values As Synapse_RegActionEnum)
                __enmAction = values
            End Set
            Get
                Return __enmAction
            End Get
        End Property

        ''' <summary>
        ''' These defaults last only until __ParseError overwrites all four values from a reply row.
        ''' </summary>
        Sub New()

            __enmAction = Synapse_RegActionEnum.Unspecified
            __strErrorMsg = ""
            __enmErrorCode = Synapse_RegErrorCodeEnums.Unspecified
            __strOther = ""

        End Sub

    End Class

#End Region

End Class

#Region "Computer Information"

''' <summary>
''' Summary description for CompInfo
''' </summary>
Public NotInheritable Class CompInfo

    ''' <summary>
    ''' Flags for whether a computer is joined to a workgroup or domain.
    ''' </summary>
    Public Enum JoinStatus
        ''' <summary>
        ''' These numbers match the join-status values that NetGetJoinInformation writes to its
        ''' status argument.
        ''' </summary>
        Unknown = 0
        UnJoined = 1
        Workgroup = 2
        Domain = 3
    End Enum

    ''' <summary>
    ''' P-Invoke declaration
    ''' </summary>
    ''' <param name="computerName">Name of the computer</param>
    ''' <param name="buffer">Pointer to a name (sadly, not an out 
    ''' string)</param>
    ''' <param name="status">Flags</param>
    ''' <returns>Win32 error code</returns>
    <DllImport("netapi32.dll", _
     EntryPoint:="NetGetJoinInformation", _
      CharSet:=CharSet.Unicode, _
      SetLastError:=True)> _
    Public Shared Function NetGetJoinInformation( _
      ByVal computerName As String, _
      ByRef buffer As IntPtr, _
            ByRef status As JoinStatus _
        ) As Integer
    End Function

    ''' <summary>
    ''' P-Invoke declaration
    ''' </summary>
    <DllImport("netapi32.dll", _
        EntryPoint:="NetApiBufferFree", _
        SetLastError:=True)> _
    Public Shared Function NetApiBufferFree(
            ByVal buffer As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' The local computer
    ''' </summary>
    Public Shared ReadOnly Property LocalComputer() As CompInfo
        Get
            ' Returns one shared instance whose join information was loaded once, when the class
            ' was first used.
            Return _local
        End Get
    End Property

    ''' <summary>
    ''' Built during type initialization, so a Win32 failure in LoadInformation here surfaces as a
    ''' TypeInitializationException.
    ''' </summary>
    Private Shared _local As New CompInfo()

    ''' <summary>
    ''' Zero-argument constructor creates an object for the local computer.
    ''' </summary>
    Private Sub New()
        ' _computerName stays Nothing, and NetGetJoinInformation then queries the local machine.
        LoadInformation()
    End Sub

    ''' <summary>
    ''' One-argument constructor
    ''' </summary>
    ''' <param name="computerName">Name of a remote computer</param>
    Public Sub New(ByVal computerName As String)
        ' Both Nothing and an empty name raise ArgumentNullException, because an empty name would
        ' otherwise be passed to the API.
        If computerName Is Nothing OrElse _
                computerName.Length = 0 Then
            Throw New ArgumentNullException("computerName")
        End If

        _computerName = computerName
        LoadInformation()
    End Sub

    ''' <summary>
    ''' Name of the computer represented
    ''' </summary>
    ''' <seealso cref="CompInfo.LocalComputer" />
    Private _computerName As String

    ''' <summary>
    ''' Name of the computer represented (getter only)
    ''' </summary>
    Public ReadOnly Property ComputerName() As String
        Get
            ' Nothing marks the local-machine instance, which is shown as "(local)".
            If _computerName Is Nothing Then
                Return "(local)"
            End If

            Return _computerName
        End Get
    End Property

    ''' <summary>
    ''' Represents the domain or workgroup the 
    ''' computer is joined to, if ComputerName
    ''' is Nothing, the computer is "local" and 
    ''' the readonly DomainName returns the 
    ''' domain name actually obtained with a
    ''' machine name of Nothing.
    ''' </summary>
    Private _domainName As String

    ''' <summary>
    ''' Returns the domain or workgroup the
    ''' computer is joined to
    ''' </summary>
    Public ReadOnly Property DomainName() As String
        Get
            Return _domainName
        End Get
    End Property

    ''' <summary>
    ''' Indicates if and how a computer is joined to 
    ''' a workgroup or domain
    ''' </summary>
    Private _status As JoinStatus = JoinStatus.Unknown

    ''' <summary>
    ''' Indicates if and how a computer is joined
    ''' </summary>
    Public ReadOnly Property Status() As JoinStatus
        Get
            Return _status
        End Get
    End Property

    ''' <summary>
    ''' Returns a textual description of the 
    ''' current computer
    ''' </summary>
    ''' <returns>String representation</returns>
    Public Overrides Function ToString() As String
        ' Describes the join state in words. For example, a Domain status with DomainName "CORP"
        ' gives "(local) is a member of the domain CORP" for the local instance.
        Select Case _status
            Case JoinStatus.Domain
                Return ComputerName & " is a member " & _
                    "of the domain " & DomainName
            Case JoinStatus.Workgroup
                Return ComputerName & " is a member " & _
                    "of the workgroup " & DomainName
            Case JoinStatus.UnJoined
                Return ComputerName & " is a standalone " & _
                    "computer"
            Case Else
                Return "Unable to determine the network " & _
                    "status of " & ComputerName
        End Select
    End Function

    ''' <summary>
    ''' Set the computer's name and domain name or workgroup name.
    ''' </summary>
    Private Sub LoadInformation()
        ' Starts as Zero so the Finally block can tell whether the API allocated a buffer.
        Dim NameBuffer As IntPtr = IntPtr.Zero
        Dim statusValue As JoinStatus

        Try
            ' <doc>
            ' The underlying API takes a buffer as an
            ' out parameter. The .NET convention is for functions
            ' to return data via their return values. Declaring 
            ' the out paramter as an IntPtr allows the framework
            ' to properly manage the memory.
            ' </doc>
            Dim err As Integer = NetGetJoinInformation( _
                _computerName, NameBuffer, statusValue _
                )

            ' A nonzero return is a Win32 error code, and Win32Exception turns it into the system
            ' message.
            If err <> 0 Then
                Throw New Win32Exception(err)
            End If

            ' _status is set only after a successful call. On failure, the exception leaves the
            ' constructor and no object is produced.
            _status = statusValue

            ' <doc>
            ' Use PtrToStringUni instead of PtrToStringAuto
            ' because the underlying API is Unicode only
            ' </doc>
            _domainName = Marshal.PtrToStringUni(NameBuffer)

        Finally
            ' <doc>
            ' Always free the buffer.
            ' </doc>
            If Not IntPtr.Zero.Equals(NameBuffer) Then
                ' The name buffer is allocated by the API, so it must be released with
                ' NetApiBufferFree. This happens even when an exception was thrown after the call.
                NetApiBufferFree(NameBuffer)
            End If
        End Try
    End Sub

#Region "Registration Key Generation"

    ''' <summary>
    ''' Hashes the ASCII bytes of the input and returns 32 uppercase hex characters, two for each of
    ''' the 16 hash bytes. Characters outside ASCII become "?" before hashing, so different inputs
    ''' can give the same result.
    ''' </summary>
    Public Function MD5(ByVal number As String) As String
        Dim encoding As New System.Text.ASCIIEncoding
        Dim MD5String As String = ""
        Dim arrString As Byte() = encoding.GetBytes(number)
        Dim md5Hasher As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim arrRes As Byte() = md5Hasher.ComputeHash(arrString)
        For Each b As Byte In arrRes
            MD5String &= b.ToString("x2")
        Next
        Return MD5String.ToUpper

    End Function

    ''' <summary>
    ''' Nothing until GetRegisterationInfo has run on this instance. BIOSID, MacAddress,
    ''' MotherBoardID and ProcessorID behave the same way.
    ''' </summary>
    Public ReadOnly Property RegistrationKey() As String
        Get
            Return strRegistrationKey
        End Get
    End Property

    Public ReadOnly Property BIOSID() As String
        Get
            Return strBIOSID
        End Get
    End Property

    Public ReadOnly Property MacAddress() As String
        Get
            Return strMACAddress
        End Get
    End Property

    Public ReadOnly Property MotherBoardID() As String
        Get
            Return strMotherBoardID
        End Get
    End Property

    Public ReadOnly Property ProcessorID() As String
        Get
            Return strProcessorID
        End Get
    End Property

    Dim strProcessorID As String
    Dim strMotherBoardID As String
    Dim strMACAddress As String
    Dim strBIOSID As String
    Dim strRegistrationKey As String

    ''' <summary>
    ''' Fills the identity fields and returns the key built from them. Motherboard and BIOS values
    ''' are set to "", so the key is just the processor value followed by the MAC value. For
    ''' example, "P1" and "M1" give "P1M1". The key is also stored so the read-only properties can
    ''' return it later.
    ''' </summary>
    Public Function GetRegisterationInfo() As String

        strProcessorID = GetProcessorId().Trim
        strMACAddress = GetMACAddress().Trim

        strMotherBoardID = ""
        strBIOSID = ""
        strRegistrationKey = strProcessorID & strMotherBoardID & strMACAddress & strBIOSID
        Return strRegistrationKey.Trim

    End Function

    ''' <summary>
    ''' A GUID in "N" format is 32 hex digits, and the first 8 are kept. The value is random on each
    ''' call, so a result built from it changes every time it is read again.
    ''' </summary>
    Friend Function GetFixedNo() As String

        Dim rValue As String = ""
        Try
            rValue = System.Guid.NewGuid().ToString("N")
            rValue = Left(rValue, 8)
        Catch ex As Exception
            rValue = ""
        End Try

        Return rValue

    End Function

    Friend Function GetCDSerialNo(ByVal CDDrive As String) As String

        Dim rValue As String = ""
        rValue = ""
        Return rValue

    End Function

    ''' <summary>
    ''' Tries ProcessorId first. If that is empty, it falls back to Name, or to Manufacturer when
    ''' Name is also empty, followed by MaxClockSpeed. For example, Name "X" with speed 2400 gives
    ''' "X2400".
    ''' </summary>
    Friend Function GetProcessorId() As String

        Dim strProcessorID As String = ""
        If strProcessorID = "" Then
            strProcessorID = Identifier("Win32_Processor", "ProcessorId")
            If strProcessorID = "" Then
                strProcessorID = Identifier("Win32_Processor", "Name")
                If strProcessorID = "" Then
                    strProcessorID = Identifier("Win32_Processor", "Manufacturer")
                End If
                strProcessorID += Identifier("Win32_Processor", "MaxClockSpeed")
            End If
        End If
        Return strProcessorID

    End Function

    ''' <summary>
    ''' Returns the MACAddress of the first adapter whose IPEnabled value is True, or "" if no
    ''' adapter qualifies.
    ''' </summary>
    Friend Function GetMACAddress() As String

        Return Identifier("Win32_NetworkAdapterConfiguration", "MACAddress", "IPEnabled")

    End Function

    ''' <summary>
    ''' Loads the WMI logical disk whose device id is the letter followed by a colon, such as "C:",
    ''' and returns its volume serial number as text.
    ''' </summary>
    Friend Function GetVolumeSerial(Optional ByVal strDriveLetter As String = "C") As String

        Dim disk As ManagementObject = New ManagementObject(String.Format("win32_logicaldisk.deviceid=""{0}:""", strDriveLetter))
        disk.Get()
        Return disk("VolumeSerialNumber").ToString()

    End Function

    Friend Function GetMotherBoardID() As String

        Return Identifier("Win32_BaseBoard", "SerialNumber")

    End Function

    Friend Function GetBIOSID() As String

        Return Identifier("Win32_BIOS", "SerialNumber")

    End Function

    ''' <summary>
    ''' Returns the property of the first WMI instance as text. If reading it throws, for example on
    ''' a null value, a random 8-digit value from GetFixedNo is used instead. The non-empty value
    ''' then makes the loop skip any later instances. With no instances, the result is "".
    ''' </summary>
    Private Function Identifier(ByVal wmiClass As String, ByVal wmiProperty As String) As String

        Dim strValue As String = ""
        Dim mc As New ManagementClass(wmiClass)
        Dim moc As ManagementObjectCollection = mc.GetInstances
        For Each mo As ManagementObject In moc
            If strValue = "" Then
                Try
                    strValue = mo(wmiProperty).ToString
                    Exit For
                Catch ex As Exception
                    strValue = GetFixedNo()
                End Try
            End If
        Next
        Return strValue

    End Function

    ''' <summary>
    ''' Works like the two-argument overload but considers only instances whose wmiMustBeTrue
    ''' property prints as "True". The first such instance supplies the value, or a GetFixedNo value
    ''' if reading it fails.
    ''' </summary>
    Private Function Identifier(ByVal wmiClass As String, ByVal wmiProperty As String, ByVal wmiMustBeTrue As String) As String

        Dim strValue As String = ""
        Dim mc As New ManagementClass(wmiClass)
        Dim moc As ManagementObjectCollection = mc.GetInstances
        For Each mo As ManagementObject In moc
            If mo(wmiMustBeTrue).ToString = "True" Then
                If strValue = "" Then
                    Try
                        strValue = mo(wmiProperty).ToString
                        Exit For
                    Catch ex As Exception
                        strValue = GetFixedNo()
                    End Try
                End If
            End If
        Next
        Return strValue

    End Function

#End Region

End Class

#End Region

End Namespace
