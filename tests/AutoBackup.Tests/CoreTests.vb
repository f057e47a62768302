Imports BackupLib.AutoBackup.Core

Public Class CoreTests

    <Fact>
    Public Sub SynapseFile_EncryptsTextAndDecryptsFileAndText()
        Dim objSynapseFile As New SynapseFile()
        Dim strText As String = "<Settings>Backup to ""D:\Backups"" at 02:30</Settings>"
        ' DecryptFile names its output after the part behind the last "\", less 8 characters,
        ' with "_" for ".", in tmp under the program folder.
        Dim strEncrypted As String = NewTempFolder() & "\notes_txt.synapse"
        ' The text is encrypted to bytes and written as-is; the file's name ends in ".synapse",
        ' the 8 characters DecryptFile drops.
        File.WriteAllBytes(strEncrypted, objSynapseFile.EncryptTextToByteArray(strText))
        ' The tmp folder is made before DecryptFile runs, as its output goes there.
        Directory.CreateDirectory(Path.Combine(Windows.Forms.Application.StartupPath, "tmp"))

        ' The round trip has to keep the quotes, the backslash and the colons unchanged.
        Assert.Equal(strText, objSynapseFile.DecryptFileToText(strEncrypted))
        Dim strOutput As String = objSynapseFile.DecryptFile(strEncrypted)
        ' "notes_txt.synapse" less its last 8 characters is "notes_txt", and with "_" turned into
        ' "." it becomes "notes.txt".
        Assert.Equal(Windows.Forms.Application.StartupPath & "\tmp\notes.txt", strOutput)
        Assert.Equal(strText, File.ReadAllText(strOutput))
    End Sub

    <Fact>
    Public Sub SynapseFile_RefusesMissingAndPlainFiles()
        Dim objSynapseFile As New SynapseFile()
        Dim strFolder As String = NewTempFolder()
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() objSynapseFile.DecryptFileToText(strFolder & "/missing.synapse"))
        Assert.Contains("path and filename are correct", ex.Message)

        File.WriteAllText(strFolder & "/plain.synapse", "not encrypted at all")
        ' A file that does not hold encrypted bytes is refused with this message.
        ex = Assert.ThrowsAny(Of Exception)(Function() objSynapseFile.DecryptFileToText(strFolder & "/plain.synapse"))
        Assert.Contains("This File can not be encrypted.", ex.Message)
        ' Empty text encrypts to an empty array.
        Assert.Empty(objSynapseFile.EncryptTextToByteArray(""))
    End Sub

    <Fact>
    Public Sub AppConfiguration_SavedSettingsAreReadBackByANewInstance()
        Dim objConfig As AppConfiguration = DefaultConfig()
        Assert.False(objConfig.IsActiveSubscription)
        ' IsValidDataTable is True only for a table that exists and has rows, as the
        ' CommonFunctions test shows, so each default table has at least one row.
        For Each strTable As String In {"AppSettings", "ProxyConfig", "LocalSettings", "FTPSettings", "AWSSettings", "GoogleDriveSettings", "TaskDetails"}
            Assert.True(CommonFunctions.IsValidDataTable(objConfig.Configuration, strTable), strTable)
        Next

        objConfig.Configuration.Tables("LocalSettings").Rows(0)("ToLocation") = "/srv/backups"
        ' An emptied task table must come back as zero rows, not as a default row.
        objConfig.Configuration.Tables("TaskDetails").Rows.Clear()
        objConfig.SaveConfiguration()

        Dim objReread As New AppConfiguration()
        Assert.Equal("/srv/backups", objReread.Configuration.Tables("LocalSettings").Rows(0)("ToLocation"))
        Assert.Equal(0, objReread.Configuration.Tables("TaskDetails").Rows.Count)
        Assert.False(objReread.IsActiveSubscription)
    End Sub

    <Fact>
    Public Sub AppConfiguration_WithoutItsFileReportsNoConfiguration()
        DefaultConfig()
        File.Delete(ConfigFile)
        ' The lambda covers both the constructor and the property read, so either may throw.
        Assert.ThrowsAny(Of Exception)(Function() New AppConfiguration().IsActiveSubscription)
        ' The default file is written again, so later tests find it.
        DefaultConfig()
    End Sub

    <Fact>
    Public Sub CommonFunctions_DataSetAndTableChecks()
        Dim dsData As New DataSet()
        Assert.False(CommonFunctions.IsValidDataSet(Nothing, False))
        ' A data set with no tables, or only empty tables, is not valid.
        Assert.False(CommonFunctions.IsValidDataSet(dsData, False))
        Dim dtFirst As DataTable = dsData.Tables.Add("First")
        dtFirst.Columns.Add("Name")
        Dim dtSecond As DataTable = dsData.Tables.Add("Second")
        Assert.False(CommonFunctions.IsValidDataSet(dsData, False))
        dtFirst.Rows.Add("a")
        Assert.True(CommonFunctions.IsValidDataSet(dsData, False))
        ' With False, one table with a row is enough here; with True, the empty Second table makes
        ' the set invalid.
        Assert.False(CommonFunctions.IsValidDataSet(dsData, True))

        Assert.True(CommonFunctions.IsValidDataTable(dsData, "First"))
        Assert.False(CommonFunctions.IsValidDataTable(dsData, "Second"))
        Assert.False(CommonFunctions.IsValidDataTable(dsData, "Third"))
        Assert.False(CommonFunctions.IsValidDataTable(Nothing, "First"))
    End Sub

    <Fact>
    Public Sub CommonFunctions_ValuesFallBackToTheirDefaults()
        Dim dtData As New DataTable()
        dtData.Columns.Add("UseProxy")
        dtData.Columns.Add("ProxyPort")
        dtData.Columns.Add("expiry_date")
        ' A table with no rows has no setting available.
        Assert.False(CommonFunctions.IsDBSettingAvailable("UseProxy", dtData))
        Dim drRow As DataRow = dtData.Rows.Add("1", DBNull.Value, "2027-03-31")

        Assert.Equal("1", CommonFunctions.BindDBValue(drRow, "UseProxy", "0"))
        ' A null value falls back to the default given, so ProxyPort reads as "".
        Assert.Equal("", CommonFunctions.BindDBValue(drRow, "ProxyPort", ""))
        ' A missing column also gives the default, keeping its type: -1 stays an Integer.
        Assert.Equal(-1, CommonFunctions.BindDBValue(drRow, "is_demo", -1))
        Assert.Equal(New Date(2027, 3, 31), CommonFunctions.BindDBDate(drRow, "expiry_date", "yyyy-MM-dd"))
        ' The date is parsed with the exact format given; "2027-03-31" does not fit "dd/MM/yyyy",
        ' so the result is Date.MinValue, as it is for a missing column.
        Assert.Equal(Date.MinValue, CommonFunctions.BindDBDate(drRow, "expiry_date", "dd/MM/yyyy"))
        Assert.Equal(Date.MinValue, CommonFunctions.BindDBDate(drRow, "last_registered_time", "yyyy-MM-dd"))

        Assert.True(CommonFunctions.IsDBSettingAvailable("UseProxy", dtData))
        ' Only a present, non-null value counts as available; a null value, a missing column or a
        ' Nothing table does not.
        Assert.False(CommonFunctions.IsDBSettingAvailable("ProxyPort", dtData))
        Assert.False(CommonFunctions.IsDBSettingAvailable("ProxyServer", dtData))
        Assert.False(CommonFunctions.IsDBSettingAvailable("UseProxy", Nothing))
    End Sub

End Class
