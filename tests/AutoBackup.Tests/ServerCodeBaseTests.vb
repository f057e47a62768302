Imports ServerCodeBase

Public Class ServerCodeBaseTests

    <Fact>
    Public Sub BritevanSecurity_EncodesAndDecodesKeys()
        Dim objSecurity As New clsBritevanSecurity()
        Dim strEncoded As String = objSecurity.GetEncryptedKey("ADITYAINFO" & "1042" & "ADITYAINFO")
        ' The encoded text is 24 characters long here and does not contain the plain number.
        Assert.Equal(24, strEncoded.Length)
        Assert.DoesNotContain("1042", strEncoded)
        ' With IsFullKey the text wrapped around the number on both sides is removed, leaving only
        ' 1042.
        Assert.Equal("1042", objSecurity.GetDecryptedKey(strEncoded, True))
        ' Without IsFullKey only the first character is dropped.
        Assert.Equal("bcd", objSecurity.GetDecryptedKey(objSecurity.GetEncryptedKey("abcd"), False))
        Assert.Equal("", objSecurity.GetDecryptedKey("", True))
    End Sub

End Class
