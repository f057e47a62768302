Imports BackupLib.AutoBackup
Imports BackupLib.AutoBackup.Core
Imports BackupLib.AutoBackup.Registration
Imports ServerCodeBase

Module modGeneral
    ''' <summary>
    ''' Shared configuration state: GetConfiguraiton fills it, SaveConfiguration writes it back, and
    ''' GetCurrentRegistrationInfo loads it on first use if it is still Nothing.
    ''' </summary>
    Public dsConfiguration As DataSet
    ' Hardware stuff
    Public strProcessorID As String, strMotherBoardID As String, strMACAddress As String
    Public strBIOSID As String
    ' Registration Stuff
    Public objConfig As New AppConfiguration
    Public strRegistrationKey As String
    Public IsActiveSubscription As Boolean
    Public RegistrationID As Integer
    ''' <summary>
    ''' If reading the configuration throws, the dataset is set to Nothing so IsValidConfig reports
    ''' False. The subscription flag and the ID are then left with their earlier values.
    ''' </summary>
    Public Sub GetConfiguraiton()
        Try
            dsConfiguration = objConfig.Configuration
            IsActiveSubscription = objConfig.IsActiveSubscription
            ' Val reads only the leading numeric part, so a non-numeric ID becomes 0.
            RegistrationID = Val(objConfig.RegistrationID)
        Catch ex As Exception
            dsConfiguration = Nothing
        End Try
    End Sub

    Public Function IsValidConfig() As Boolean
        Try
            If CommonFunctions.IsValidDataSet(dsConfiguration, False) = True Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Copies the module's dataset back into objConfig before saving. Any failure is reported as
    ''' False rather than raised.
    ''' </summary>
    Public Function SaveConfiguration() As Boolean
        Try
            objConfig.Configuration = dsConfiguration
            objConfig.SaveConfiguration()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A missing key, a read error or a decryption error all return DefaultValue.
    ''' </summary>
    Public Function GetAppSetting(Name As String, Optional IsEncrypted As Boolean = False, Optional DefaultValue As String = "", Optional appConfigFile As System.Configuration.Configuration = Nothing) As String
        ' Get information from the *.config file, it may either be encrypted or not
        GetAppSetting = ""
        If appConfigFile Is Nothing Then
            ' Read the key from the application's config file
            Try
                GetAppSetting = System.Configuration.ConfigurationManager.AppSettings(Name)
                ' In the branch for a given config file, a missing key makes Settings(Name) return
                ' Nothing, so .Value throws and the Catch returns DefaultValue.
                If GetAppSetting Is Nothing Then Return DefaultValue
                If IsEncrypted Then
                    GetAppSetting = New clsBritevanSecurity().GetDecryptedKey(GetAppSetting, True)
                End If
                Exit Function
            Catch ex As Exception
                GetAppSetting = DefaultValue
            End Try
        Else
            ' Read the key from the given config file
            Try
                GetAppSetting = appConfigFile.AppSettings.Settings(Name).Value
                If IsEncrypted Then
                    GetAppSetting = New clsBritevanSecurity().GetDecryptedKey(GetAppSetting, True)
                End If
                Exit Function
            Catch ex As Exception
                GetAppSetting = DefaultValue
            End Try
        End If
    End Function

    ''' <summary>
    ''' Passes only if three things hold: the stored serial key is not blank, the stored
    ''' registration key equals this computer's key, and the stored activation key equals the
    ''' reversed MD5 result of the two keys.
    ''' </summary>
    Public Function IsValidRegistration() As Boolean
        Try
            Dim strSerialKey As String, strActKey As String
            Dim objCompInfo As CompInfo
            objCompInfo = CompInfo.LocalComputer
            objCompInfo.GetRegisterationInfo()

            strSerialKey = GetCurrentRegistrationInfo("SerialKey")
            strRegistrationKey = objCompInfo.RegistrationKey
            If strSerialKey.Trim = "" Then
                Return False
            End If
            ' Both keys are compared untrimmed here, but they are trimmed when building the
            ' activation key.
            If strRegistrationKey <> GetCurrentRegistrationInfo("RegistrationKey") Then
                Return False
            End If
            ' For example, registration "AB " and serial " 12" give "AB12".
            strActKey = strRegistrationKey.Trim & strSerialKey.Trim
            strActKey = ReverseString(objCompInfo.MD5(strActKey))
            If strActKey <> GetCurrentRegistrationInfo("ActivationKey") Then
                Return False
            End If
            Return True
        Catch ex As Exception
            ' Any exception, including one rethrown from GetCurrentRegistrationInfo, shows this
            ' message and counts as unregistered.
            MsgBox("Failed to get Registration Details", MsgBoxStyle.Critical, "Registration")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the named column from the first row of the AppSettings table. A missing table, row or
    ''' column, or a dataset left as Nothing, throws to the caller.
    ''' </summary>
    Private Function GetCurrentRegistrationInfo(strFieldName As String) As String
        GetCurrentRegistrationInfo = ""
        Try
            If dsConfiguration Is Nothing Then
                GetConfiguraiton()
            End If
            GetCurrentRegistrationInfo = dsConfiguration.Tables("AppSettings").Rows(0).Item(strFieldName)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the string from the last character to the first, so "abc" becomes "cba" and an empty
    ''' string stays empty. The argument is not modified.
    ''' </summary>
    Public Function ReverseString(ByRef strToReverse As String) As String
        Dim strS As String
        strS = ""
        For i = 0 To strToReverse.Length - 1
            strS = strS & strToReverse.Chars(strToReverse.Length - 1 - i)
        Next
        Return strS
    End Function
End Module
