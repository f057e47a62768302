Imports System.Net
Imports BackupLib.AutoBackup.Core
Imports BackupLib.AutoBackup.Registration

''' <summary>
''' BackupUtility and the online registration, against the licence-server stand-in that
''' scripts/test.sh starts on 127.0.0.1:8731 (it always refuses with code 108).
''' </summary>
Public Class BackupUtilityTests

    Private Const LICENCE_URL As String = "http://127.0.0.1:8731/"
    Private Const REFUSAL As String = "Registration refused: this licence server issues no licences."

    <Fact>
    Public Sub OnlineRegistration_FillsRegErrorFromTheRefusal_WithAndWithoutProxy()
        Dim dtProxy As DataTable = DefaultConfig().Configuration.Tables("ProxyConfig")
        For Each strUseProxy As String In {Nothing, "0", "1"}
            Dim objReg As OnlineRegistration
            If strUseProxy Is Nothing Then
                objReg = New OnlineRegistration()
            Else
                dtProxy.Rows(0)("UseProxy") = strUseProxy
                dtProxy.Rows(0)("SystemProxy") = "0"
                dtProxy.Rows(0)("ProxyServer") = "127.0.0.1"
                dtProxy.Rows(0)("ProxyPort") = "8731"
                dtProxy.Rows(0)("ProxyAuth") = "1"
                dtProxy.Rows(0)("ProxyAuthUser") = "backup"
                objReg = New OnlineRegistration(dtProxy)
            End If

            Dim dsResult As DataSet = objReg.GetRegistrationDetails(LICENCE_URL, "9876543210")
            Assert.Equal("9876543210", dsResult.Tables(0).Rows(0)("serial_key"))
            Assert.Equal(AppConstants.Synapse_RegActionEnum.FetchBySerialKey, objReg.RegError.Action)
            Assert.Equal(108, CInt(objReg.RegError.ErrorCode))
            Assert.Equal(REFUSAL, objReg.RegError.ErrorMsg)
            If strUseProxy = "1" Then
                Dim objProxy As WebProxy = Assert.IsType(Of WebProxy)(WebRequest.DefaultWebProxy)
                Assert.Equal(New Uri("http://127.0.0.1:8731/"), objProxy.Address)
                Assert.Equal("backup", CType(objProxy.Credentials, NetworkCredential).UserName)
            Else
                Assert.Null(WebRequest.DefaultWebProxy)
            End If

            objReg.CompanyName = "A & B Traders"
            objReg.MobileNo = "9876543210"
            objReg.RegistrationId = 7
            Dim objReply As OnlineRegistration = objReg.Register(LICENCE_URL)
            Assert.Equal(AppConstants.Synapse_RegActionEnum.Register, objReply.RegError.Action)
            Assert.Equal(108, CInt(objReply.RegError.ErrorCode))
            Assert.Equal(REFUSAL, objReply.RegError.ErrorMsg)
            Assert.Equal("A & B Traders", objReply.CompanyName)
            Assert.Equal(7, objReply.RegistrationId)
            Assert.Contains("company_name=A+%26+B+Traders", objReg.RequestText)
        Next
    End Sub

End Class
