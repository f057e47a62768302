Imports System.IO
Imports System.Management
Public Class clsBritevanSecurity
    ''' <summary>
    ''' Returns the volume serial number of the first logical drive reported, or Nothing when the
    ''' system reports no drives.
    ''' </summary>
    Public Function GetHDSerial() As String
        Try
            ''  To Retrieve Volume Serial Number of C drive
            Dim objDrives() As String
            objDrives = Directory.GetLogicalDrives()
            If objDrives.Length > 0 Then
                Dim DriveLetter As String
                ' Drive roots look like "C:\", so dropping the last character gives "C:", the form
                ' the WMI DeviceID key expects.
                DriveLetter = objDrives(0).Substring(0, objDrives(0).Length - 1)

                Dim objManagementObject As New ManagementObject( _
                    "Win32_LogicalDisk.DeviceID=""" & DriveLetter & _
                    """")
                Dim prop_Value As PropertyData
                ' WMI reports this value as a hexadecimal string.
                prop_Value = objManagementObject.Properties("VolumeSerialNumber")
                Return prop_Value.Value.ToString
            End If
        Catch ex As Exception

            Throw ex
        End Try

    End Function

    Public Function GetCPUId() As String
        Try
            Dim cpuIdentity As String = String.Empty

            ''  To Retrieve Identity of CPU
            Dim cpuClass As New ManagementClass("Win32_Processor")
            Dim objCPU As ManagementObject
            Dim cpuCol As ManagementObjectCollection = cpuClass.GetInstances

            ' Only the first processor's ProcessorId is kept; later processors are ignored, and
            ' with no instances the result stays empty.
            For Each objCPU In cpuCol
                If cpuIdentity = String.Empty Then
                    cpuIdentity = objCPU.Properties("ProcessorId").Value.ToString

                End If
            Next

            GetCPUId = cpuIdentity
        Catch ex As Exception
            Throw ex

        End Try
    End Function
    ''' <summary>
    ''' Replaces each character code c with 255 - c, so "A" (65) becomes code 190; applying the same
    ''' mapping again restores the text, which GetDecryptedKey relies on. An empty key returns "".
    ''' </summary>
    Public Function GetEncryptedKey(ByVal strKey As String) As String
        Dim NewLetter As String = ""
        Dim OldLetterVal, NewLetterVal, x As Integer
        Try
            Dim ll As Integer = Len(strKey)

            ' Runs once per original character; each pass reads the current first character and
            ' then drops it from strKey.
            While (x <> ll)

                OldLetterVal = Asc(Mid(strKey, 1, 1))
                NewLetterVal = 255 - OldLetterVal
                NewLetter += Chr(NewLetterVal)
                x += 1
                If strKey.Length >= 2 Then
                    strKey = Mid(strKey, 2, ll)
                Else
                    strKey = Mid(strKey, 1, 1)
                End If

            End While
            Return NewLetter

        Catch ex As Exception
            Throw ex

        End Try
    End Function
    Public Function GetDecryptedKey(ByVal strKey As String, Optional ByVal IsFullKey As Boolean = True)
        Dim strLetter As String = ""
        Try
            Dim OldLetterVal, NewLetterVal As Integer
            Dim z As String = ""
            Dim StartCount As Integer = 1
            Dim Endcount As Integer = 1
            ' A full key carries 10 characters of padding at each end; otherwise only the first
            ' character is skipped.
            If IsFullKey = True Then
                StartCount = 10
                Endcount = 11
            End If
            OldLetterVal = 0
            ' Mid is 1-based, hence the +1: a 25-character full key reads positions 11 to 15 and
            ' skips the last 10.
            For NewLetterVal = StartCount To strKey.Length - Endcount
                z = Mid(strKey, NewLetterVal + 1, 1)
                z = Chr(255 - Asc(z))
                strLetter += z
            Next
            Return strLetter

        Catch ex As Exception
            Throw ex

        End Try
    End Function

End Class
