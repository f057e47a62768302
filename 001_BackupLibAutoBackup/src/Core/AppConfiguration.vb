Imports System.IO
Imports ServerCodeBase

Namespace Core
''' <summary>
''' The programs' configuration: a DataSet kept encrypted by SynapseFile in Interop.VbPowerPack.dll
''' in the program folder, and the registration id kept in the program's .config file.
''' </summary>
Public Class AppConfiguration

    Private Const CONFIG_FILE_NAME As String = "\Interop.VbPowerPack.dll"
    Private Const REGISTRATION_ID_KEY As String = "ADITYAINFOrctADITYAINFO"

    Private __dsConfiguration As DataSet

    Public Sub New()
        __dsConfiguration = Nothing
    End Sub

    ''' <summary>
    ''' Read from the encrypted file on first use; a missing or unreadable file throws.
    ''' </summary>
    Public Property Configuration As DataSet
        Get
            If __dsConfiguration Is Nothing Then
                Dim dsConfiguration As New DataSet()
                dsConfiguration.ReadXml(New StringReader(New SynapseFile().DecryptFileToText(__ConfigFilePath())))
                __dsConfiguration = dsConfiguration
            End If
            Return __dsConfiguration
        End Get
        Set(value As DataSet)
            __dsConfiguration = value
        End Set
    End Property

    ''' <summary>
    ''' True once a registration has set the licence record (AppSettings License = 1).
    ''' </summary>
    Public ReadOnly Property IsActiveSubscription As Boolean
        Get
            If Not CommonFunctions.IsValidDataTable(Configuration, "AppSettings") Then Return False
            Return Val(CommonFunctions.BindDBValue(Configuration.Tables("AppSettings").Rows(0), "License", 0)) = 1
        End Get
    End Property

    ''' <summary>
    ''' The registration id that the registration stored in the program's .config file; "" when
    ''' there is none.
    ''' </summary>
    Public ReadOnly Property RegistrationID As String
        Get
            Try
                Dim objSecurity As New clsBritevanSecurity()
                Return objSecurity.GetDecryptedKey(System.Configuration.ConfigurationManager.AppSettings(objSecurity.GetEncryptedKey(REGISTRATION_ID_KEY)), True)
            Catch ex As Exception
                Return ""
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Writes the DataSet, with its schema so that empty tables stay, back into the encrypted file.
    ''' </summary>
    Public Sub SaveConfiguration()
        Using swConfiguration As New StringWriter()
            __dsConfiguration.WriteXml(swConfiguration, XmlWriteMode.WriteSchema)
            File.WriteAllBytes(__ConfigFilePath(), New SynapseFile().EncryptTextToByteArray(swConfiguration.ToString()))
        End Using
    End Sub

    Private Function __ConfigFilePath() As String
        Return My.Application.Info.DirectoryPath & CONFIG_FILE_NAME
    End Function

End Class
End Namespace
