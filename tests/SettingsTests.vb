Public Class SettingsTests
    <Fact>
    Sub EncryptTextIsStableAndReversible()
        Dim a = settingsCS.Encrypt.EncryptText("hola")
        Assert.Equal(a, settingsCS.Encrypt.EncryptText("hola"))
        Assert.Equal("hola", settingsCS.Encrypt.DecryptText(a))
    End Sub
End Class
