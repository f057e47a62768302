Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports System.Windows.Forms

Namespace Core
''' <summary>
''' Decrypts files and encrypts text with Rijndael in its default cipher mode and padding. The key
''' and IV both come from strPasswordForEncrypt, so the public methods share one key pair.
''' </summary>
Public Class SynapseFile
    Private Enum CryptoAction
        'Define the enumeration for CryptoAction. 
        ActionEncrypt = 1
        ActionDecrypt = 2
    End Enum

    ''' <summary>
    ''' Set by DecryptFile(String) to the path where the decrypted file is written.
    ''' </summary>
    Public strOutPutFileName As String
    Private strFileToEncrypt As String
    Private strFileToDecrypt As String
    Private strOutputEncrypt As String
    Private strOutputDecrypt As String
    ''' <summary>
    ''' CreateKey and CreateIV both hash this value, so changing it means data encrypted with the
    ''' previous value can no longer be decrypted.
    ''' </summary>
    Private strPasswordForEncrypt As String = "CHANGE_ME_ENCRYPTION_PASSWORD"

    ''' <summary>
    ''' These streams are reused by every call; each method opens and closes the ones it needs.
    ''' </summary>
    Dim fsInput As FileStream
    Dim fsOutput As FileStream
    Dim memOutput As MemoryStream
    Dim memInput As MemoryStream

    ''' <summary>
    ''' Turns each character into one byte with Asc, hashes the bytes with SHA-512, and keeps the
    ''' first 32 of the 64 hash bytes as a 256-bit key.
    ''' </summary>
    Private Function CreateKey(ByVal strPassword As String) As Byte()
        Dim chrData() As Char = strPassword.ToCharArray
        Dim bytDataToHash(chrData.GetUpperBound(0)) As Byte

        For i As Integer = 0 To chrData.GetUpperBound(0)
            bytDataToHash(i) = CByte(Asc(chrData(i)))
        Next

        Dim SHA512 As New SHA512Managed
        Dim bytResult As Byte() = SHA512.ComputeHash(bytDataToHash)
        Dim bytKey(31) As Byte

        For i As Integer = 0 To 31
            bytKey(i) = bytResult(i)
        Next

        Return bytKey
    End Function

    ''' <summary>
    ''' Hashes the password the same way as CreateKey but takes hash bytes 32 to 47, so the IV never
    ''' shares bytes with the key and its 16 bytes match Rijndael's default 128-bit block.
    ''' </summary>
    Private Function CreateIV(ByVal strPassword As String) As Byte()
        Dim chrData() As Char = strPassword.ToCharArray
        Dim bytDataToHash(chrData.GetUpperBound(0)) As Byte

        For i As Integer = 0 To chrData.GetUpperBound(0)
            bytDataToHash(i) = CByte(Asc(chrData(i)))
        Next

        Dim SHA512 As New SHA512Managed
        Dim bytResult As Byte() = SHA512.ComputeHash(bytDataToHash)
        Dim bytIV(15) As Byte

        For i As Integer = 32 To 47
            bytIV(i - 32) = bytResult(i)
        Next

        Return bytIV
    End Function
    ''' <summary>
    ''' Streams the input through a decrypting CryptoStream into strOutputFile and returns the
    ''' strOutputDecrypt field, which the public overload sets to that same path before calling.
    ''' </summary>
    Private Function DecryptFile(ByVal strInputFile As String, ByVal strOutputFile As String, ByVal bytKey() As Byte, ByVal bytIV() As Byte, ByVal Direction As CryptoAction) As String

        Try
            fsInput = New FileStream(strInputFile, FileMode.Open, FileAccess.Read)
            fsOutput = New FileStream(strOutputFile, FileMode.OpenOrCreate, FileAccess.Write)
            ' OpenOrCreate does not truncate, so without this a longer earlier file would leave
            ' stale bytes after the new plaintext.
            fsOutput.SetLength(0)

            ' The VB bound makes 4097 elements, but each Read asks for at most 4096 bytes; the
            ' loop advances by the count actually read.
            Dim bytBuffer(4096) As Byte
            Dim lngBytesProcessed As Long = 0
            Dim lngFileLength As Long = fsInput.Length
            Dim intBytesInCurrentBlock As Integer

            Dim csCryptoStream As CryptoStream
            Dim cspRijndael As RijndaelManaged = New RijndaelManaged()

            csCryptoStream = New CryptoStream(fsOutput, cspRijndael.CreateDecryptor(bytKey, bytIV), CryptoStreamMode.Write)

            While lngBytesProcessed < lngFileLength
                intBytesInCurrentBlock = fsInput.Read(bytBuffer, 0, 4096)

                csCryptoStream.Write(bytBuffer, 0, intBytesInCurrentBlock)

                lngBytesProcessed = lngBytesProcessed + intBytesInCurrentBlock
            End While

            ' Closing the CryptoStream flushes and checks the final padded block, so a wrong key
            ' or damaged data raises here and ends in the generic catch below.
            csCryptoStream.Close()
            fsInput.Close()
            fsOutput.Close()

        Catch ex As Exception When Err.Number = 53
            Throw New Exception("Please check to make sure the path and filename are correct and if the file exists")

        Catch e As Exception
            If Not fsInput Is Nothing Then fsInput.Close()
            If Not fsOutput Is Nothing Then fsOutput.Close()

            Throw New Exception("This File can not be encrypted.")
        End Try
        Return strOutputDecrypt

    End Function


    ''' <summary>
    ''' The 4097-byte array set above is replaced by the UTF-8 bytes and then by the ciphertext.
    ''' FlushFinalBlock must run before ToArray or the last padded block is missing: 5 bytes of text
    ''' give one 16-byte block, and 20 bytes give 32.
    ''' </summary>
    Private Function EncryptTextToByteArray(strInput As String, bytKey() As Byte, bytIV() As Byte) As Byte()
        Dim bytOutput() As Byte = New Byte(4096) {}
        Try
            memOutput = New MemoryStream()
            memOutput.SetLength(0)

            Dim csCryptoStream As CryptoStream
            Dim cspRijndael As RijndaelManaged = New RijndaelManaged()

            csCryptoStream = New CryptoStream(memOutput, cspRijndael.CreateEncryptor(bytKey, bytIV), CryptoStreamMode.Write)

            bytOutput = UTF8Encoding.UTF8.GetBytes(strInput)
            csCryptoStream.Write(bytOutput, 0, bytOutput.Length)
            csCryptoStream.FlushFinalBlock()
            bytOutput = memOutput.ToArray()
            csCryptoStream.Close()
            memOutput.Close()


        Catch ex As Exception When Err.Number = 53
            Throw New Exception("Please check to make sure the path and filename are correct and if the file exists")

        Catch e As Exception
            memOutput.Close()

            Throw New Exception("This File can not be encrypted.")
        End Try
        Return bytOutput

    End Function

    ''' <summary>
    ''' An empty string returns an empty array without encrypting; otherwise it uses the same key
    ''' and IV that DecryptFileToText uses.
    ''' </summary>
    Public Function EncryptTextToByteArray(ByVal strInput As String) As Byte()
        Dim bytOutput() As Byte = {}
        If strInput.Length > 0 Then
            Dim bytKey() As Byte = CreateKey(strPasswordForEncrypt)
            Dim bytIV() As Byte = CreateIV(strPasswordForEncrypt)
            bytOutput = EncryptTextToByteArray(strInput, bytKey, bytIV)
        End If
        Return bytOutput
    End Function


    ''' <summary>
    ''' Reads the whole file into one array, decrypts it in memory, and decodes the result as UTF-8,
    ''' so it is the counterpart of EncryptTextToByteArray once that output is saved to a file.
    ''' </summary>
    Private Function DecryptFileToText(ByVal strInputFile As String, ByVal bytKey() As Byte, ByVal bytIV() As Byte, ByVal Direction As CryptoAction) As String
        Dim bytOutput As Byte()
        Dim strOutput As String = ""
        Try
            fsInput = New FileStream(strInputFile, FileMode.Open, FileAccess.Read)
            memOutput = New MemoryStream()

            memOutput.SetLength(0)

            Dim csCryptoStream As CryptoStream
            Dim cspRijndael As RijndaelManaged = New RijndaelManaged()

            csCryptoStream = New CryptoStream(memOutput, cspRijndael.CreateDecryptor(bytKey, bytIV), CryptoStreamMode.Write)
            Dim arrbyte As Byte() = Array.CreateInstance(GetType(Byte), fsInput.Length)
            fsInput.Read(arrbyte, 0, arrbyte.Length)


            csCryptoStream.Write(arrbyte, 0, arrbyte.Length)
            csCryptoStream.FlushFinalBlock()
            bytOutput = memOutput.ToArray()
            csCryptoStream.Close()
            memOutput.Close()
            fsInput.Close()
            strOutput = Encoding.UTF8.GetString(bytOutput)

        Catch ex As Exception When Err.Number = 53
            Throw New Exception("Please check to make sure the path and filename are correct and if the file exists")

        Catch ex As Exception
            If Not fsInput Is Nothing Then fsInput.Close()
            If Not memOutput Is Nothing Then memOutput.Close()

            Throw New Exception(ex.Message + vbCrLf + ex.StackTrace + vbCrLf + "This File can not be encrypted.")
        End Try
        Return strOutput
    End Function


    ''' <summary>
    ''' Builds the output path from the input name. It drops the last 8 characters, keeps the text
    ''' after the final backslash, turns underscores into dots, and places the result under the tmp
    ''' folder of the startup path. For example, C:\data\notes_txt.encrypt becomes
    ''' StartupPath\tmp\notes.txt; that folder must already exist.
    ''' </summary>
    Public Function DecryptFile(ByVal strFileName As String) As String
        Dim str As String
        Try
            strFileToDecrypt = strFileName
            If strFileToDecrypt.Length > 0 Then
                Dim intCount As Integer = 0

                Dim lastBreak As Integer = 0
                ' When the loop ends, intCount holds the index of the last backslash, and
                ' lastBreak has moved one past it.
                While strFileToDecrypt.IndexOf("\"c, lastBreak) <> -1
                    intCount = strFileToDecrypt.IndexOf("\"c, lastBreak)
                    lastBreak = intCount + 1
                End While

                strOutputDecrypt = strFileToDecrypt.Substring(0, strFileToDecrypt.Length - 8)
                strOutputDecrypt = strOutputDecrypt.Substring(intCount + 1)
                strOutputDecrypt = Application.StartupPath + "\tmp\" + strOutputDecrypt.Replace("_"c, "."c)

                strOutPutFileName = strOutputDecrypt

                Dim bytKey() As Byte = CreateKey(strPasswordForEncrypt)
                Dim bytIV() As Byte = CreateIV(strPasswordForEncrypt)

                str = DecryptFile(strFileToDecrypt, strOutputDecrypt, bytKey, bytIV, CryptoAction.ActionDecrypt)
            Else
                Throw New Exception("File Not Found...")
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return str
    End Function
    ''' <summary>
    ''' Uses the same key and IV as DecryptFile but returns the plaintext as a string instead of
    ''' writing a file.
    ''' </summary>
    Public Function DecryptFileToText(ByVal strFileName As String) As String
        Dim str As String
        Try
            strFileToDecrypt = strFileName
            If strFileToDecrypt.Length > 0 Then
                Dim bytKey() As Byte = CreateKey(strPasswordForEncrypt)
                Dim bytIV() As Byte = CreateIV(strPasswordForEncrypt)

                str = DecryptFileToText(strFileName, bytKey, bytIV, CryptoAction.ActionDecrypt)
            Else
                Throw New Exception("File Not Found...")
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return str
    End Function
End Class
End Namespace
