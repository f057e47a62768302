Imports System.Configuration
Imports BackupLib.AutoBackup.Core
Imports BackupLib.AutoBackup.Registration
Imports System.Text.RegularExpressions
Imports ServerCodeBase
Imports System.IO

''' <summary>
''' Registration form: Load reads machine identifiers, Save validates the input and registers
''' online, and on success writes the registration id into two exe config files and rewrites an
''' encrypted settings file.
''' </summary>
Public Class Registration
    ''' <summary>
    ''' Set only by the exit button, so the caller can tell a cancel from a save after the form
    ''' closes.
    ''' </summary>
    Public Property IsCanceled As Boolean
    Public Property IsNewRegistered As Boolean
    ''' <summary>
    ''' Set to True once Load has run.
    ''' </summary>
    Public Property IsLoadedRegistration As Boolean

    ''' <summary>
    ''' True when a registration id already exists at load, or after the user accepts
    ''' re-registration on error 107. Register sends it as both IsDemo and IsDuplicate.
    ''' </summary>
    Private __IsReActivate As Boolean
    ''' <summary>
    ''' Set True only by the two success codes in Register. btnSave checks it because Register can
    ''' return True without a success, after the 107 retry path.
    ''' </summary>
    Private __IsSuccess As Boolean

    ''' <summary>
    ''' Machine info captured in Load; __IsValid hashes with it to derive the expected activation
    ''' key.
    ''' </summary>
    Private cInfo As CompInfo

#Region "Method(s)"

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Try
            ' The flag is set before Close, so it is already visible when the caller resumes.
            IsCanceled = True
            Me.Close()
        Catch ex As Exception
            MsgBox("Error in Registration", MsgBoxStyle.Critical, Text)
        End Try
    End Sub

    ''' <summary>
    ''' Flow: config check, field validation, online Register, then the id and file updates only on
    ''' success. The form closes whenever Register returns True, even if __IsSuccess stays False.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            If Not IsValidConfig() Then
                Throw New Exception("Problem while getting Configuration")
            End If
            If __IsValid() Then
                ' Reset before each attempt so a success from an earlier click cannot trigger the
                ' updates.
                __IsSuccess = False
                If Register() Then
                    If __IsSuccess Then
                        ' RegistrationID here is the value the server returned, which Register
                        ' stored on the success codes.
                        Dim bSuccess As Boolean = __UpdateAppRegistration(RegistrationID)
                        If Not bSuccess Then
                            ' Offers exactly one retry. A second failure, or Cancel, shows the id
                            ' so it can be entered by hand.
                            Dim answer = MessageBox.Show("Online registration completed successfully. Failed to update registration details at application.", Me.Text, MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

                            If answer = Windows.Forms.DialogResult.Retry Then
                                bSuccess = __UpdateAppRegistration(RegistrationID)
                                If Not bSuccess Then
                                    MsgBox("ID: " & RegistrationID & " - Failed to update registration details at application. UPDATE MANUALLY.", MsgBoxStyle.Critical, Me.Text)
                                End If
                            Else
                                MsgBox("ID: " & RegistrationID & " - Failed to update registration details at application. UPDATE MANUALLY.", MsgBoxStyle.Critical, Me.Text)
                            End If
                        End If

                        ' __UpdateDLL reports its own failures. This empty catch only keeps
                        ' anything else it throws from stopping the Close below.
                        Try
                            __UpdateDLL()
                        Catch ex As Exception

                        End Try
                    End If
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            MsgBox("Error in Registration", MsgBoxStyle.Critical, Text)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the shared hardware-id fields that __UpdateDLL later writes, and shows the
    ''' registration key. On any error the key box is left empty, so the activation check then
    ''' hashes only the mobile number.
    ''' </summary>
    Private Sub __GetRegistrationNo()
        Try
            ' Local variable that hides the cInfo field of the form.
            Dim cInfo As CompInfo
            cInfo = CompInfo.LocalComputer
            cInfo.GetRegisterationInfo()
            strRegistrationKey = cInfo.RegistrationKey
            strBIOSID = cInfo.BIOSID
            strMotherBoardID = cInfo.MotherBoardID
            strMACAddress = cInfo.MacAddress
            strProcessorID = cInfo.ProcessorID
            txtRegistrationKey.Text = strRegistrationKey
        Catch ex As Exception
            txtRegistrationKey.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Checks every field without stopping at the first failure, so all bad boxes are highlighted
    ''' together. An activation-key mismatch is reported by message box, not by the error provider.
    ''' </summary>
    Private Function __IsValid() As Boolean
        Dim bSuccess As Boolean = True
        Try
            __ClearAllErrors()
            If txtCompanyName.Text.Trim = "" Then
                __HighlightError(txtCompanyName, "Company name should not be blank.")
                bSuccess = False
            ElseIf txtCompanyName.Text.Trim.Length < 10 Then
                __HighlightError(txtCompanyName, "Not a valid company name.")
                bSuccess = False
            End If


            If txtContactPerson.Text.Trim = "" Then
                __HighlightError(txtContactPerson, "Contact person should not be blank.")
                bSuccess = False
            End If

            If txtMobileNo.Text.Trim = "" Then
                __HighlightError(txtMobileNo, "Mobile No. should not be blank.")
                bSuccess = False
            ElseIf txtMobileNo.Text.Trim.Length <> 10 Then
                __HighlightError(txtMobileNo, "Mobile No. must be 10 digits without adding 0 or +91.")
                bSuccess = False
            End If

            ' The expected activation key is the reversed MD5 of the trimmed registration key
            ' followed directly by the trimmed mobile number.
            Dim tempStr As String = txtRegistrationKey.Text.Trim + txtMobileNo.Text.Trim
            Dim tmpActiveKey As String = cInfo.MD5(tempStr)
            tempStr = ReverseString(tmpActiveKey)
            ' Exact, case-sensitive comparison against the trimmed text the user typed.
            If txtActivationKey.Text.Trim <> tempStr Then
                MsgBox("Activation number not matched." & vbNewLine & "Please insert correct activation number and try again", MsgBoxStyle.Information, Text)
                bSuccess = False
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return bSuccess
    End Function

    ''' <summary>
    ''' Clears the error provider and restores the default colors of the three boxes that
    ''' __HighlightError can mark.
    ''' </summary>
    Private Sub __ClearAllErrors()
        Try
            errReg.Clear()

            With txtCompanyName
                .BackColor = Color.FromArgb(255, 234, 167)
                .ForeColor = Color.FromKnownColor(KnownColor.Black)
            End With

            With txtContactPerson
                .BackColor = Color.FromArgb(255, 234, 167)
                .ForeColor = Color.FromKnownColor(KnownColor.Black)
            End With

            With txtMobileNo
                .BackColor = Color.FromArgb(255, 234, 167)
                .ForeColor = Color.FromKnownColor(KnownColor.Black)
            End With

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub __HighlightError(Control As Control, Message As String)
        Try
            errReg.SetError(Control, Message)
            Control.BackColor = Color.Salmon
            Control.ForeColor = Color.White
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Sends the form data to a URL read from app settings and maps the server's error code to a
    ''' message. Codes 104–106 and a declined 107 leave through Exit Function and return False;
    ''' reaching the end returns True.
    ''' </summary>
    Private Function Register() As Boolean
        Try
            Dim Synapse_Response As OnlineRegistration = Nothing
            Dim cREG_URL_KEY As String = "ADITYAINFORegURLADITYAINFO"
            ' The setting name is the result of clsBritevanSecurity.GetEncryptedKey applied to the
            ' constant above.
            Dim RegURL As String = GetAppSetting((New clsBritevanSecurity).GetEncryptedKey(cREG_URL_KEY), True, "", Nothing)

            ' Proxy settings come from the ProxyConfig table of dsConfiguration.
            Dim objOnlineRegistration As New OnlineRegistration(dsConfiguration.Tables("ProxyConfig"))
            With objOnlineRegistration
                ' Ampersands become the word AND, so "A & B Traders" is sent as "A AND B Traders".
                .CompanyName = Replace(txtCompanyName.Text.Trim, "&", "AND")
                .ApplicationName = "Auto_Backup"
                .ContactPerson = txtContactPerson.Text.Trim
                .EmailId = ""
                .MobileNo = txtMobileNo.Text.Trim
                .IsDemo = IIf(__IsReActivate, True, False)
                .IsDuplicate = IIf(__IsReActivate, AppConstants.Synapse_BooleanEnum.TRUE, AppConstants.Synapse_BooleanEnum.FALSE)
                .RegistrationId = RegistrationID
                ' SerialKey receives the mobile number untrimmed, while MobileNo above is trimmed.
                .SerialKey = txtMobileNo.Text
                .RegistrationKey = txtRegistrationKey.Text.Trim()
                .ActivationKey = txtActivationKey.Text.Trim()
                Try
                    Synapse_Response = .Register(RegURL)
                Catch ex As Exception
                    Throw ex
                End Try
            End With
            Select Case Synapse_Response.RegError.ErrorCode
                Case 104
                    MsgBox("Mobile No. is already registered!!!" & vbNewLine & "Kindly use another Mobile No.", MsgBoxStyle.Information, Me.Text)
                    Exit Function
                Case 105
                    MsgBox("Mobile No. which you entered '" & txtMobileNo.Text & "' is not registered with us." & vbNewLine & "Please enter valid Mobile No. or contact our Team Synapse on +911234567890.", MsgBoxStyle.Information, Me.Text)
                    txtMobileNo.Focus()
                    Exit Function
                Case 106
                    MsgBox("Mobile No. is wrong." & vbNewLine & "Please try again.", MsgBoxStyle.Information, Me.Text)
                    Exit Function
                ' On Yes, the reactivate flag is set and Register is called again, now sending
                ' IsDemo True and IsDuplicate TRUE. The inner call's return value is not used;
                ' this call falls through to Return True, and btnSave relies on __IsSuccess set by
                ' the inner call.
                Case 107
                    Dim strMessage = "Software is already registered on another system." & vbNewLine & "Do you want to register it again?" & vbNewLine & "If you will select ""Yes"" then your previous subscription will be expired."
                    Dim res = MsgBox(strMessage, MsgBoxStyle.YesNo, Me.Text)
                    If res = MsgBoxResult.Yes Then
                        __IsReActivate = True
                        Register()
                    Else
                        txtMobileNo.Focus()
                        Exit Function
                    End If
                Case AppConstants.Synapse_RegErrorCodeEnums.RegSuccess
                    RegistrationID = Synapse_Response.RegistrationId
                    __IsSuccess = True
                Case AppConstants.Synapse_RegErrorCodeEnums.RegSuccessDomainUpdated
                    RegistrationID = Synapse_Response.RegistrationId
                    __IsSuccess = True
                ' End stops the whole application immediately after the message, without returning
                ' to btnSave.
                Case AppConstants.Synapse_RegErrorCodeEnums.Am_Expited
                    Dim msg As String = "Dear User,"
                    msg = "Dear User," + vbNewLine +
                          vbNewLine +
                          "The licence which you are using is expired or deactivated.To renew your licence kindly contact Tally Alert Team on below given contact details."
                    MsgBox(msg, MsgBoxStyle.Critical, Me.Text)
                    End
                ' Any other code becomes an exception carrying the server's text, and btnSave
                ' reports it only as a generic error.
                Case Else
                    Throw New Exception(Synapse_Response.RegError.ErrorMsg)
            End Select
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes the wrapped, encrypted id into the appSettings of BackupSync.exe and then
    ''' BackupUtility.exe in the application folder, reading each back to verify it. The second file
    ''' is written only if the first verifies. Any exception, such as the setting key missing so
    ''' Item returns Nothing, yields False.
    ''' </summary>
    Private Function __UpdateAppRegistration(RegistrationId As String) As Boolean
        Dim Result As Boolean = False
        Try

            Dim BKPUtilcfg As System.Configuration.Configuration = Nothing
            Dim BKPUtilExePath As String = ""
            Dim BKPSynccfg As System.Configuration.Configuration = Nothing
            Dim regID As String = ""

            Dim BKPSyncExePath As String = My.Application.Info.DirectoryPath + "\BackupSync.exe"
            BKPUtilExePath = My.Application.Info.DirectoryPath + "\BackupUtility.exe"
            BKPSynccfg = System.Configuration.ConfigurationManager.OpenExeConfiguration(BKPSyncExePath)
            ' The stored value is the encrypted form of the id with marker text on both sides.
            ' Verification below compares the value read back with the plain id.
            regID = (New clsBritevanSecurity).GetEncryptedKey("ADITYAINFO" + RegistrationId + "ADITYAINFO")
            BKPSynccfg.AppSettings.Settings.Item((New clsBritevanSecurity).GetEncryptedKey("ADITYAINFOrctADITYAINFO")).Value = regID
            ' Modified mode saves only the settings that changed.
            BKPSynccfg.Save(ConfigurationSaveMode.Modified)

            If GetAppSetting((New clsBritevanSecurity).GetEncryptedKey("ADITYAINFOrctADITYAINFO"), True, "ERROR", BKPSynccfg) = RegistrationId Then
                Result = True
            Else
                Result = False
            End If

            If Result Then
                BKPUtilcfg = System.Configuration.ConfigurationManager.OpenExeConfiguration(BKPUtilExePath)
                BKPUtilcfg.AppSettings.Settings.Item((New clsBritevanSecurity).GetEncryptedKey("ADITYAINFOrctADITYAINFO")).Value = regID
                BKPUtilcfg.Save(ConfigurationSaveMode.Modified)

                If GetAppSetting((New clsBritevanSecurity).GetEncryptedKey("ADITYAINFOrctADITYAINFO"), True, "ERROR", BKPUtilcfg) = RegistrationId Then
                    Result = True
                Else
                    Result = False
                End If
            End If
        Catch ex As Exception
            Result = False
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Decrypts the settings file, stamps license and machine fields on every AppSettings row,
    ''' re-encrypts, and overwrites the file. If the file or table is missing, IsValid stays False,
    ''' and the thrown exception is caught here and shown as a warning, so the completed online
    ''' registration stands.
    ''' </summary>
    Private Sub __UpdateDLL()
        Dim dsRegistration As New DataSet()
        Dim objSynapseFile As New SynapseFile()
        Dim strFileName As String = My.Application.Info.DirectoryPath + "\Interop.VbPowerPack.dll"
        Try
            Dim IsValid As Boolean
            Dim strConfiguration As String = ""
            Dim EncryptbytValue() As Byte = New Byte() {}
            'Decrypt here
            If File.Exists(strFileName) Then
                strConfiguration = objSynapseFile.DecryptFileToText(strFileName)
                dsRegistration.ReadXml(New StringReader(strConfiguration))
            End If
            '' Check DataSet object is correct or not
            If CommonFunctions.IsValidDataTable(dsRegistration, "AppSettings") Then
                For Each drw As DataRow In dsRegistration.Tables("AppSettings").Rows
                    drw("License") = 1
                    drw("SerialKey") = txtMobileNo.Text.Trim
                    drw("RegistrationKey") = txtRegistrationKey.Text
                    drw("ActivationKey") = txtActivationKey.Text.Trim
                    ' These four values were captured by __GetRegistrationNo during Load.
                    drw("ProcessorID") = strProcessorID
                    drw("MotherBoardID") = strMotherBoardID
                    drw("MACAddress") = strMACAddress
                    drw("BIOSID") = strBIOSID

                Next
                IsValid = True
            End If
            If IsValid Then
                Dim ConfigTextValue As String = ""
                ConfigTextValue = __PrepareConfigContent(dsRegistration)
                'Encrypt update configuration data

                EncryptbytValue = objSynapseFile.EncryptTextToByteArray(ConfigTextValue)
                'Write in Configuration file
                File.WriteAllBytes(strFileName, EncryptbytValue)
            Else
                Throw New Exception("Problem updating registration details...")
            End If
        Catch ex As Exception
            MsgBox("Problem updating registration details, but still registration has been done.", MsgBoxStyle.Critical, Text)
        End Try
    End Sub

    ''' <summary>
    ''' Serializes the DataSet with an XML declaration, then turns escaped &lt; and &gt; back into
    ''' literal markup. It also removes xml:space attributes, ignoring case, and collapses repeated
    ''' amp; before nbsp.
    ''' </summary>
    Private Function __PrepareConfigContent(ds As DataSet) As String
        Dim ConfigValue As String = ""
        Try
            Dim reg As Regex = Nothing
            ConfigValue = ds.GetXml()
            ConfigValue = "<?xml version=""1.0"" standalone=""yes""?>" + vbNewLine + ConfigValue
            ConfigValue = ConfigValue.Replace("&lt;", "<")
            ConfigValue = ConfigValue.Replace("&gt;", ">")

            ConfigValue = Replace(ConfigValue, "xml:space=""preserve""", "", 1, -1, CompareMethod.Text)
            ' ''''''''''' Remove extra &amp; added by generate XML method ''''''''''''''''''''''
            reg = New Regex("\&(amp;)+nbsp;")
            If reg.IsMatch(ConfigValue) Then
                ' For example, "&amp;amp;nbsp;" becomes "&nbsp;".
                ConfigValue = reg.Replace(ConfigValue, "&nbsp;")
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return ConfigValue
    End Function

    ''' <summary>
    ''' Clears the input boxes, captures machine info for the activation check, and reads the
    ''' registration key. An existing RegistrationID marks this as a reactivation.
    ''' </summary>
    Private Sub Registration_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            txtCompanyName.Text = ""
            txtContactPerson.Text = ""
            txtMobileNo.Text = ""

            cInfo = CompInfo.LocalComputer
            IsLoadedRegistration = True
            __IsSuccess = False
            __GetRegistrationNo()
            ' RegistrationID is compared numerically, so any value above zero sets reactivation.
            If RegistrationID > 0 Then
                __IsReActivate = True
            End If


        Catch ex As Exception
            MsgBox("Error in Registration", MsgBoxStyle.Critical, Text)
        End Try
    End Sub

#End Region
End Class
