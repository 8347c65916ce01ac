''' <summary>
''' Checks SecurityUtility's hashing and its encrypt-decrypt round trip directly, without going
''' through the site.
''' </summary>
Public Class SecurityUtilityTests

    <Fact>
    Public Sub HashTextGivesMd5InBase64()
        Assert.Equal("iqhwUAUe/iYJGhPb/fkBxg==", SecurityUtility.HashText("lozinka"))
    End Sub

    <Fact>
    Public Sub DecryptGivesBackWhatEncryptHid()
        ' Croatian letters check that the round trip keeps non-ASCII text intact.
        Dim secret As String = SecurityUtility.Encrypt("Tajni tekst čćž")
        Assert.NotEqual("Tajni tekst čćž", secret)
        Assert.Equal("Tajni tekst čćž", SecurityUtility.Decrypt(secret))
    End Sub

    <Fact>
    Public Sub DecryptOfTextThatIsNotBase64GivesNothing()
        Assert.Null(SecurityUtility.Decrypt("nije base64!"))
    End Sub

End Class
